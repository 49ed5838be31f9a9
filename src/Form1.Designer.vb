<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.pgtxt = New System.Windows.Forms.ToolStripStatusLabel()
        Me.pg1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.werdem = New System.Windows.Forms.Label()
        Me.dg_log = New System.Windows.Forms.DataGridView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmb_log_Status = New System.Windows.Forms.ComboBox()
        Me.lb_Rodzaj = New System.Windows.Forms.Label()
        Me.lb_dt = New System.Windows.Forms.Label()
        Me.lb_odswiez = New System.Windows.Forms.LinkLabel()
        Me.bt_przerwij_wysylke = New System.Windows.Forms.Button()
        Me.lk_Okres = New System.Windows.Forms.LinkLabel()
        Me.Panel_Dwn = New System.Windows.Forms.Panel()
        Me.Panel_Top = New System.Windows.Forms.Panel()
        Me.cmb_ZamowieniaCzekajace = New System.Windows.Forms.ComboBox()
        Me.bt_koniec = New System.Windows.Forms.Button()
        Me.ch_blady = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.bt_zamFS = New System.Windows.Forms.Button()
        Me.bt_ZamReal = New System.Windows.Forms.Button()
        Me.bt_ZamPotw = New System.Windows.Forms.Button()
        Me.dg_zam = New System.Windows.Forms.DataGridView()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ProgramToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.KonfiguracjaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ZmianaBazyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WyjścieToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PomocToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OprogramieToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.dg_log, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_Dwn.SuspendLayout()
        Me.Panel_Top.SuspendLayout()
        CType(Me.dg_zam, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pgtxt, Me.pg1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 729)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1180, 22)
        Me.StatusStrip1.TabIndex = 2
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'pgtxt
        '
        Me.pgtxt.Name = "pgtxt"
        Me.pgtxt.Size = New System.Drawing.Size(47, 17)
        Me.pgtxt.Text = "Zaloguj"
        '
        'pg1
        '
        Me.pg1.Name = "pg1"
        Me.pg1.Size = New System.Drawing.Size(200, 16)
        Me.pg1.Visible = False
        '
        'werdem
        '
        Me.werdem.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.werdem.AutoSize = True
        Me.werdem.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.werdem.ForeColor = System.Drawing.Color.Red
        Me.werdem.Location = New System.Drawing.Point(811, 9)
        Me.werdem.Name = "werdem"
        Me.werdem.Size = New System.Drawing.Size(180, 25)
        Me.werdem.TabIndex = 2
        Me.werdem.Text = "WERSJA DEMO"
        Me.werdem.Visible = False
        '
        'dg_log
        '
        Me.dg_log.AllowUserToAddRows = False
        Me.dg_log.AllowUserToDeleteRows = False
        Me.dg_log.AllowUserToOrderColumns = True
        Me.dg_log.AllowUserToResizeRows = False
        Me.dg_log.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dg_log.BackgroundColor = System.Drawing.SystemColors.Control
        Me.dg_log.Location = New System.Drawing.Point(6, 44)
        Me.dg_log.MultiSelect = False
        Me.dg_log.Name = "dg_log"
        Me.dg_log.ReadOnly = True
        Me.dg_log.RowHeadersVisible = False
        Me.dg_log.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dg_log.Size = New System.Drawing.Size(1168, 270)
        Me.dg_log.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label1.Location = New System.Drawing.Point(3, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Log wysyłek:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(120, 20)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(41, 13)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Okres: "
        '
        'cmb_log_Status
        '
        Me.cmb_log_Status.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_log_Status.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmb_log_Status.Items.AddRange(New Object() {"wszystkie", "wysłane błednie", "wysłane poprawnie"})
        Me.cmb_log_Status.Location = New System.Drawing.Point(453, 17)
        Me.cmb_log_Status.Name = "cmb_log_Status"
        Me.cmb_log_Status.Size = New System.Drawing.Size(192, 21)
        Me.cmb_log_Status.TabIndex = 4
        '
        'lb_Rodzaj
        '
        Me.lb_Rodzaj.AutoSize = True
        Me.lb_Rodzaj.Location = New System.Drawing.Point(407, 20)
        Me.lb_Rodzaj.Name = "lb_Rodzaj"
        Me.lb_Rodzaj.Size = New System.Drawing.Size(40, 13)
        Me.lb_Rodzaj.TabIndex = 3
        Me.lb_Rodzaj.Text = "Status:"
        '
        'lb_dt
        '
        Me.lb_dt.AutoSize = True
        Me.lb_dt.Location = New System.Drawing.Point(221, 474)
        Me.lb_dt.Name = "lb_dt"
        Me.lb_dt.Size = New System.Drawing.Size(10, 13)
        Me.lb_dt.TabIndex = 4
        Me.lb_dt.Text = "-"
        '
        'lb_odswiez
        '
        Me.lb_odswiez.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lb_odswiez.AutoSize = True
        Me.lb_odswiez.Location = New System.Drawing.Point(1072, 20)
        Me.lb_odswiez.Name = "lb_odswiez"
        Me.lb_odswiez.Size = New System.Drawing.Size(47, 13)
        Me.lb_odswiez.TabIndex = 9
        Me.lb_odswiez.TabStop = True
        Me.lb_odswiez.Text = "Odśwież"
        '
        'bt_przerwij_wysylke
        '
        Me.bt_przerwij_wysylke.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.bt_przerwij_wysylke.ForeColor = System.Drawing.Color.OrangeRed
        Me.bt_przerwij_wysylke.Location = New System.Drawing.Point(773, 5)
        Me.bt_przerwij_wysylke.Name = "bt_przerwij_wysylke"
        Me.bt_przerwij_wysylke.Size = New System.Drawing.Size(205, 33)
        Me.bt_przerwij_wysylke.TabIndex = 5
        Me.bt_przerwij_wysylke.Text = "Przerwij wysyłkę E-mail"
        Me.bt_przerwij_wysylke.UseVisualStyleBackColor = True
        Me.bt_przerwij_wysylke.Visible = False
        '
        'lk_Okres
        '
        Me.lk_Okres.AutoSize = True
        Me.lk_Okres.Location = New System.Drawing.Point(167, 20)
        Me.lk_Okres.Name = "lk_Okres"
        Me.lk_Okres.Size = New System.Drawing.Size(76, 13)
        Me.lk_Okres.TabIndex = 2
        Me.lk_Okres.TabStop = True
        Me.lk_Okres.Text = "Wybierz Okres"
        '
        'Panel_Dwn
        '
        Me.Panel_Dwn.Controls.Add(Me.Label1)
        Me.Panel_Dwn.Controls.Add(Me.lb_odswiez)
        Me.Panel_Dwn.Controls.Add(Me.lk_Okres)
        Me.Panel_Dwn.Controls.Add(Me.cmb_log_Status)
        Me.Panel_Dwn.Controls.Add(Me.Label3)
        Me.Panel_Dwn.Controls.Add(Me.lb_Rodzaj)
        Me.Panel_Dwn.Controls.Add(Me.bt_przerwij_wysylke)
        Me.Panel_Dwn.Controls.Add(Me.dg_log)
        Me.Panel_Dwn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_Dwn.Location = New System.Drawing.Point(0, 412)
        Me.Panel_Dwn.Name = "Panel_Dwn"
        Me.Panel_Dwn.Size = New System.Drawing.Size(1180, 317)
        Me.Panel_Dwn.TabIndex = 1
        '
        'Panel_Top
        '
        Me.Panel_Top.Controls.Add(Me.werdem)
        Me.Panel_Top.Controls.Add(Me.cmb_ZamowieniaCzekajace)
        Me.Panel_Top.Controls.Add(Me.bt_koniec)
        Me.Panel_Top.Controls.Add(Me.ch_blady)
        Me.Panel_Top.Controls.Add(Me.Label2)
        Me.Panel_Top.Controls.Add(Me.bt_zamFS)
        Me.Panel_Top.Controls.Add(Me.bt_ZamReal)
        Me.Panel_Top.Controls.Add(Me.bt_ZamPotw)
        Me.Panel_Top.Controls.Add(Me.dg_zam)
        Me.Panel_Top.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_Top.Location = New System.Drawing.Point(0, 24)
        Me.Panel_Top.Name = "Panel_Top"
        Me.Panel_Top.Size = New System.Drawing.Size(1180, 388)
        Me.Panel_Top.TabIndex = 0
        '
        'cmb_ZamowieniaCzekajace
        '
        Me.cmb_ZamowieniaCzekajace.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_ZamowieniaCzekajace.FormattingEnabled = True
        Me.cmb_ZamowieniaCzekajace.Items.AddRange(New Object() {"(dowolne)", "Potwierdzenie wpłynięcia zamówienia", "Potwierdzenie przyjęcia do realizacji", "Potwierdzenie wysyłki"})
        Me.cmb_ZamowieniaCzekajace.Location = New System.Drawing.Point(274, 15)
        Me.cmb_ZamowieniaCzekajace.Name = "cmb_ZamowieniaCzekajace"
        Me.cmb_ZamowieniaCzekajace.Size = New System.Drawing.Size(259, 21)
        Me.cmb_ZamowieniaCzekajace.TabIndex = 1
        '
        'bt_koniec
        '
        Me.bt_koniec.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_koniec.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_koniec.Location = New System.Drawing.Point(1027, 338)
        Me.bt_koniec.Name = "bt_koniec"
        Me.bt_koniec.Size = New System.Drawing.Size(135, 39)
        Me.bt_koniec.TabIndex = 8
        Me.bt_koniec.Text = "&Zakończ"
        Me.bt_koniec.UseVisualStyleBackColor = True
        '
        'ch_blady
        '
        Me.ch_blady.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ch_blady.AutoSize = True
        Me.ch_blady.Checked = True
        Me.ch_blady.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ch_blady.Location = New System.Drawing.Point(1027, 270)
        Me.ch_blady.Name = "ch_blady"
        Me.ch_blady.Size = New System.Drawing.Size(147, 17)
        Me.ch_blady.TabIndex = 7
        Me.ch_blady.Text = "Pokazuj błędy na ekranie"
        Me.ch_blady.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 23)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(250, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Zamówienia oczekujące na wysłanie potwierdzenia"
        '
        'bt_zamFS
        '
        Me.bt_zamFS.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_zamFS.Location = New System.Drawing.Point(1027, 206)
        Me.bt_zamFS.Name = "bt_zamFS"
        Me.bt_zamFS.Size = New System.Drawing.Size(135, 58)
        Me.bt_zamFS.TabIndex = 6
        Me.bt_zamFS.Text = "Wyślij potwierdzenia realizacji FS/WZ"
        Me.bt_zamFS.UseVisualStyleBackColor = True
        '
        'bt_ZamReal
        '
        Me.bt_ZamReal.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_ZamReal.Location = New System.Drawing.Point(1027, 122)
        Me.bt_ZamReal.Name = "bt_ZamReal"
        Me.bt_ZamReal.Size = New System.Drawing.Size(135, 58)
        Me.bt_ZamReal.TabIndex = 5
        Me.bt_ZamReal.Text = "Wyślij potwierdzenia przyjęcia do realizacji"
        Me.bt_ZamReal.UseVisualStyleBackColor = True
        '
        'bt_ZamPotw
        '
        Me.bt_ZamPotw.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_ZamPotw.Location = New System.Drawing.Point(1027, 39)
        Me.bt_ZamPotw.Name = "bt_ZamPotw"
        Me.bt_ZamPotw.Size = New System.Drawing.Size(135, 58)
        Me.bt_ZamPotw.TabIndex = 4
        Me.bt_ZamPotw.Text = "Wyślij potwierdzenia wpłynięcia zamówienia"
        Me.bt_ZamPotw.UseVisualStyleBackColor = True
        '
        'dg_zam
        '
        Me.dg_zam.AllowUserToAddRows = False
        Me.dg_zam.AllowUserToDeleteRows = False
        Me.dg_zam.AllowUserToOrderColumns = True
        Me.dg_zam.AllowUserToResizeRows = False
        Me.dg_zam.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dg_zam.BackgroundColor = System.Drawing.SystemColors.Control
        Me.dg_zam.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dg_zam.Location = New System.Drawing.Point(6, 39)
        Me.dg_zam.MultiSelect = False
        Me.dg_zam.Name = "dg_zam"
        Me.dg_zam.ReadOnly = True
        Me.dg_zam.RowHeadersVisible = False
        Me.dg_zam.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dg_zam.Size = New System.Drawing.Size(1006, 334)
        Me.dg_zam.TabIndex = 3
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ProgramToolStripMenuItem, Me.PomocToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1180, 24)
        Me.MenuStrip1.TabIndex = 11
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ProgramToolStripMenuItem
        '
        Me.ProgramToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.KonfiguracjaToolStripMenuItem, Me.ZmianaBazyToolStripMenuItem, Me.WyjścieToolStripMenuItem})
        Me.ProgramToolStripMenuItem.Name = "ProgramToolStripMenuItem"
        Me.ProgramToolStripMenuItem.Size = New System.Drawing.Size(65, 20)
        Me.ProgramToolStripMenuItem.Text = "&Program"
        '
        'KonfiguracjaToolStripMenuItem
        '
        Me.KonfiguracjaToolStripMenuItem.Name = "KonfiguracjaToolStripMenuItem"
        Me.KonfiguracjaToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.KonfiguracjaToolStripMenuItem.Text = "&Konfiguracja"
        '
        'ZmianaBazyToolStripMenuItem
        '
        Me.ZmianaBazyToolStripMenuItem.Name = "ZmianaBazyToolStripMenuItem"
        Me.ZmianaBazyToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.ZmianaBazyToolStripMenuItem.Text = "&Zmiana bazy"
        '
        'WyjścieToolStripMenuItem
        '
        Me.WyjścieToolStripMenuItem.Name = "WyjścieToolStripMenuItem"
        Me.WyjścieToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.WyjścieToolStripMenuItem.Text = "&Wyjście"
        '
        'PomocToolStripMenuItem
        '
        Me.PomocToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OprogramieToolStripMenuItem})
        Me.PomocToolStripMenuItem.Name = "PomocToolStripMenuItem"
        Me.PomocToolStripMenuItem.Size = New System.Drawing.Size(57, 20)
        Me.PomocToolStripMenuItem.Text = "P&omoc"
        '
        'OprogramieToolStripMenuItem
        '
        Me.OprogramieToolStripMenuItem.Name = "OprogramieToolStripMenuItem"
        Me.OprogramieToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.OprogramieToolStripMenuItem.Text = "O &programie"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1180, 751)
        Me.Controls.Add(Me.Panel_Dwn)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.lb_dt)
        Me.Controls.Add(Me.Panel_Top)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(1024, 768)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Potwierdzanie Zamówień GT"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        CType(Me.dg_log, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_Dwn.ResumeLayout(False)
        Me.Panel_Dwn.PerformLayout()
        Me.Panel_Top.ResumeLayout(False)
        Me.Panel_Top.PerformLayout()
        CType(Me.dg_zam, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents pgtxt As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents pg1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents werdem As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Private WithEvents cmb_log_Status As System.Windows.Forms.ComboBox
    Friend WithEvents lb_Rodzaj As System.Windows.Forms.Label
    Friend WithEvents lb_dt As System.Windows.Forms.Label
    Friend WithEvents lb_odswiez As System.Windows.Forms.LinkLabel
    Friend WithEvents dg_log As System.Windows.Forms.DataGridView
    Friend WithEvents bt_przerwij_wysylke As System.Windows.Forms.Button
    Friend WithEvents lk_Okres As System.Windows.Forms.LinkLabel
    Friend WithEvents Panel_Dwn As System.Windows.Forms.Panel
    Friend WithEvents Panel_Top As System.Windows.Forms.Panel
    Friend WithEvents cmb_ZamowieniaCzekajace As System.Windows.Forms.ComboBox
    Friend WithEvents bt_koniec As System.Windows.Forms.Button
    Friend WithEvents ch_blady As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents bt_zamFS As System.Windows.Forms.Button
    Friend WithEvents bt_ZamReal As System.Windows.Forms.Button
    Friend WithEvents bt_ZamPotw As System.Windows.Forms.Button
    Friend WithEvents dg_zam As System.Windows.Forms.DataGridView
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ProgramToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents KonfiguracjaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ZmianaBazyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WyjścieToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PomocToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OprogramieToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
