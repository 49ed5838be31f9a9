''' <summary>The settings window: load, checks, save, warehouses, test mails and the default-fields button.</summary>
<Collection("Program")>
Public Class KonfiguracjaTesty
    <Fact>
    Public Sub Zapis_ustawien_sprawdza_pola_i_filtruje_magazyny()
        Using d As New Dialogi()
            Dim f = StartSkonfigurowany()
            Zamowienie(f, 61, mag:=1)
            Zamowienie(f, 62, mag:=2)
            Dim odrzucone As New List(Of String)
            ' Answers the warehouse picker that lb_magazyny opens later: the first entry is
            ' unchecked and M2 checked. It is registered before the settings action but never
            ' takes fm_konfiguracja, because Dialogi gives a plain-Form action only to forms whose
            ' exact type is Form.
            d.GdyTytul("Wybierz Magazyny", Sub(w)
                                               Dim lista = w.Controls.OfType(Of CheckedListBox).Single()
                                               lista.SetItemChecked(0, False)
                                               lista.SetItemChecked(lista.Items.IndexOf("M2 - Magazyn drugi"), True)
                                               CType(w.AcceptButton, Button).PerformClick()
                                           End Sub)
            ' The menu click below shows the settings window modally, so all its steps are queued
            ' here first; Dialogi's timer runs them once the window is up.
            d.Gdy(Of fm_konfiguracja)(Sub(k)
                                          Assert.Equal({Alert, "127.0.0.1", "tajne", Srodowisko.PortSmtp.ToString, "dowolny"}, {k.tx_email_alert.Text, k.tx_smtp_server.Text, k.tx_smtp_haslo.Text, k.tx_smtp_port.Text, k.lb_magazyny.Text})
                                          ' A port above 65535 turns the field red at once, and
                                          ' the save that follows leaves its refusal in the
                                          ' field's tooltip.
                                          k.tx_smtp_port.Text = "70000"
                                          Assert.Equal(Color.Red, k.tx_smtp_port.BackColor)
                                          k.bt_zapisz.PerformClick()
                                          odrzucone.Add(k.ToolTip1.GetToolTip(k.tx_smtp_port))
                                          k.tx_smtp_port.Text = "2525"
                                          Assert.Equal(Color.White, k.tx_smtp_port.BackColor)
                                          ' Index 0 of the flag list counts as no choice, so this
                                          ' save is refused with the flag message.
                                          k.cmb_flaga.SelectedIndex = 0
                                          k.bt_zapisz.PerformClick()
                                          odrzucone.Add(k.ToolTip1.GetToolTip(k.cmb_flaga))
                                          k.ch_PotwierdzenieZamówienia.Checked = False
                                          Assert.False(k.gr_potwier_zam.Enabled)
                                          ' Opens the warehouse picker, which the action above
                                          ' answers, so the label then shows M2 instead of
                                          ' dowolny.
                                          Srodowisko.Klik(k.lb_magazyny)
                                          Assert.Equal("M2 - Magazyn drugi", k.lb_magazyny.Text)
                                          k.bt_info_tag.PerformClick()
                                          ' The tag list appears as a message box, which Dialogi
                                          ' records and answers, so its text is read from d.Tekst.
                                          Assert.Contains("{ZKPOZ} - Pozycje zamówienia", d.Tekst())
                                          k.tx_msgTemat_korekta.Text = "POPRAWKA"
                                          k.tx_smtp_haslo.Text = "nowe"
                                          k.bt_zapisz.PerformClick()
                                      End Sub)
            f.KonfiguracjaToolStripMenuItem.PerformClick()
            Assert.Equal({"Błędy port", "Należy wybrać co oznacza zamówienie potwierdzone"}, odrzucone)
            Using conn = Srodowisko.Polaczenie()
                ' Settings sit in two Konfiguracja_RALSAZA rows for this program, 0 and 1. The
                ' password is stored encoded and is decoded before the comparison, and the
                ' warehouse filter holds 2, the id that StartSkonfigurowany gave M2.
                Dim konf As New Konfiguracja_RALSAZA(conn, 0, Form1.ProgramNumer), konf2 As New Konfiguracja_RALSAZA(conn, 1, Form1.ProgramNumer)
                Assert.Equal({"nowe", "2525", "False", "POPRAWKA", "2"}, {PassDeCode(konf.VStr4), konf.VInt1.ToString, konf.VBool1.ToString, konf2.VStr5, konf2.VStrL8})
            End Using
            ' After the reload only order 62 of warehouse 2 is listed, because the saved filter
            ' drops 61 of warehouse 1.
            Srodowisko.F5(f)
            Assert.Equal({"ZK 62/MAG/2026"}, f.DTZam.Rows.Cast(Of DataRow).Select(Function(r) r("dok_NrPelny").ToString))
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub Maile_testowe_ida_na_adres_alertow_bez_zmiany_statusu()
        Using d As New Dialogi()
            Dim f = StartSkonfigurowany()
            Zamowienie(f, 71)
            ' Faktura numbers the invoice zk + 100, so order 71 gets FS 171, which the dispatch
            ' notice must quote.
            Faktura(f, 71)
            d.Gdy(Of fm_konfiguracja)(Sub(k)
                                          k.bt_test_email_alert.PerformClick()
                                          Assert.Equal("Wysyłka OK", k.ToolTip1.GetToolTip(k.bt_test_email_alert))
                                          k.bt_email_PrzyjZam.PerformClick()
                                          k.bt_email_PotwZam.PerformClick()
                                          k.bt_email_WysZam.PerformClick()
                                          ' Cancel closes the window, and that lets the menu click
                                          ' below return.
                                          k.bt_anuluj.PerformClick()
                                      End Sub)
            f.KonfiguracjaToolStripMenuItem.PerformClick()
            Dim m = Srodowisko.Maile()
            Assert.Equal({"Email testowy alertów", "Potwierdzenie przyjęcia zamówienia", "Zamówienie gotowe do wysyłki", "Zamówienie zostało przekazane do wysyłki"}, m.Select(Function(x) x(1)))
            Assert.All(m, Sub(x) Assert.Equal(Alert, x(0)))
            Assert.Contains("FS 171/MAG/2026", m(3)(2))
            ' There are three confirmations for four mails, because the alert test reports through
            ' its tooltip instead.
            Assert.Equal(3, d.Komunikaty.Where(Function(x) x = "Wysłano powiadomienie poprawnie").Count)
            ' Test mails leave the order as it was: the notice status stays 2 and the send log
            ' stays empty.
            Assert.Equal(2, StatusWysylki(f, 71))
            Assert.Equal(0, CInt(Srodowisko.Wykonaj("SELECT COUNT(*) FROM ralsaza_LogWysylkiEmail")))
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub Pola_domyslne_w_polu_kontrahenta_i_ponownie_z_przycisku()
        ' Unlike StartSkonfigurowany, no settings are written here, so the window starts on a new
        ' company.
        Srodowisko.NowaBaza()
        Using d As New Dialogi()
            ' Answers No to the first Yes/No question of the start; Dialogi answers Yes to any
            ' question that is not queued.
            d.TakNie.Enqueue(False)
            Dim f = Srodowisko.StartOkna()
            Assert.Equal(-1, f.konf.VInt2)
            Assert.Equal("Adres E-mail", Srodowisko.Wykonaj("SELECT khp_Nazwa1 FROM kh_parametrG"))
            Dim pola = CInt(Srodowisko.Wykonaj("SELECT COUNT(*) FROM pw_Pole"))
            d.Komunikaty.Clear()
            ' Yes to running the default-field procedure again, then No to the next question it
            ' asks.
            d.TakNie.Enqueue(True)
            d.TakNie.Enqueue(False)
            d.Gdy(Of fm_konfiguracja)(Sub(k)
                                          k.bt_PolaDomyslne.PerformClick()
                                          Assert.Equal("Pole Własne 1: Adres E-mail", k.cmb_pole_kh_email.Text)
                                          k.bt_anuluj.PerformClick()
                                      End Sub)
            f.KonfiguracjaToolStripMenuItem.PerformClick()
            Assert.Contains("Pola domyślne były już zakładane, wywołać procedurę ponownie ?", d.Tekst())
            Assert.Contains("Pole własne/słownik: Sposób wysyłki towaru istnieje, więc nie zakładam", d.Tekst())
            Assert.Contains("Pole własne: Adres E-mail istnieje, więc nie zakładam", d.Tekst())
            Assert.Equal(pola, CInt(Srodowisko.Wykonaj("SELECT COUNT(*) FROM pw_Pole")))
            ' The customer's e-mail now comes from the built-in field.
            f.konf.VStr1 = Alert : f.konf.VStr2 = "sklep@example.com" : f.konf.VStr3 = "sklep" : f.konf.VStr4 = PassCode("x")
            f.konf.VStr5 = "127.0.0.1" : f.konf.VInt1 = Srodowisko.PortSmtp : f.konf.VBool1 = False
            ' The order's e-mail field is empty, kh_EMail holds glowny91 and kh_Pole1 holds pole1.
            ' The mail to pole1 therefore shows that the address comes from the customer's own
            ' field 1, not from kh_EMail.
            Zamowienie(f, 91, email:="")
            Srodowisko.Wykonaj("UPDATE kh__Kontrahent SET kh_Pole1='pole1@example.com' WHERE kh_Id=91")
            f.bt_ZamPotw.PerformClick()
            Assert.Equal("pole1@example.com", Srodowisko.Maile().Single()(0))
            f.Close()
        End Using
    End Sub
End Class
