''' <summary>The start in a window: database, licence and trial, login, the program's tables and fields; the About box.</summary>
<Collection("Program")>
Public Class StartTesty
    <Fact>
    Public Sub Start_w_oknie_zaklada_tabele_ustawienia_i_pola_wlasne()
        Srodowisko.NowaBaza()
        Using d As New Dialogi()
            Dim f = Srodowisko.StartOkna()
            Assert.Equal("Potwierdzanie Zamówień GT - Firma Przykładowa Sp. z o.o.", f.Text)
            ' The two spaces between the user name and "Wersja" are part of the expected status
            ' text, so the comparison is exact.
            Assert.Equal("Zalogowano: Szef  Wersja SQL 12.00.2000", f.pgtxt.Text)
            Assert.True(f.werdem.Visible)
            ' Contains is used because d.Tekst() gathers every dialog shown during the start, not
            ' only this message.
            Assert.Contains("Aktywowano czasową wersję próbną programu Potwierdzanie Zamówień GT" & vbNewLine & "Wersja DEMO aktywna do dnia: 31.12.2039", d.Tekst())
            ' The first start leaves five status descriptions and an empty send log, which the
            ' later sending tests rely on.
            Assert.Equal(5, CInt(Srodowisko.Wykonaj("SELECT COUNT(*) FROM ralsaza_OpisStatusuWysylki")))
            Assert.Equal(0, CInt(Srodowisko.Wykonaj("SELECT COUNT(*) FROM ralsaza_LogWysylkiEmail")))
            ' VStr5 is the prefix that WysylkaTesty later expects in a resent notice's subject
            ' ("KOREKTA Potwierdzenie…"), and VStr4 is compared with today's date in dd.MM.yyyy
            ' form.
            Assert.Equal({"KOREKTA", "-1", Date.Today.ToString("dd.MM.yyyy")}, {f.konf2.VStr5, f.konf2.VStrL8, f.konf2.VStr4})
            ' Every field the first start creates is found in its list, with a type the settings window accepts.
            Assert.True(f.konf.VBool3)
            ' Single throws when a list holds no field or more than one field with the stored ID,
            ' so each konf ID must match exactly one field in its list.
            Dim pola = {f.FSPolaWlasne.Single(Function(p) p.IDPola = f.konf.VInt5), f.FSPolaWlasne.Single(Function(p) p.IDPola = f.konf.VInt6),
                        f.ZamPolaWlasne.Single(Function(p) p.IDPola = f.konf.VInt3), f.ZamPolaWlasne.Single(Function(p) p.IDPola = f.konf.VInt4),
                        f.KhPolaWlasne.Single(Function(p) p.IDPola = f.konf.VInt2)}
            Assert.Equal({"Pole Rozszerzone: Sposób wysyłki towaru", "Pole Rozszerzone: Numer Listu Przewozowego", "Pole Rozszerzone: Status Wysyłki Powiadomienia",
                          "Pole Rozszerzone: Adres E-mail Powiadomienia ZK", "Pole Rozszerzone: Adres E-mail Powiadomienia"}, pola.Select(Function(p) p.NazwaPola))
            ' The enum values are compared as integers, in the same order as pola.
            Assert.Equal(New Integer() {Form1.enumPolaWlTyp.nCałkowita, Form1.enumPolaWlTyp.Opisowa, Form1.enumPolaWlTyp.NId, Form1.enumPolaWlTyp.Opisowa, Form1.enumPolaWlTyp.Opisowa},
                         pola.Select(Function(p) p.TypPola))
            ' The counts are exact, so any extra rows written by the start would make these checks
            ' fail.
            Assert.Equal(6, CInt(Srodowisko.Wykonaj("SELECT COUNT(*) FROM pw_Pole WHERE pwp_Nazwa='Sposób wysyłki towaru'")))
            Assert.Equal(8, CInt(Srodowisko.Wykonaj("SELECT COUNT(*) FROM sl_Wlasny")))
            ' 2 is also the value WysylkaTesty writes into this field before pressing bt_ZamPotw
            ' again.
            Assert.Equal(2, CInt(Srodowisko.Wykonaj($"SELECT pwp_Domyslna FROM pw_Pole WHERE pwp_Id={f.konf.VInt3}")))
            ' A stored licence record can't be verified, so it is refused.
            Srodowisko.Wykonaj("INSERT INTO ralsaza_Licencja VALUES (38, 'klucz')")
            ' With False as the second argument, reading the row inserted just above must return
            ' False.
            Assert.False(f.LicInfo.ReadLicenseDB(f.Myconn.SqlConn, False))
            f.Close()
        End Using
        ' The next start of the same database finds its fields and settings, and the trial running.
        Using d As New Dialogi()
            ' The row inserted in the first block is removed, so the second start finds no stored
            ' licence.
            Srodowisko.Wykonaj("DELETE FROM ralsaza_Licencja")
            Dim f = Srodowisko.StartOkna()
            Assert.Contains("Uruchomiono wersję testową programu." & vbNewLine & "Program będzie działał bez ograniczeń do dnia: 31.12.2039", d.Tekst())
            ' The second start must not ask about a licence again.
            Assert.DoesNotContain("Czy posiadasz licencję", d.Tekst())
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub Wersja_probna_mija_po_dacie_konca()
        Srodowisko.NowaBaza()
        Using conn = Srodowisko.Polaczenie()
            ' Only the demo flag and the label change between calls, and yesterday's date is
            ' passed in every call.
            Dim sprawdz = Function(demo As Boolean, etykieta As Label) Konfiguracja_RALSAZA.SprawdzWersjaDemoCzasowa(Form1.ProgramNumer, demo, Nothing, 100, conn, Form1.Reg_Proj,
                                                                                                   Date.Today.AddDays(-1), 0, etykieta, Form1.okNip, True, "", "", "")
            Dim werdem As New Label With {.Visible = False}
            ' With demo False the call succeeds and the label stays hidden.
            Assert.True(sprawdz(False, werdem))
            Assert.False(werdem.Visible)
            Assert.True(sprawdz(True, werdem))
            Assert.True(werdem.Visible)
            ' This call repeats the previous arguments yet must return False, so the test depends
            ' on this order of calls.
            Assert.False(sprawdz(True, werdem))
        End Using
    End Sub

    <Fact>
    Public Sub Pierwszy_start_wybiera_baze_w_oknie_i_loguje_uzytkownika_GT()
        Srodowisko.NowaBaza()
        ' Without KonfiguracjaBazy.xml the start must show fm_konfiguracja_bazy, and the file is
        ' checked at the end for the chosen database.
        File.Delete(Path.Combine(Srodowisko.KatalogProgramu, "KonfiguracjaBazy.xml"))
        ' The empty Pusta.sqlite file in KatalogBaz is the database later picked as "Pusta" and
        ' refused as not a GT company database.
        File.WriteAllText(Path.Combine(Srodowisko.KatalogBaz, "Pusta.sqlite"), "")
        ' Setting the password to szef1 makes the first login attempt with "szef" fail.
        Srodowisko.Wykonaj("UPDATE pd_Uzytkownik SET uz_Haslo='szef1'")
        Using d As New Dialogi()
            ' The handler tries a wrong server password, then the right one, then the non-GT
            ' database, and only then the prepared one, checking the message after each failure.
            d.Gdy(Of fm_konfiguracja_bazy)(Sub(b)
                                               b.tx_serwer.Text = "127.0.0.1," & Srodowisko.PortSql
                                               b.tx_login.Text = "sa"
                                               b.tx_haslo.Text = "zle"
                                               b.bt_polacz.PerformClick()
                                               Assert.Contains("Login failed for user 'sa'.", d.Tekst())
                                               b.tx_haslo.Text = "Haslo123"
                                               b.bt_polacz.PerformClick()
                                               b.lb_bazy.SelectedItem = "Pusta"
                                               b.bt_ok.PerformClick()
                                               Assert.Contains("Baza Pusta nie jest bazą podmiotu GT", d.Tekst())
                                               b.lb_bazy.SelectedItem = Srodowisko.Baza
                                               b.bt_ok.PerformClick()
                                           End Sub)
            ' The first attempt must fail with a wrong-password message naming the user, and the
            ' second must log in.
            d.Gdy(Of GT_Login)(Sub(l)
                                   l.tx_haslo.Text = "szef"
                                   l.bt_ok.PerformClick()
                                   Assert.Contains("Błędne hasło użytkownika Szef", d.Tekst())
                                   l.tx_haslo.Text = "szef1"
                                   l.bt_ok.PerformClick()
                               End Sub)
            Dim f = Srodowisko.StartOkna()
            Assert.Equal(Srodowisko.Baza, f.Myconn.SqlConn.Database)
            ' The login must give GT user 1 and GTKasaId -1.
            Assert.Equal({1, -1}, {f.Myconn.GTUserId, f.Myconn.GTKasaId})
            Assert.Contains($"Baza=""{Srodowisko.Baza}""", File.ReadAllText(Path.Combine(Srodowisko.KatalogProgramu, "KonfiguracjaBazy.xml")))
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub Zmiana_bazy_otwiera_wybrana_baze_i_loguje_ponownie()
        Using d As New Dialogi()
            Dim f = StartSkonfigurowany()
            Dim druga = Srodowisko.UtworzBaze()
            d.Gdy(Of fm_konfiguracja_bazy)(Sub(b)
                                               ' The window opens already filled with the server
                                               ' and login of the current connection.
                                               Assert.Equal({"127.0.0.1," & Srodowisko.PortSql, "sa"}, {b.tx_serwer.Text, b.tx_login.Text})
                                               b.bt_polacz.PerformClick()
                                               b.lb_bazy.SelectedItem = druga
                                               b.bt_ok.PerformClick()
                                           End Sub)
            ' Clearing the messages here lets the next checks see only what the database change
            ' shows.
            d.Komunikaty.Clear()
            f.ZmianaBazyToolStripMenuItem.PerformClick()
            Assert.Equal(druga, f.Myconn.SqlConn.Database)
            ' The other database has its own trial, which is activated on the change.
            Assert.Contains("Aktywowano czasową wersję próbną", d.Tekst())
            Assert.Equal(1, f.Myconn.GTUserId)
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub O_programie_pokazuje_wersje_i_licencje()
        Using d As New Dialogi()
            Dim tekst = ""
            Dim f = StartSkonfigurowany()
            ' The handler copies lb_opis before bt_ok closes the window, so tekst is set once
            ' PerformClick returns.
            d.Gdy(Of fm_about)(Sub(a)
                                   tekst = a.lb_opis.Text
                                   a.bt_ok.PerformClick()
                               End Sub)
            f.OprogramieToolStripMenuItem.PerformClick()
            Assert.Equal("Potwierdzanie Zamówień GT" & vbNewLine & "Wersja: 1.09 18.04.2021" & vbNewLine & vbNewLine & "Licencja: Wersja DEMO" & vbNewLine &
                         "NIP: 111-111-11-11" & vbNewLine & "Numer licencji: 0", tekst)
            f.Close()
        End Using
    End Sub
End Class
