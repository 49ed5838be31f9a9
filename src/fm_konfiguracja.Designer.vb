<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fm_konfiguracja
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fm_konfiguracja))
        Me.gr_pola = New System.Windows.Forms.GroupBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.cmb_SymbolTw = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.cmb_pole_fs_list = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cmb_pole_fs_kurier = New System.Windows.Forms.ComboBox()
        Me.cmb_pole_zam_status = New System.Windows.Forms.ComboBox()
        Me.cmb_pole_zam_email = New System.Windows.Forms.ComboBox()
        Me.cmb_pole_kh_email = New System.Windows.Forms.ComboBox()
        Me.gr_email = New System.Windows.Forms.GroupBox()
        Me.bt_test_email_alert = New System.Windows.Forms.Button()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.tx_email_alert = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tx_smtp_port = New System.Windows.Forms.TextBox()
        Me.tx_smtp_haslo = New System.Windows.Forms.TextBox()
        Me.tx_smtp_login = New System.Windows.Forms.TextBox()
        Me.tx_smtp_server = New System.Windows.Forms.TextBox()
        Me.tx_email_od = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.tx_html_przyj_zam_subj = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.bt_email_PrzyjZam = New System.Windows.Forms.Button()
        Me.tx_html_przyj_zam = New System.Windows.Forms.TextBox()
        Me.gr_potwier_zam = New System.Windows.Forms.GroupBox()
        Me.tx_html_potw_zam_subj = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.bt_email_PotwZam = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cmb_kategoria = New System.Windows.Forms.ComboBox()
        Me.cmb_flaga = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.tx_html_potw_zam = New System.Windows.Forms.TextBox()
        Me.gr_wysylka = New System.Windows.Forms.GroupBox()
        Me.tx_html_fs_subj = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.bt_email_WysZam = New System.Windows.Forms.Button()
        Me.tx_html_fs = New System.Windows.Forms.TextBox()
        Me.ch_PotwierdzenieZamówienia = New System.Windows.Forms.CheckBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.bt_info_tag = New System.Windows.Forms.Button()
        Me.bt_anuluj = New System.Windows.Forms.Button()
        Me.bt_zapisz = New System.Windows.Forms.Button()
        Me.ch_wysylac_potwierdzenie_wysylki_towaru = New System.Windows.Forms.CheckBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.lb_magazyny = New System.Windows.Forms.LinkLabel()
        Me.bt_PolaDomyslne = New System.Windows.Forms.Button()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.dt = New System.Windows.Forms.DateTimePicker()
        Me.tx_msgTemat_korekta = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.ch_EmailGlowny = New System.Windows.Forms.CheckBox()
        Me.Panel_Top = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.ch_SSL = New System.Windows.Forms.CheckBox()
        Me.gr_pola.SuspendLayout()
        Me.gr_email.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.gr_potwier_zam.SuspendLayout()
        Me.gr_wysylka.SuspendLayout()
        Me.Panel_Top.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'gr_pola
        '
        Me.gr_pola.Controls.Add(Me.Label13)
        Me.gr_pola.Controls.Add(Me.cmb_SymbolTw)
        Me.gr_pola.Controls.Add(Me.Label12)
        Me.gr_pola.Controls.Add(Me.cmb_pole_fs_list)
        Me.gr_pola.Controls.Add(Me.Label11)
        Me.gr_pola.Controls.Add(Me.Label10)
        Me.gr_pola.Controls.Add(Me.Label9)
        Me.gr_pola.Controls.Add(Me.Label8)
        Me.gr_pola.Controls.Add(Me.cmb_pole_fs_kurier)
        Me.gr_pola.Controls.Add(Me.cmb_pole_zam_status)
        Me.gr_pola.Controls.Add(Me.cmb_pole_zam_email)
        Me.gr_pola.Controls.Add(Me.cmb_pole_kh_email)
        Me.gr_pola.Location = New System.Drawing.Point(12, 3)
        Me.gr_pola.Name = "gr_pola"
        Me.gr_pola.Size = New System.Drawing.Size(552, 179)
        Me.gr_pola.TabIndex = 0
        Me.gr_pola.TabStop = False
        Me.gr_pola.Text = "Pola Własne Programu"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(6, 147)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(155, 13)
        Me.Label13.TabIndex = 10
        Me.Label13.Text = "Symbol towaru w potwierdzeniu"
        '
        'cmb_SymbolTw
        '
        Me.cmb_SymbolTw.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_SymbolTw.FormattingEnabled = True
        Me.cmb_SymbolTw.Location = New System.Drawing.Point(184, 144)
        Me.cmb_SymbolTw.Name = "cmb_SymbolTw"
        Me.cmb_SymbolTw.Size = New System.Drawing.Size(362, 21)
        Me.cmb_SymbolTw.TabIndex = 11
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(6, 120)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(113, 13)
        Me.Label12.TabIndex = 8
        Me.Label12.Text = "FS Numer listu kuriera:"
        '
        'cmb_pole_fs_list
        '
        Me.cmb_pole_fs_list.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_pole_fs_list.FormattingEnabled = True
        Me.cmb_pole_fs_list.Location = New System.Drawing.Point(184, 117)
        Me.cmb_pole_fs_list.Name = "cmb_pole_fs_list"
        Me.cmb_pole_fs_list.Size = New System.Drawing.Size(362, 21)
        Me.cmb_pole_fs_list.TabIndex = 9
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(6, 97)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(172, 13)
        Me.Label11.TabIndex = 6
        Me.Label11.Text = "FS Rodzaj wysyłki Kurier/Osobisty:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(6, 68)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(165, 13)
        Me.Label10.TabIndex = 4
        Me.Label10.Text = "Status wysyłki info o zamówieniu:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(6, 41)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(160, 13)
        Me.Label9.TabIndex = 2
        Me.Label9.Text = "E-mail w zamówieniu do wysyłki:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 15)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(151, 13)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "E-mail kontrahenta do wysyłki:"
        '
        'cmb_pole_fs_kurier
        '
        Me.cmb_pole_fs_kurier.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_pole_fs_kurier.FormattingEnabled = True
        Me.cmb_pole_fs_kurier.Location = New System.Drawing.Point(184, 92)
        Me.cmb_pole_fs_kurier.Name = "cmb_pole_fs_kurier"
        Me.cmb_pole_fs_kurier.Size = New System.Drawing.Size(362, 21)
        Me.cmb_pole_fs_kurier.TabIndex = 7
        '
        'cmb_pole_zam_status
        '
        Me.cmb_pole_zam_status.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_pole_zam_status.FormattingEnabled = True
        Me.cmb_pole_zam_status.Location = New System.Drawing.Point(184, 65)
        Me.cmb_pole_zam_status.Name = "cmb_pole_zam_status"
        Me.cmb_pole_zam_status.Size = New System.Drawing.Size(362, 21)
        Me.cmb_pole_zam_status.TabIndex = 5
        '
        'cmb_pole_zam_email
        '
        Me.cmb_pole_zam_email.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_pole_zam_email.FormattingEnabled = True
        Me.cmb_pole_zam_email.Location = New System.Drawing.Point(184, 38)
        Me.cmb_pole_zam_email.Name = "cmb_pole_zam_email"
        Me.cmb_pole_zam_email.Size = New System.Drawing.Size(362, 21)
        Me.cmb_pole_zam_email.TabIndex = 3
        '
        'cmb_pole_kh_email
        '
        Me.cmb_pole_kh_email.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_pole_kh_email.FormattingEnabled = True
        Me.cmb_pole_kh_email.Location = New System.Drawing.Point(184, 12)
        Me.cmb_pole_kh_email.Name = "cmb_pole_kh_email"
        Me.cmb_pole_kh_email.Size = New System.Drawing.Size(362, 21)
        Me.cmb_pole_kh_email.TabIndex = 1
        '
        'gr_email
        '
        Me.gr_email.Controls.Add(Me.ch_SSL)
        Me.gr_email.Controls.Add(Me.bt_test_email_alert)
        Me.gr_email.Controls.Add(Me.Label14)
        Me.gr_email.Controls.Add(Me.Label5)
        Me.gr_email.Controls.Add(Me.Label4)
        Me.gr_email.Controls.Add(Me.tx_email_alert)
        Me.gr_email.Controls.Add(Me.Label3)
        Me.gr_email.Controls.Add(Me.tx_smtp_port)
        Me.gr_email.Controls.Add(Me.tx_smtp_haslo)
        Me.gr_email.Controls.Add(Me.tx_smtp_login)
        Me.gr_email.Controls.Add(Me.tx_smtp_server)
        Me.gr_email.Controls.Add(Me.tx_email_od)
        Me.gr_email.Controls.Add(Me.Label2)
        Me.gr_email.Controls.Add(Me.Label1)
        Me.gr_email.Location = New System.Drawing.Point(570, 3)
        Me.gr_email.Name = "gr_email"
        Me.gr_email.Size = New System.Drawing.Size(479, 179)
        Me.gr_email.TabIndex = 1
        Me.gr_email.TabStop = False
        Me.gr_email.Text = "Konfiguracja E-maila"
        '
        'bt_test_email_alert
        '
        Me.bt_test_email_alert.Image = CType(resources.GetObject("bt_test_email_alert.Image"), System.Drawing.Image)
        Me.bt_test_email_alert.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_test_email_alert.Location = New System.Drawing.Point(250, 146)
        Me.bt_test_email_alert.Name = "bt_test_email_alert"
        Me.bt_test_email_alert.Size = New System.Drawing.Size(103, 20)
        Me.bt_test_email_alert.TabIndex = 12
        Me.bt_test_email_alert.Text = "Email testowy"
        Me.bt_test_email_alert.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_test_email_alert.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(7, 46)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(91, 13)
        Me.Label14.TabIndex = 2
        Me.Label14.Text = "E-mail do Alertów:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(7, 149)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(98, 13)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Serwer SMTP Port:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(7, 123)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(108, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Serwer SMTP Hasło:"
        '
        'tx_email_alert
        '
        Me.tx_email_alert.Location = New System.Drawing.Point(121, 43)
        Me.tx_email_alert.MaxLength = 255
        Me.tx_email_alert.Name = "tx_email_alert"
        Me.tx_email_alert.Size = New System.Drawing.Size(351, 20)
        Me.tx_email_alert.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(7, 98)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(105, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Serwer SMTP Login:"
        '
        'tx_smtp_port
        '
        Me.tx_smtp_port.Location = New System.Drawing.Point(121, 146)
        Me.tx_smtp_port.MaxLength = 5
        Me.tx_smtp_port.Name = "tx_smtp_port"
        Me.tx_smtp_port.Size = New System.Drawing.Size(110, 20)
        Me.tx_smtp_port.TabIndex = 11
        '
        'tx_smtp_haslo
        '
        Me.tx_smtp_haslo.Location = New System.Drawing.Point(121, 120)
        Me.tx_smtp_haslo.MaxLength = 255
        Me.tx_smtp_haslo.Name = "tx_smtp_haslo"
        Me.tx_smtp_haslo.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tx_smtp_haslo.Size = New System.Drawing.Size(351, 20)
        Me.tx_smtp_haslo.TabIndex = 9
        '
        'tx_smtp_login
        '
        Me.tx_smtp_login.Location = New System.Drawing.Point(121, 95)
        Me.tx_smtp_login.MaxLength = 255
        Me.tx_smtp_login.Name = "tx_smtp_login"
        Me.tx_smtp_login.Size = New System.Drawing.Size(351, 20)
        Me.tx_smtp_login.TabIndex = 7
        '
        'tx_smtp_server
        '
        Me.tx_smtp_server.Location = New System.Drawing.Point(121, 69)
        Me.tx_smtp_server.MaxLength = 255
        Me.tx_smtp_server.Name = "tx_smtp_server"
        Me.tx_smtp_server.Size = New System.Drawing.Size(351, 20)
        Me.tx_smtp_server.TabIndex = 5
        '
        'tx_email_od
        '
        Me.tx_email_od.Location = New System.Drawing.Point(121, 17)
        Me.tx_email_od.MaxLength = 255
        Me.tx_email_od.Name = "tx_email_od"
        Me.tx_email_od.Size = New System.Drawing.Size(351, 20)
        Me.tx_email_od.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.tx_email_od, "Adres mailowy może być podany w postaci email@email.pl <Opis wysyłającego>")
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(76, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Serwer SMTP:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(55, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "E-mail Od:"
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.BackColor = System.Drawing.Color.LavenderBlush
        Me.GroupBox3.Controls.Add(Me.tx_html_przyj_zam_subj)
        Me.GroupBox3.Controls.Add(Me.Label15)
        Me.GroupBox3.Controls.Add(Me.bt_email_PrzyjZam)
        Me.GroupBox3.Controls.Add(Me.tx_html_przyj_zam)
        Me.GroupBox3.Location = New System.Drawing.Point(4, 3)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(1162, 137)
        Me.GroupBox3.TabIndex = 9
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Potwierdzenie wpłynięcia zamówienia"
        '
        'tx_html_przyj_zam_subj
        '
        Me.tx_html_przyj_zam_subj.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tx_html_przyj_zam_subj.Location = New System.Drawing.Point(52, 15)
        Me.tx_html_przyj_zam_subj.MaxLength = 255
        Me.tx_html_przyj_zam_subj.Name = "tx_html_przyj_zam_subj"
        Me.tx_html_przyj_zam_subj.Size = New System.Drawing.Size(991, 20)
        Me.tx_html_przyj_zam_subj.TabIndex = 1
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(6, 18)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(40, 13)
        Me.Label15.TabIndex = 0
        Me.Label15.Text = "Temat:"
        '
        'bt_email_PrzyjZam
        '
        Me.bt_email_PrzyjZam.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_email_PrzyjZam.Image = CType(resources.GetObject("bt_email_PrzyjZam.Image"), System.Drawing.Image)
        Me.bt_email_PrzyjZam.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_email_PrzyjZam.Location = New System.Drawing.Point(1052, 69)
        Me.bt_email_PrzyjZam.Name = "bt_email_PrzyjZam"
        Me.bt_email_PrzyjZam.Size = New System.Drawing.Size(103, 32)
        Me.bt_email_PrzyjZam.TabIndex = 3
        Me.bt_email_PrzyjZam.Text = "Email testowy"
        Me.bt_email_PrzyjZam.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_email_PrzyjZam.UseVisualStyleBackColor = True
        '
        'tx_html_przyj_zam
        '
        Me.tx_html_przyj_zam.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tx_html_przyj_zam.Location = New System.Drawing.Point(8, 38)
        Me.tx_html_przyj_zam.MaxLength = 5000
        Me.tx_html_przyj_zam.Multiline = True
        Me.tx_html_przyj_zam.Name = "tx_html_przyj_zam"
        Me.tx_html_przyj_zam.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tx_html_przyj_zam.Size = New System.Drawing.Size(1035, 97)
        Me.tx_html_przyj_zam.TabIndex = 2
        '
        'gr_potwier_zam
        '
        Me.gr_potwier_zam.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gr_potwier_zam.BackColor = System.Drawing.Color.Honeydew
        Me.gr_potwier_zam.Controls.Add(Me.tx_html_potw_zam_subj)
        Me.gr_potwier_zam.Controls.Add(Me.Label17)
        Me.gr_potwier_zam.Controls.Add(Me.bt_email_PotwZam)
        Me.gr_potwier_zam.Controls.Add(Me.Label7)
        Me.gr_potwier_zam.Controls.Add(Me.cmb_kategoria)
        Me.gr_potwier_zam.Controls.Add(Me.cmb_flaga)
        Me.gr_potwier_zam.Controls.Add(Me.Label6)
        Me.gr_potwier_zam.Controls.Add(Me.tx_html_potw_zam)
        Me.gr_potwier_zam.Location = New System.Drawing.Point(4, 23)
        Me.gr_potwier_zam.Name = "gr_potwier_zam"
        Me.gr_potwier_zam.Size = New System.Drawing.Size(1162, 165)
        Me.gr_potwier_zam.TabIndex = 1
        Me.gr_potwier_zam.TabStop = False
        Me.gr_potwier_zam.Text = "Potwierdzenie przyjęcia do realizacji zamówienia / gotowości do wysyłki lub odbior" &
    "u"
        '
        'tx_html_potw_zam_subj
        '
        Me.tx_html_potw_zam_subj.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tx_html_potw_zam_subj.Location = New System.Drawing.Point(52, 15)
        Me.tx_html_potw_zam_subj.MaxLength = 255
        Me.tx_html_potw_zam_subj.Name = "tx_html_potw_zam_subj"
        Me.tx_html_potw_zam_subj.Size = New System.Drawing.Size(987, 20)
        Me.tx_html_potw_zam_subj.TabIndex = 1
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(5, 18)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(40, 13)
        Me.Label17.TabIndex = 0
        Me.Label17.Text = "Temat:"
        '
        'bt_email_PotwZam
        '
        Me.bt_email_PotwZam.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.bt_email_PotwZam.Image = CType(resources.GetObject("bt_email_PotwZam.Image"), System.Drawing.Image)
        Me.bt_email_PotwZam.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_email_PotwZam.Location = New System.Drawing.Point(1048, 69)
        Me.bt_email_PotwZam.Name = "bt_email_PotwZam"
        Me.bt_email_PotwZam.Size = New System.Drawing.Size(103, 32)
        Me.bt_email_PotwZam.TabIndex = 3
        Me.bt_email_PotwZam.Text = "Email testowy"
        Me.bt_email_PotwZam.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_email_PotwZam.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(448, 143)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(261, 13)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "lub Kategoria oznaczająca potwierdzenie zamówienia:"
        '
        'cmb_kategoria
        '
        Me.cmb_kategoria.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmb_kategoria.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_kategoria.FormattingEnabled = True
        Me.cmb_kategoria.Location = New System.Drawing.Point(715, 140)
        Me.cmb_kategoria.Name = "cmb_kategoria"
        Me.cmb_kategoria.Size = New System.Drawing.Size(324, 21)
        Me.cmb_kategoria.TabIndex = 7
        '
        'cmb_flaga
        '
        Me.cmb_flaga.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmb_flaga.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_flaga.FormattingEnabled = True
        Me.cmb_flaga.Location = New System.Drawing.Point(237, 140)
        Me.cmb_flaga.Name = "cmb_flaga"
        Me.cmb_flaga.Size = New System.Drawing.Size(205, 21)
        Me.cmb_flaga.TabIndex = 5
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 143)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(225, 13)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "Flaga oznaczająca potwierdzenie zamówienia:"
        '
        'tx_html_potw_zam
        '
        Me.tx_html_potw_zam.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tx_html_potw_zam.Location = New System.Drawing.Point(9, 38)
        Me.tx_html_potw_zam.Margin = New System.Windows.Forms.Padding(3, 3, 3, 25)
        Me.tx_html_potw_zam.MaxLength = 5000
        Me.tx_html_potw_zam.Multiline = True
        Me.tx_html_potw_zam.Name = "tx_html_potw_zam"
        Me.tx_html_potw_zam.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tx_html_potw_zam.Size = New System.Drawing.Size(1030, 97)
        Me.tx_html_potw_zam.TabIndex = 2
        '
        'gr_wysylka
        '
        Me.gr_wysylka.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gr_wysylka.BackColor = System.Drawing.Color.LightYellow
        Me.gr_wysylka.Controls.Add(Me.tx_html_fs_subj)
        Me.gr_wysylka.Controls.Add(Me.Label16)
        Me.gr_wysylka.Controls.Add(Me.bt_email_WysZam)
        Me.gr_wysylka.Controls.Add(Me.tx_html_fs)
        Me.gr_wysylka.Location = New System.Drawing.Point(4, 23)
        Me.gr_wysylka.Name = "gr_wysylka"
        Me.gr_wysylka.Size = New System.Drawing.Size(1162, 137)
        Me.gr_wysylka.TabIndex = 1
        Me.gr_wysylka.TabStop = False
        Me.gr_wysylka.Text = "Potwierdzenie wysyłki towaru"
        '
        'tx_html_fs_subj
        '
        Me.tx_html_fs_subj.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tx_html_fs_subj.Location = New System.Drawing.Point(52, 15)
        Me.tx_html_fs_subj.MaxLength = 255
        Me.tx_html_fs_subj.Name = "tx_html_fs_subj"
        Me.tx_html_fs_subj.Size = New System.Drawing.Size(987, 20)
        Me.tx_html_fs_subj.TabIndex = 1
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(5, 18)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(40, 13)
        Me.Label16.TabIndex = 0
        Me.Label16.Text = "Temat:"
        '
        'bt_email_WysZam
        '
        Me.bt_email_WysZam.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.bt_email_WysZam.Image = CType(resources.GetObject("bt_email_WysZam.Image"), System.Drawing.Image)
        Me.bt_email_WysZam.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_email_WysZam.Location = New System.Drawing.Point(1048, 65)
        Me.bt_email_WysZam.Name = "bt_email_WysZam"
        Me.bt_email_WysZam.Size = New System.Drawing.Size(103, 32)
        Me.bt_email_WysZam.TabIndex = 3
        Me.bt_email_WysZam.Text = "Email testowy"
        Me.bt_email_WysZam.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_email_WysZam.UseVisualStyleBackColor = True
        '
        'tx_html_fs
        '
        Me.tx_html_fs.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tx_html_fs.Location = New System.Drawing.Point(8, 38)
        Me.tx_html_fs.MaxLength = 5000
        Me.tx_html_fs.Multiline = True
        Me.tx_html_fs.Name = "tx_html_fs"
        Me.tx_html_fs.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tx_html_fs.Size = New System.Drawing.Size(1031, 97)
        Me.tx_html_fs.TabIndex = 2
        '
        'ch_PotwierdzenieZamówienia
        '
        Me.ch_PotwierdzenieZamówienia.AutoSize = True
        Me.ch_PotwierdzenieZamówienia.Checked = True
        Me.ch_PotwierdzenieZamówienia.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ch_PotwierdzenieZamówienia.Location = New System.Drawing.Point(3, 3)
        Me.ch_PotwierdzenieZamówienia.Name = "ch_PotwierdzenieZamówienia"
        Me.ch_PotwierdzenieZamówienia.Size = New System.Drawing.Size(474, 17)
        Me.ch_PotwierdzenieZamówienia.TabIndex = 0
        Me.ch_PotwierdzenieZamówienia.Text = "Czy wysyłać potwierdznie przyjęcia do realizacji zamówienia / gotowości do wysyłk" &
    "i lub odbioru"
        Me.ch_PotwierdzenieZamówienia.UseVisualStyleBackColor = True
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'bt_info_tag
        '
        Me.bt_info_tag.Image = CType(resources.GetObject("bt_info_tag.Image"), System.Drawing.Image)
        Me.bt_info_tag.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_info_tag.Location = New System.Drawing.Point(1065, 113)
        Me.bt_info_tag.Name = "bt_info_tag"
        Me.bt_info_tag.Size = New System.Drawing.Size(103, 44)
        Me.bt_info_tag.TabIndex = 16
        Me.bt_info_tag.Text = "Informacja o tag'ach"
        Me.bt_info_tag.UseVisualStyleBackColor = True
        '
        'bt_anuluj
        '
        Me.bt_anuluj.Image = My.Resources.Resources.Cancel_16x16
        Me.bt_anuluj.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_anuluj.Location = New System.Drawing.Point(1065, 52)
        Me.bt_anuluj.Name = "bt_anuluj"
        Me.bt_anuluj.Size = New System.Drawing.Size(103, 32)
        Me.bt_anuluj.TabIndex = 15
        Me.bt_anuluj.Text = "&Anuluj"
        Me.bt_anuluj.UseVisualStyleBackColor = True
        '
        'bt_zapisz
        '
        Me.bt_zapisz.Image = My.Resources.Resources.Save_16x16
        Me.bt_zapisz.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_zapisz.Location = New System.Drawing.Point(1065, 13)
        Me.bt_zapisz.Name = "bt_zapisz"
        Me.bt_zapisz.Size = New System.Drawing.Size(103, 32)
        Me.bt_zapisz.TabIndex = 14
        Me.bt_zapisz.Text = "&Zapisz"
        Me.bt_zapisz.UseVisualStyleBackColor = True
        '
        'ch_wysylac_potwierdzenie_wysylki_towaru
        '
        Me.ch_wysylac_potwierdzenie_wysylki_towaru.Checked = True
        Me.ch_wysylac_potwierdzenie_wysylki_towaru.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ch_wysylac_potwierdzenie_wysylki_towaru.Location = New System.Drawing.Point(4, 3)
        Me.ch_wysylac_potwierdzenie_wysylki_towaru.Name = "ch_wysylac_potwierdzenie_wysylki_towaru"
        Me.ch_wysylac_potwierdzenie_wysylki_towaru.Size = New System.Drawing.Size(220, 17)
        Me.ch_wysylac_potwierdzenie_wysylki_towaru.TabIndex = 0
        Me.ch_wysylac_potwierdzenie_wysylki_towaru.Text = "Czy wysyłać potwierdznie wysyłki towaru"
        Me.ch_wysylac_potwierdzenie_wysylki_towaru.UseVisualStyleBackColor = True
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(12, 192)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(152, 13)
        Me.Label18.TabIndex = 2
        Me.Label18.Text = "Magazyny do sprawdzania ZK:"
        '
        'lb_magazyny
        '
        Me.lb_magazyny.AutoSize = True
        Me.lb_magazyny.Location = New System.Drawing.Point(170, 192)
        Me.lb_magazyny.MaximumSize = New System.Drawing.Size(1001, 13)
        Me.lb_magazyny.Name = "lb_magazyny"
        Me.lb_magazyny.Size = New System.Drawing.Size(96, 13)
        Me.lb_magazyny.TabIndex = 3
        Me.lb_magazyny.TabStop = True
        Me.lb_magazyny.Text = "Wybierz Magazyny"
        '
        'bt_PolaDomyslne
        '
        Me.bt_PolaDomyslne.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_PolaDomyslne.Location = New System.Drawing.Point(1065, 163)
        Me.bt_PolaDomyslne.Name = "bt_PolaDomyslne"
        Me.bt_PolaDomyslne.Size = New System.Drawing.Size(103, 34)
        Me.bt_PolaDomyslne.TabIndex = 17
        Me.bt_PolaDomyslne.Text = "Zalóż pola własne"
        Me.bt_PolaDomyslne.UseVisualStyleBackColor = True
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(14, 219)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(116, 13)
        Me.Label19.TabIndex = 4
        Me.Label19.Text = "Obsługa zamówień po:"
        '
        'dt
        '
        Me.dt.CustomFormat = "yyyy-MM-dd"
        Me.dt.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dt.Location = New System.Drawing.Point(173, 215)
        Me.dt.Name = "dt"
        Me.dt.Size = New System.Drawing.Size(93, 20)
        Me.dt.TabIndex = 5
        '
        'tx_msgTemat_korekta
        '
        Me.tx_msgTemat_korekta.Location = New System.Drawing.Point(587, 216)
        Me.tx_msgTemat_korekta.MaxLength = 255
        Me.tx_msgTemat_korekta.Name = "tx_msgTemat_korekta"
        Me.tx_msgTemat_korekta.Size = New System.Drawing.Size(214, 20)
        Me.tx_msgTemat_korekta.TabIndex = 7
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(297, 219)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(283, 13)
        Me.Label20.TabIndex = 6
        Me.Label20.Text = "Dopiska do tematu maila informująca o powtórnej wysyłce:"
        '
        'ch_EmailGlowny
        '
        Me.ch_EmailGlowny.AutoSize = True
        Me.ch_EmailGlowny.Location = New System.Drawing.Point(820, 218)
        Me.ch_EmailGlowny.Name = "ch_EmailGlowny"
        Me.ch_EmailGlowny.Size = New System.Drawing.Size(315, 17)
        Me.ch_EmailGlowny.TabIndex = 8
        Me.ch_EmailGlowny.Text = "Czy brać do wysyłki pod uwagę Email główny w danych firmy"
        Me.ch_EmailGlowny.UseVisualStyleBackColor = True
        '
        'Panel_Top
        '
        Me.Panel_Top.Controls.Add(Me.gr_pola)
        Me.Panel_Top.Controls.Add(Me.ch_EmailGlowny)
        Me.Panel_Top.Controls.Add(Me.bt_zapisz)
        Me.Panel_Top.Controls.Add(Me.tx_msgTemat_korekta)
        Me.Panel_Top.Controls.Add(Me.bt_anuluj)
        Me.Panel_Top.Controls.Add(Me.Label20)
        Me.Panel_Top.Controls.Add(Me.gr_email)
        Me.Panel_Top.Controls.Add(Me.dt)
        Me.Panel_Top.Controls.Add(Me.bt_info_tag)
        Me.Panel_Top.Controls.Add(Me.Label19)
        Me.Panel_Top.Controls.Add(Me.Label18)
        Me.Panel_Top.Controls.Add(Me.bt_PolaDomyslne)
        Me.Panel_Top.Controls.Add(Me.lb_magazyny)
        Me.Panel_Top.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_Top.Location = New System.Drawing.Point(0, 0)
        Me.Panel_Top.Name = "Panel_Top"
        Me.Panel_Top.Size = New System.Drawing.Size(1180, 244)
        Me.Panel_Top.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.GroupBox3)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 244)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1180, 144)
        Me.Panel1.TabIndex = 1
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 388)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.gr_potwier_zam)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ch_PotwierdzenieZamówienia)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.gr_wysylka)
        Me.SplitContainer1.Panel2.Controls.Add(Me.ch_wysylac_potwierdzenie_wysylki_towaru)
        Me.SplitContainer1.Size = New System.Drawing.Size(1180, 363)
        Me.SplitContainer1.SplitterDistance = 194
        Me.SplitContainer1.TabIndex = 2
        '
        'ch_SSL
        '
        Me.ch_SSL.AutoSize = True
        Me.ch_SSL.Location = New System.Drawing.Point(366, 148)
        Me.ch_SSL.Name = "ch_SSL"
        Me.ch_SSL.Size = New System.Drawing.Size(106, 17)
        Me.ch_SSL.TabIndex = 13
        Me.ch_SSL.Text = "Szyfrowanie SSL"
        Me.ch_SSL.UseVisualStyleBackColor = True
        '
        'fm_konfiguracja
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1180, 751)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel_Top)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "fm_konfiguracja"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Konfiguracja Programu"
        Me.gr_pola.ResumeLayout(False)
        Me.gr_pola.PerformLayout()
        Me.gr_email.ResumeLayout(False)
        Me.gr_email.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.gr_potwier_zam.ResumeLayout(False)
        Me.gr_potwier_zam.PerformLayout()
        Me.gr_wysylka.ResumeLayout(False)
        Me.gr_wysylka.PerformLayout()
        Me.Panel_Top.ResumeLayout(False)
        Me.Panel_Top.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents bt_zapisz As Button
    Friend WithEvents bt_anuluj As Button
    Friend WithEvents gr_pola As GroupBox
    Friend WithEvents gr_email As GroupBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents gr_potwier_zam As GroupBox
    Friend WithEvents gr_wysylka As GroupBox
    Friend WithEvents ch_PotwierdzenieZamówienia As CheckBox
    Friend WithEvents tx_html_przyj_zam As TextBox
    Friend WithEvents tx_html_potw_zam As TextBox
    Friend WithEvents tx_html_fs As TextBox
    Friend WithEvents bt_info_tag As Button
    Friend WithEvents Label5 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents tx_smtp_port As TextBox
    Friend WithEvents tx_smtp_haslo As TextBox
    Friend WithEvents tx_smtp_login As TextBox
    Friend WithEvents tx_smtp_server As TextBox
    Friend WithEvents tx_email_od As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents cmb_flaga As ComboBox
    Friend WithEvents Label6 As Label
    Friend WithEvents cmb_pole_fs_kurier As ComboBox
    Friend WithEvents cmb_pole_zam_status As ComboBox
    Friend WithEvents cmb_pole_zam_email As ComboBox
    Friend WithEvents cmb_pole_kh_email As ComboBox
    Friend WithEvents Label7 As Label
    Friend WithEvents cmb_kategoria As ComboBox
    Friend WithEvents bt_email_PrzyjZam As Button
    Friend WithEvents bt_email_PotwZam As Button
    Friend WithEvents bt_email_WysZam As Button
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents cmb_pole_fs_list As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents cmb_SymbolTw As System.Windows.Forms.ComboBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents tx_email_alert As System.Windows.Forms.TextBox
    Friend WithEvents bt_test_email_alert As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ch_wysylac_potwierdzenie_wysylki_towaru As CheckBox
    Friend WithEvents tx_html_przyj_zam_subj As TextBox
    Friend WithEvents Label15 As Label
    Friend WithEvents tx_html_potw_zam_subj As TextBox
    Friend WithEvents Label17 As Label
    Friend WithEvents tx_html_fs_subj As TextBox
    Friend WithEvents Label16 As Label
    Friend WithEvents Label18 As Label
    Friend WithEvents lb_magazyny As LinkLabel
    Friend WithEvents bt_PolaDomyslne As Button
    Friend WithEvents Label19 As Label
    Friend WithEvents dt As DateTimePicker
    Friend WithEvents tx_msgTemat_korekta As TextBox
    Friend WithEvents Label20 As Label
    Friend WithEvents ch_EmailGlowny As CheckBox
    Friend WithEvents Panel_Top As Panel
    Friend WithEvents Panel1 As Panel
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents ch_SSL As CheckBox
End Class
