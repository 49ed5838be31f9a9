''' <summary>
''' Loads the stored settings from Form1.konf and Form1.konf2 into the form's controls, validates
''' them on save, writes them back and offers test e-mail sends. Load fills each field combo in the
''' order of one of Form1's arrays (KhPolaWlasne, ZamPolaWlasne, FSPolaWlasne, TwPolaWlasne), so a
''' combo index equals an array position; save maps that index back to the entry's IDPola. The
''' category and flag combos start with a "Nie używane" item, so their indexes sit one above the
''' matching DtKategorie or DTFlagiZam row. The test buttons repeat the SMTP checks and send using
''' the current, unsaved text of the boxes.
''' </summary>
Public Class fm_konfiguracja
    ''' <summary>
    ''' Multi-selection helper bound to lb_magazyny. Init in Load must run before ZaznaczID restores
    ''' the stored selection and before save reads ZaznaczoneID or ZaznaczoneIdStrToSplit.
    ''' </summary>
    Friend OpcMag As New Wybor_Opcji

    ''' <summary>
    ''' Runs a chain of checks in which each failure shows a tooltip on the offending control and
    ''' exits before anything is written. Only after every check passes are konf and konf2 filled
    ''' and written, and the form closes only when both writes report success.
    ''' </summary>
    Private Sub bt_zapisz_Click(sender As Object, e As EventArgs) Handles bt_zapisz.Click
        Dim SmtpPort As Integer
        ' The password length is tested without Trim, so a password made only of spaces passes
        ' here, while every other field needs non-space text.
        If tx_email_alert.Text.Trim.Length = 0 Or tx_email_od.Text.Trim.Length = 0 Or tx_smtp_server.Text.Trim.Length = 0 Or tx_smtp_login.Text.Trim.Length = 0 Or tx_smtp_haslo.Text.Length = 0 Or tx_smtp_port.Text.Trim.Length = 0 Then
            TipShowUni(gr_email, ToolTip1, "Błędna konfiguracja serwerów e-mail", True)
            Exit Sub
        End If
        ' Accepts ports 1 to 65534. SmtpPort is stored below as konf.VInt1, so this check must run
        ' before the With block. For example "587" is stored as 587.
        If Not (IsNumeric(tx_smtp_port.Text)) OrElse Not (Integer.TryParse(tx_smtp_port.Text, SmtpPort)) OrElse SmtpPort <= 0 OrElse SmtpPort >= 65535 Then
            TipShowUni(tx_smtp_port, ToolTip1, "Błędy port", True)
            Exit Sub
        End If
        ' The shipping body is required only when that notice is switched on, whereas the
        ' order-acceptance body below is required in every case.
        If ch_wysylac_potwierdzenie_wysylki_towaru.Checked AndAlso tx_html_fs.Text.Trim.Length = 0 Then
            TipShowUni(tx_html_fs, ToolTip1, "Brak treści", True)
            Exit Sub
        End If
        If tx_html_przyj_zam.Text.Trim.Length = 0 Then
            TipShowUni(tx_html_przyj_zam, ToolTip1, "Brak treści", True)
            Exit Sub
        End If
        If ch_PotwierdzenieZamówienia.Checked Then
            If tx_html_potw_zam.Text.Trim.Length = 0 Then
                TipShowUni(tx_html_potw_zam, ToolTip1, "Brak treści", True)
                Exit Sub
            End If
            ' Index 0 in both combos is the "Nie używane" item, so with And the error fires only
            ' when neither a flag nor a category is chosen; choosing either one is enough.
            If cmb_flaga.SelectedIndex = 0 And cmb_kategoria.SelectedIndex = 0 Then
                TipShowUni(cmb_flaga, ToolTip1, "Należy wybrać co oznacza zamówienie potwierdzone", True)
                Exit Sub
            End If
        End If
        ' SelectedIndex is -1 when Load found no field whose IDPola matched the stored ID, or
        ' after the list was cleared. This check must precede the type checks below, which index
        ' the arrays with SelectedIndex and would fail on -1.
        If cmb_pole_fs_kurier.SelectedIndex = -1 Or cmb_pole_fs_list.SelectedIndex = -1 Or cmb_pole_kh_email.SelectedIndex = -1 Or cmb_pole_zam_email.SelectedIndex = -1 Or cmb_pole_zam_status.SelectedIndex = -1 Or cmb_SymbolTw.SelectedIndex = -1 Then
            TipShowUni(gr_pola, ToolTip1, "Nie ustawione pola własne", True)
            Exit Sub
        End If
        If OpcMag.ZaznaczoneID.Length = 0 Then
            TipShowUni(lb_magazyny, ToolTip1, "Nie wybrane magazyny", True)
            Exit Sub
        End If
        ' Combo indexes match array positions because Load adds items in array order. The
        ' contractor e-mail field and the goods symbol field below may each be of type Tekst or
        ' Opisowa.
        If Form1.KhPolaWlasne(cmb_pole_kh_email.SelectedIndex).TypPola <> Form1.enumPolaWlTyp.Tekst AndAlso Form1.KhPolaWlasne(cmb_pole_kh_email.SelectedIndex).TypPola <> Form1.enumPolaWlTyp.Opisowa Then
            TipShowUni(cmb_pole_kh_email, ToolTip1, "Wybrano błędny typ pola własnego", True)
            Exit Sub
        End If
        If Form1.TwPolaWlasne(cmb_SymbolTw.SelectedIndex).TypPola <> Form1.enumPolaWlTyp.Tekst AndAlso Form1.TwPolaWlasne(cmb_SymbolTw.SelectedIndex).TypPola <> Form1.enumPolaWlTyp.Opisowa Then
            TipShowUni(cmb_SymbolTw, ToolTip1, "Wybrano błędny typ pola własnego", True)
            Exit Sub
        End If
        ' The order e-mail field must be Opisowa, the order status field NId, the courier field
        ' nCałkowita or Opisowa, and the invoice list field Opisowa; any other type stops the
        ' save.
        If Form1.ZamPolaWlasne(cmb_pole_zam_email.SelectedIndex).TypPola <> Form1.enumPolaWlTyp.Opisowa Then
            TipShowUni(cmb_pole_zam_email, ToolTip1, "Wybrano błędny typ pola własnego", True)
            Exit Sub
        End If
        If Form1.ZamPolaWlasne(cmb_pole_zam_status.SelectedIndex).TypPola <> Form1.enumPolaWlTyp.NId Then
            TipShowUni(cmb_pole_zam_status, ToolTip1, "Wybrano błędny typ pola własnego", True)
            Exit Sub
        End If
        If Form1.FSPolaWlasne(cmb_pole_fs_kurier.SelectedIndex).TypPola <> Form1.enumPolaWlTyp.nCałkowita AndAlso Form1.FSPolaWlasne(cmb_pole_fs_kurier.SelectedIndex).TypPola <> Form1.enumPolaWlTyp.Opisowa Then
            TipShowUni(cmb_pole_fs_kurier, ToolTip1, "Wybrano błędny typ pola własnego", True)
            Exit Sub
        End If
        If Form1.FSPolaWlasne(cmb_pole_fs_list.SelectedIndex).TypPola <> Form1.enumPolaWlTyp.Opisowa Then
            TipShowUni(cmb_pole_fs_list, ToolTip1, "Wybrano błędny typ pola własnego", True)
            Exit Sub
        End If
        ' Rejects values outside the fixed range before the value is formatted into konf2.VStr4.
        If dt.Value < New DateTime(1990, 1, 1) Or dt.Value > New DateTime(2050, 1, 1) Then
            TipShowUni(dt, ToolTip1, "Błędny zakres dat", True)
            Exit Sub
        End If
        ' The password goes through PassCode before storage, and Load reverses it with PassDeCode,
        ' so the two calls must stay paired. VInt2 to VInt6 hold IDPola values rather than combo
        ' indexes, so a saved choice survives a change in the order of the field arrays.
        With Form1.konf
            .VStr1 = tx_email_alert.Text.Trim
            .VStr2 = tx_email_od.Text.Trim
            .VStr3 = tx_smtp_login.Text.Trim
            .VStr4 = PassCode(tx_smtp_haslo.Text)
            .VStr5 = tx_smtp_server.Text.Trim
            .VInt1 = SmtpPort
            .VInt2 = Form1.KhPolaWlasne(cmb_pole_kh_email.SelectedIndex).IDPola
            .VInt3 = Form1.ZamPolaWlasne(cmb_pole_zam_status.SelectedIndex).IDPola
            .VInt4 = Form1.ZamPolaWlasne(cmb_pole_zam_email.SelectedIndex).IDPola
            .VInt5 = Form1.FSPolaWlasne(cmb_pole_fs_kurier.SelectedIndex).IDPola
            .VInt6 = Form1.FSPolaWlasne(cmb_pole_fs_list.SelectedIndex).IDPola
        End With
        With Form1.konf2
            ' Load reads this string back with Date.TryParse and falls back to the current time
            ' when parsing fails, so the format produced by dt2str must stay parseable there.
            .VStr4 = dt2str(dt.Value, Daty2StrEnum.Dt2StrPolska)
            .VStr5 = tx_msgTemat_korekta.Text.Trim
        End With
        ' Index 0 is stored as 0; any other index is reduced by one to reach its row. Example:
        ' picking the third flag item (index 2) stores flg_id from DTFlagiZam row 1.
        If cmb_flaga.SelectedIndex = 0 Then
            Form1.konf.VInt7 = 0
        Else
            Form1.konf.VInt7 = CInt(Form1.DTFlagiZam.Rows(cmb_flaga.SelectedIndex - 1).Item("flg_id"))
        End If
        If cmb_kategoria.SelectedIndex = 0 Then
            Form1.konf.VInt8 = 0
        Else
            Form1.konf.VInt8 = CInt(Form1.DtKategorie.Rows(cmb_kategoria.SelectedIndex - 1).Item("kat_id"))
        End If
        Form1.konf.VInt9 = Form1.TwPolaWlasne(cmb_SymbolTw.SelectedIndex).IDPola
        Form1.konf.VStrL8 = tx_html_przyj_zam.Text
        Form1.konf2.VStr1 = tx_html_przyj_zam_subj.Text
        ' Saved as one string of the checked IDs; Load passes it to OpcMag.ZaznaczID to restore
        ' the same selection.
        Form1.konf2.VStrL8 = OpcMag.ZaznaczoneIdStrToSplit
        ' When the box is unchecked, only VBool1 changes; VStrL9 and konf2.VStr2 keep their
        ' earlier contents, so the templates reappear if the option is turned back on.
        If ch_PotwierdzenieZamówienia.Checked Then
            Form1.konf.VStrL9 = tx_html_potw_zam.Text
            Form1.konf2.VStr2 = tx_html_potw_zam_subj.Text
            Form1.konf.VBool1 = True
        Else
            Form1.konf.VBool1 = False
        End If
        Form1.konf.VBool4 = ch_EmailGlowny.Checked
        ' As with the confirmation above, clearing the box leaves the stored shipping subject and
        ' body unchanged.
        If ch_wysylac_potwierdzenie_wysylki_towaru.Checked Then
            Form1.konf.VBool2 = True
            Form1.konf2.VStr3 = tx_html_fs_subj.Text
            Form1.konf.VStrL10 = tx_html_fs.Text
        Else
            Form1.konf.VBool2 = False
        End If
        Form1.konf.VBool5 = ch_SSL.Checked
        ' With OrElse, konf2 is not written when konf fails. On any failure the form stays open,
        ' so the user can retry without losing the entered values.
        If Not (Form1.konf.WriteConfig()) OrElse Not (Form1.konf2.WriteConfig()) Then
            blad("Bład zapisu konfiguracji")
            Exit Sub
        End If
        Close()
    End Sub
    Private Sub bt_anuluj_Click(sender As Object, e As EventArgs) Handles bt_anuluj.Click
        Close()
    End Sub

    ''' <summary>
    ''' Setting Checked in Load raises this handler whenever the value changes, so the group's
    ''' enabled state follows the stored flag.
    ''' </summary>
    Private Sub ch_PotwierdzenieZamówienia_CheckedChanged(sender As Object, e As EventArgs) Handles ch_PotwierdzenieZamówienia.CheckedChanged
        If ch_PotwierdzenieZamówienia.Checked Then
            gr_potwier_zam.Enabled = True
        Else
            gr_potwier_zam.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Items.Clear resets each combo's SelectedIndex to -1 before refilling, so the method can be
    ''' run again by bt_PolaDomyslne. A combo stays at -1 when no field's IDPola equals the stored
    ''' ID, and save then refuses to proceed until one is chosen.
    ''' </summary>
    Private Sub fm_konfiguracja_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The query returns the ID and a "symbol - name" label for each row of dbo.sl_Magazyn,
        ' ordered by symbol.
        If Not (OpcMag.Init(lb_magazyny, "Wybierz Magazyny", Form1.Myconn.SqlConn, "SELECT TOP 100000 mag_id as ID, mag_symbol+' - '+mag_nazwa as Nazwa FROM dbo.sl_Magazyn ORDER BY mag_symbol", , True, "dowolny", , ToolTip1)) Then
            blad("Bład inicjalizacji słownika magazynów")
            Close()
        End If
        cmb_pole_kh_email.Items.Clear()
        For a = 0 To Form1.KhPolaWlasne.Length - 1
            cmb_pole_kh_email.Items.Add(Form1.KhPolaWlasne(a).NazwaPola)
            If Form1.KhPolaWlasne(a).IDPola = Form1.konf.VInt2 Then
                cmb_pole_kh_email.SelectedIndex = a
            End If
        Next
        cmb_pole_zam_email.Items.Clear()
        cmb_pole_zam_status.Items.Clear()
        ' One loop fills both order combos from the same array, so they share indexes and each
        ' picks its own stored ID: VInt4 for e-mail, VInt3 for status.
        For a = 0 To Form1.ZamPolaWlasne.Length - 1
            cmb_pole_zam_email.Items.Add(Form1.ZamPolaWlasne(a).NazwaPola)
            If Form1.ZamPolaWlasne(a).IDPola = Form1.konf.VInt4 Then
                cmb_pole_zam_email.SelectedIndex = a
            End If
            cmb_pole_zam_status.Items.Add(Form1.ZamPolaWlasne(a).NazwaPola)
            If Form1.ZamPolaWlasne(a).IDPola = Form1.konf.VInt3 Then
                cmb_pole_zam_status.SelectedIndex = a
            End If
        Next
        cmb_pole_fs_kurier.Items.Clear()
        cmb_pole_fs_list.Items.Clear()
        For a = 0 To Form1.FSPolaWlasne.Length - 1
            cmb_pole_fs_kurier.Items.Add(Form1.FSPolaWlasne(a).NazwaPola)
            If Form1.FSPolaWlasne(a).IDPola = Form1.konf.VInt5 Then
                cmb_pole_fs_kurier.SelectedIndex = a
            End If
            cmb_pole_fs_list.Items.Add(Form1.FSPolaWlasne(a).NazwaPola)
            If Form1.FSPolaWlasne(a).IDPola = Form1.konf.VInt6 Then
                cmb_pole_fs_list.SelectedIndex = a
            End If
        Next
        cmb_SymbolTw.Items.Clear()
        For a = 0 To Form1.TwPolaWlasne.Length - 1
            cmb_SymbolTw.Items.Add(Form1.TwPolaWlasne(a).NazwaPola)
            If Form1.TwPolaWlasne(a).IDPola = Form1.konf.VInt9 Then
                cmb_SymbolTw.SelectedIndex = a
            End If
        Next
        cmb_kategoria.Items.Clear()
        ' Adding "Nie używane" first shifts every row up by one, so row a is shown at index a + 1.
        ' A stored 0 keeps index 0 unless some row has ID 0. The comparison on the next lines is
        ' between an Object cell and an Integer and is resolved by late binding.
        cmb_kategoria.Items.Add("Nie używane")
        cmb_kategoria.SelectedIndex = 0
        For a = 0 To Form1.DtKategorie.Rows.Count - 1
            cmb_kategoria.Items.Add(Form1.DtKategorie.Rows(a).Item("kat_Nazwa").ToString)
            If Form1.DtKategorie.Rows(a).Item("kat_id") = Form1.konf.VInt8 Then
                cmb_kategoria.SelectedIndex = a + 1
            End If
        Next
        cmb_flaga.Items.Clear()
        cmb_flaga.Items.Add("Nie używane")
        cmb_flaga.SelectedIndex = 0
        For a = 0 To Form1.DTFlagiZam.Rows.Count - 1
            cmb_flaga.Items.Add(Form1.DTFlagiZam.Rows(a).Item("flg_Text").ToString)
            If Form1.DTFlagiZam.Rows(a).Item("flg_id") = Form1.konf.VInt7 Then
                cmb_flaga.SelectedIndex = a + 1
            End If
        Next

        ' These assignments can raise the CheckedChanged handlers, which enable or disable the
        ' matching groups.
        ch_PotwierdzenieZamówienia.Checked = Form1.konf.VBool1
        ch_wysylac_potwierdzenie_wysylki_towaru.Checked = Form1.konf.VBool2
        ch_EmailGlowny.Checked = Form1.konf.VBool4
        ch_SSL.Checked = Form1.konf.VBool5

        tx_email_od.Text = Form1.konf.VStr2
        tx_email_alert.Text = Form1.konf.VStr1
        tx_smtp_server.Text = Form1.konf.VStr5
        tx_smtp_login.Text = Form1.konf.VStr3
        tx_smtp_haslo.Text = PassDeCode(Form1.konf.VStr4)
        tx_smtp_port.Text = Form1.konf.VInt1.ToString

        tx_html_przyj_zam.Text = Form1.konf.VStrL8
        tx_html_przyj_zam_subj.Text = Form1.konf2.VStr1

        tx_html_potw_zam.Text = Form1.konf.VStrL9
        tx_html_potw_zam_subj.Text = Form1.konf2.VStr2

        tx_html_fs.Text = Form1.konf.VStrL10
        tx_html_fs_subj.Text = Form1.konf2.VStr3
        tx_msgTemat_korekta.Text = Form1.konf2.VStr5

        ' Restores the checked entries from the stored ID string. This relies on Init having
        ' filled the list above.
        OpcMag.ZaznaczID(Form1.konf2.VStrL8)
        Dim DataStartowa As Date = Date.Now
        ' Falls back to the current time when the stored string is empty or unparseable. Example:
        ' an empty VStr4 gives Date.Now.
        If String.IsNullOrEmpty(Form1.konf2.VStr4) OrElse Form1.konf2.VStr4.Length <= 0 OrElse Not IsDate(Form1.konf2.VStr4) OrElse Not Date.TryParse(Form1.konf2.VStr4, DataStartowa) Then
            DataStartowa = Date.Now
        End If
        dt.Value = DataStartowa
    End Sub

    ''' <summary>
    ''' Gives live feedback only and never blocks input; save and the test buttons repeat the same 1
    ''' to 65534 rule. Example: "25" turns the box white, while "70000" or "abc" turns it red.
    ''' </summary>
    Private Sub tx_smtp_port_TextChanged(sender As Object, e As EventArgs) Handles tx_smtp_port.TextChanged
        Dim SmtpPort As Integer
        If IsNumeric(tx_smtp_port.Text) AndAlso Integer.TryParse(tx_smtp_port.Text, SmtpPort) AndAlso SmtpPort > 0 AndAlso SmtpPort < 65535 Then
            tx_smtp_port.BackColor = Color.White
        Else
            tx_smtp_port.BackColor = Color.Red
        End If
    End Sub

    ''' <summary>
    ''' Sends a fixed subject and body from the sender box to the alert address, using the unsaved
    ''' SMTP boxes and the SSL checkbox. An empty result string means success; any other text is
    ''' shown as the error. Unlike save, this method trims the password before its length check.
    ''' </summary>
    Private Sub bt_test_email_alert_Click(sender As Object, e As EventArgs) Handles bt_test_email_alert.Click
        Dim SmtpPort As Integer
        Dim rez As String = ""
        If tx_email_alert.Text.Trim.Length = 0 Or tx_email_od.Text.Trim.Length = 0 Or tx_smtp_server.Text.Trim.Length = 0 Or tx_smtp_login.Text.Trim.Length = 0 Or tx_smtp_haslo.Text.Trim.Length = 0 Or tx_smtp_port.Text.Trim.Length = 0 Then
            TipShowUni(gr_email, ToolTip1, "Błędna konfiguracja serwerów e-mail", True)
            Exit Sub
        End If
        If Not (IsNumeric(tx_smtp_port.Text)) OrElse Not (Integer.TryParse(tx_smtp_port.Text, SmtpPort)) OrElse SmtpPort <= 0 OrElse SmtpPort >= 65535 Then
            TipShowUni(tx_smtp_port, ToolTip1, "Błędy port", True)
            Exit Sub
        End If
        rez = SendEmail(tx_email_od.Text.Trim, tx_email_alert.Text.Trim, tx_smtp_login.Text.Trim, tx_smtp_haslo.Text, tx_smtp_server.Text, "Email testowy alertów", "Email testowy alertów Treść", SmtpPort, , , ch_SSL.Checked)
        If rez.Length > 0 Then
            blad("~Błąd wysyłki testowego emaila" & vbNewLine & rez)
            Exit Sub
        Else
            TipShowUni(bt_test_email_alert, ToolTip1, "Wysyłka OK", True)
        End If
    End Sub

    Private Sub bt_info_tag_Click(sender As Object, e As EventArgs) Handles bt_info_tag.Click
        ' Only shows the list of placeholder tags through blad; nothing in this handler changes
        ' any text.
        blad("W treści powiadomień mailowych można używać wszystkich" & vbNewLine & "TAGów HTML" & vbNewLine & "Jak <b></b> - wytłuszczenie, <i></i> - italic i inne" & vbNewLine & vbNewLine & "Dodatkowo są dostępne następujące skróty oznaczające" & vbNewLine & "(zamieniane na treść)" & vbNewLine & "{DTZK} - Data Zamówienia" & vbNewLine & "{DTZKR} - Oczekiwana Data Realizacji Zamówienia" & vbNewLine & "{DTFS} - Data Faktury" & vbNewLine & "{FSNR} - Numer Faktury" & vbNewLine & "{ZKNR} - Numer Zamówienia Subiektowy" & vbNewLine & "{ZKNRK} - Numer Zamówienia Klienta" & vbNewLine & "{FSWYS} - Sposób wysyłki z pola własnego" & vbNewLine & "{FSNRLIST} - Numer listu przewozowego z pola własnego" & vbNewLine & "{ZKNETTO} - Kwota netto zamówienia" & vbNewLine & "{ZKBRUTTO} - Kwota brutto zamówienia" & vbNewLine & "{FSNETTO} - Kwota netto faktury" & vbNewLine & "{FSBRUTTO} - Kwota brutto faktury" & vbNewLine & "{FSWALUTA} - Waluta faktury" & vbNewLine & "{ZKWALUTA} - Waluta zamówienia" & vbNewLine & "{FSPOBRANIEKARTA} - Kwota pobrania z faktury (karta)" & vbNewLine & "{FSPOBRANIEKREDYT} - Kwota pobrania z faktury (kredyt)" & vbNewLine & "{ZKPOZ} - Pozycje zamówienia" & vbNewLine & "{FSPOZ} - Pozycje faktury/WZ" & vbNewLine & "{ZKFIRMA} - Nazwa (krótka) firmy z zamówienia" & vbNewLine & "{FSFIRMA} - Nazwa (krótka) firmy z faktury" & vbNewLine & "{FSWYSULICA} - Adres Ulica do Wysyłki" & vbNewLine & "      lub WZ (jeśli realizacja ZK jest na WZ)" & vbNewLine & "{FSWYSMIAST} - KodPocztowy Miasto do Wysyłki" & vbNewLine)
    End Sub

    Private Sub ch_wysylac_potwierdzenie_wysylki_towaru_CheckedChanged(sender As Object, e As EventArgs) Handles ch_wysylac_potwierdzenie_wysylki_towaru.CheckedChanged
        If ch_wysylac_potwierdzenie_wysylki_towaru.Checked Then
            gr_wysylka.Enabled = True
        Else
            gr_wysylka.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' When konf.VBool3 is true, the user must confirm a repeat run, and No is the default button.
    ''' After Form1.ZalozPolaWlasne, Load is run again with Nothing arguments to rebuild the combos
    ''' from the refreshed arrays and reselect the stored IDs; this also calls OpcMag.Init again.
    ''' </summary>
    Private Sub bt_PolaDomyslne_Click(sender As Object, e As EventArgs) Handles bt_PolaDomyslne.Click
        If Form1.konf.VBool3 Then
            If MsgBox("Pola domyślne były już zakładane, wywołać procedurę ponownie ?", vbYesNo Or vbDefaultButton2, "Zakładanie pól własnych") = vbNo Then
                Exit Sub
            End If
        End If
        Form1.ZalozPolaWlasne()
        Call fm_konfiguracja_Load(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Test-sends the order-acceptance template for the newest document with dok_Typ 16, ordered by
    ''' dok_DataWyst and then dok_Nr. It passes the unsaved template, subject and SMTP boxes and the
    ''' alert address to Form1.WysylkaPotwierdzenia with 2 as the second argument. A blank trimmed
    ''' result counts as success.
    ''' </summary>
    Private Sub bt_email_PrzyjZam_Click(sender As Object, e As EventArgs) Handles bt_email_PrzyjZam.Click
        Dim DtZamowienie As New DataTable, SmtpPort As Integer, rez As String = ""
        If tx_email_alert.Text.Trim.Length = 0 Or tx_email_od.Text.Trim.Length = 0 Or tx_smtp_server.Text.Trim.Length = 0 Or tx_smtp_login.Text.Trim.Length = 0 Or tx_smtp_haslo.Text.Length = 0 Or tx_smtp_port.Text.Trim.Length = 0 Then
            TipShowUni(gr_email, ToolTip1, "Błędna konfiguracja serwerów e-mail", True)
            Exit Sub
        End If
        If Not (IsNumeric(tx_smtp_port.Text)) OrElse Not (Integer.TryParse(tx_smtp_port.Text, SmtpPort)) OrElse SmtpPort <= 0 OrElse SmtpPort >= 65535 Then
            TipShowUni(tx_smtp_port, ToolTip1, "Błędy port", True)
            Exit Sub
        End If
        Cursor = Cursors.WaitCursor
        If sql_Select(Form1.Myconn.SqlConn, True, DtZamowienie, "SELECT TOP 1 dok_id FROM dbo.dok__dokument WHERE dok_Typ=16 ORDER BY dok_DataWyst DESC, dok_Nr DESC", "Bład odczytu zamówienia", , 1500) Then
            If DtZamowienie.Rows.Count > 0 Then
                rez = Form1.WysylkaPotwierdzenia(CInt(DtZamowienie.Rows(0).Item("dok_id")), 2, tx_html_przyj_zam.Text, tx_html_przyj_zam_subj.Text, tx_email_od.Text, tx_smtp_server.Text, tx_smtp_login.Text, tx_smtp_haslo.Text, SmtpPort, tx_email_alert.Text, True)
                ' The cursor is reset before the message box so it does not stay busy while the
                ' user reads it. The reset after End If covers a failed query and the case where
                ' no rows are found.
                Cursor = Cursors.Default
                If rez.Trim.Length = 0 Then
                    blad("Wysłano powiadomienie poprawnie")
                Else
                    blad("Bład wysyłki Email. Opis błędu: " & rez)
                End If
            Else
                blad("Nie ma żadnego zamówienia na podstawie którego można wysłać przykładowe potwierdzenie złożenia zamówienia")
            End If
        End If
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Differs from the acceptance test only in passing 3 and the confirmation template and subject
    ''' boxes. The same newest-document query, result check and cursor handling apply.
    ''' </summary>
    Private Sub bt_email_PotwZam_Click(sender As Object, e As EventArgs) Handles bt_email_PotwZam.Click
        Dim DtZamowienie As New DataTable, SmtpPort As Integer, rez As String = ""
        If tx_email_alert.Text.Trim.Length = 0 Or tx_email_od.Text.Trim.Length = 0 Or tx_smtp_server.Text.Trim.Length = 0 Or tx_smtp_login.Text.Trim.Length = 0 Or tx_smtp_haslo.Text.Length = 0 Or tx_smtp_port.Text.Trim.Length = 0 Then
            TipShowUni(gr_email, ToolTip1, "Błędna konfiguracja serwerów e-mail", True)
            Exit Sub
        End If
        If Not (IsNumeric(tx_smtp_port.Text)) OrElse Not (Integer.TryParse(tx_smtp_port.Text, SmtpPort)) OrElse SmtpPort <= 0 OrElse SmtpPort >= 65535 Then
            TipShowUni(tx_smtp_port, ToolTip1, "Błędy port", True)
            Exit Sub
        End If
        Cursor = Cursors.WaitCursor
        If sql_Select(Form1.Myconn.SqlConn, True, DtZamowienie, "SELECT TOP 1 dok_id FROM dbo.dok__dokument WHERE dok_Typ=16 ORDER BY dok_DataWyst DESC, dok_Nr DESC", "Bład odczytu zamówienia", , 1500) Then
            If DtZamowienie.Rows.Count > 0 Then
                rez = Form1.WysylkaPotwierdzenia(CInt(DtZamowienie.Rows(0).Item("dok_id")), 3, tx_html_potw_zam.Text, tx_html_potw_zam_subj.Text, tx_email_od.Text, tx_smtp_server.Text, tx_smtp_login.Text, tx_smtp_haslo.Text, SmtpPort, tx_email_alert.Text, True)
                Cursor = Cursors.Default
                If rez.Trim.Length = 0 Then
                    blad("Wysłano powiadomienie poprawnie")
                Else
                    blad("Bład wysyłki Email. Opis błędu: " & rez)
                End If
            Else
                blad("Nie ma żadnego zamówienia na podstawie którego można wysłać przykładowe potwierdzenie złożenia zamówienia")
            End If
        End If
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Chooses the newest dok_Typ 16 document that either is referenced through dok_DoDokId by a
    ''' document of type 2 or 21, or itself references one of type 8. It then test-sends the
    ''' shipping template with 4 as the second argument.
    ''' </summary>
    Private Sub bt_email_WysZam_Click(sender As Object, e As EventArgs) Handles bt_email_WysZam.Click
        Dim DtZamowienie As New DataTable, SmtpPort As Integer, rez As String = ""
        If tx_email_alert.Text.Trim.Length = 0 Or tx_email_od.Text.Trim.Length = 0 Or tx_smtp_server.Text.Trim.Length = 0 Or tx_smtp_login.Text.Trim.Length = 0 Or tx_smtp_haslo.Text.Length = 0 Or tx_smtp_port.Text.Trim.Length = 0 Then
            TipShowUni(gr_email, ToolTip1, "Błędna konfiguracja serwerów e-mail", True)
            Exit Sub
        End If
        If Not (IsNumeric(tx_smtp_port.Text)) OrElse Not (Integer.TryParse(tx_smtp_port.Text, SmtpPort)) OrElse SmtpPort <= 0 OrElse SmtpPort >= 65535 Then
            TipShowUni(tx_smtp_port, ToolTip1, "Błędy port", True)
            Exit Sub
        End If
        Cursor = Cursors.WaitCursor
        If sql_Select(Form1.Myconn.SqlConn, True, DtZamowienie, "SELECT TOP 1 D.dok_id FROM dbo.dok__dokument D LEFT JOIN dbo.dok__dokument DP ON (D.dok_Id=DP.dok_DoDokId AND DP.dok_Typ IN (2,21)) LEFT JOIN dbo.dok__dokument DZ ON (DZ.dok_Id=D.dok_DoDokId AND DZ.dok_Typ=8) WHERE D.dok_Typ=16 AND (DP.dok_id IS NOT NULL OR DZ.dok_Id IS NOT NULL) ORDER BY D.dok_DataWyst DESC, D.dok_Nr DESC", "Bład odczytu zamówienia", , 1500) Then
            If DtZamowienie.Rows.Count > 0 Then
                rez = Form1.WysylkaPotwierdzenia(CInt(DtZamowienie.Rows(0).Item("dok_id")), 4, tx_html_fs.Text, tx_html_fs_subj.Text, tx_email_od.Text, tx_smtp_server.Text, tx_smtp_login.Text, tx_smtp_haslo.Text, SmtpPort, tx_email_alert.Text, True)
                ' The cursor is restored only after End If here, so it stays busy while the result
                ' message is shown.
                If rez.Trim.Length = 0 Then
                    blad("Wysłano powiadomienie poprawnie")
                Else
                    blad("Bład wysyłki Email. Opis błędu: " & rez)
                End If
            Else
                blad("Nie ma żadnego zamówienia na podstawie którego można wysłać przykładowe potwierdzenie złożenia zamówienia")
            End If
        End If
        Cursor = Cursors.Default
    End Sub

End Class
