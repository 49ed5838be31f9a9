''' <summary>The three notices sent from the window's buttons, and where their errors go.</summary>
<Collection("Program")>
Public Class WysylkaTesty
    <Fact>
    Public Sub Przyjecie_zamowienia_wysyla_mail_zmienia_status_i_zapisuje_log()
        Using d As New Dialogi()
            Dim f = StartSkonfigurowany()
            ' Order 12 has an empty e-mail address, so at first only order 11 gets a notice.
            Zamowienie(f, 11)
            Zamowienie(f, 12, email:="")
            f.bt_ZamPotw.PerformClick()
            Dim m = Srodowisko.Maile()
            Assert.Single(m)
            ' The first two items are the recipient and the subject, and item 2 is the body.
            Assert.Equal({Klient, "Potwierdzenie przyjęcia zamówienia"}, m(0).Take(2))
            ' The gross total 332,10 is the net 270,00 × 1.23.
            For Each tekst In {"<b>KL-11</b>", "Dla firmy: Klient 11 Sp. z o.o.", "<b>ZK 11/MAG/2026</b> w dniu " & Date.Today.ToString("dd.MM.yyyy"), "netto:    270,00 brutto:    332,10 PLN", "<TD class=""left"">TW-11</TD>"}
                Assert.Contains(tekst, m(0)(2))
            Next
            Assert.Equal(3, StatusWysylki(f, 11))
            ' One log row is expected for order 11, with eml_Rodzaj 2 and eml_Status 1.
            Assert.Equal(1, CInt(Srodowisko.Wykonaj("SELECT COUNT(*) FROM ralsaza_LogWysylkiEmail WHERE eml_DokId=11 AND eml_Rodzaj=2 AND eml_Status=1 AND eml_dokNrPelny='ZK 11/MAG/2026'")))
            ' The customer's main address counts only with VBool4; a second notice of a kind is a correction.
            f.konf.VBool4 = True
            ' Writing 2 into the field with ID VInt3 makes order 11 due for a confirmation again.
            Srodowisko.Wykonaj($"UPDATE pw_Dane SET {Kolumna(f.konf.VInt3)}=2 WHERE pwd_IdObiektu=11")
            f.bt_ZamPotw.PerformClick()
            m = Srodowisko.Maile()
            ' The earlier mail plus two new ones give 3: a correction to order 11 and a first
            ' notice to order 12's main address.
            Assert.Equal(3, m.Count)
            Assert.Contains({Klient, "KOREKTA Potwierdzenie przyjęcia zamówienia"}, m.Select(Function(x) x.Take(2).ToArray()))
            Assert.Contains({"glowny12@example.com", "Potwierdzenie przyjęcia zamówienia"}, m.Select(Function(x) x.Take(2).ToArray()))
            ' When the item query fails (the product symbol field is gone), nothing is mailed and the status stays.
            f.konf.VInt9 = 999
            Srodowisko.Wykonaj($"UPDATE pw_Dane SET {Kolumna(f.konf.VInt3)}=2 WHERE pwd_IdObiektu=11")
            f.bt_ZamPotw.PerformClick()
            Assert.Equal(3, Srodowisko.Maile().Count)
            ' The status stays at the 2 written above.
            Assert.Equal(2, StatusWysylki(f, 11))
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub Gotowosc_tylko_z_flaga_i_gdy_wlaczona()
        Using d As New Dialogi()
            Dim f = StartSkonfigurowany()
            ' Both orders have status 3, but only order 31 carries flag 2.
            Zamowienie(f, 31, statusWys:=3, flaga:=2)
            Zamowienie(f, 32, statusWys:=3)
            f.bt_ZamReal.PerformClick()
            Dim m = Srodowisko.Maile()
            Assert.Single(m)
            Assert.Equal({Klient, "Zamówienie gotowe do wysyłki"}, m(0).Take(2))
            Assert.Contains("Zostało już skompletowane", m(0)(2))
            ' Only the mailed order moves to status 4, and order 32 stays at 3.
            Assert.Equal({4, 3}, {StatusWysylki(f, 31), StatusWysylki(f, 32)})
            f.konf.VBool1 = False
            f.bt_ZamReal.PerformClick()
            ' With VBool1 off, the button only shows a message and sends nothing.
            Assert.Contains("Wysyłka potwierdzeń realizacji jest wyłączona w konfiguracji programu", d.Tekst())
            Assert.Single(Srodowisko.Maile())
            ' A flag no longer among GT's flags matches no order, and the query still runs.
            f.konf.VBool1 = True
            f.konf.VInt7 = 99
            d.Komunikaty.Clear()
            f.bt_ZamReal.PerformClick()
            ' No message at all means the query ran without error.
            Assert.Empty(d.Komunikaty)
            Assert.Single(Srodowisko.Maile())
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub Wydanie_z_danymi_faktury_kuriera_i_adresu_dostawy()
        Using d As New Dialogi()
            Dim f = StartSkonfigurowany()
            ' The template joins placeholders with "|", so the order of the values in the body can
            ' be checked.
            f.konf.VStrL10 = "{FSNR}|{DTFS}|{FSWYS}|{FSNRLIST}|{FSWYSULICA}|{FSWYSMIAST}|{FSPOBRANIEKARTA}|{FSFIRMA}|{FSPOZ}"
            Zamowienie(f, 41, statusWys:=3)
            Faktura(f, 41)
            f.bt_zamFS.PerformClick()
            Dim m = Srodowisko.Maile()
            Assert.Single(m)
            Assert.Equal({Klient, "Zamówienie zostało przekazane do wysyłki"}, m(0).Take(2))
            ' The values appear in template order: number, date, courier, waybill, street,
            ' postcode and city, amount, company, and then the item table.
            Assert.Contains("FS 141/MAG/2026|" & Date.Today.ToString("dd.MM.yyyy") & "|DHL|LP141|ul. Krótka 5|30-001 Kraków|   332,10|Klient 41 Sp. z o.o.|<TABLE", m(0)(2))
            ' The handover notice sets status 5.
            Assert.Equal(5, StatusWysylki(f, 41))
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub Bledy_na_ekranie_albo_mailem_na_adres_alertow()
        Using d As New Dialogi()
            Dim f = StartSkonfigurowany()
            Zamowienie(f, 81, email:="zły adres")
            f.bt_ZamPotw.PerformClick()
            ' While ch_blady is checked, a send error is shown on screen and no mail leaves.
            Assert.Contains("BŁĄD: Zamówienie: ZK 81/MAG/2026 Potwierdzenie złożenia zamówienia  Email: zły adres", d.Tekst())
            Assert.Empty(Srodowisko.Maile())
            ' The failed send is still logged, with eml_Status 0.
            Assert.Equal(1, CInt(Srodowisko.Wykonaj("SELECT COUNT(*) FROM ralsaza_LogWysylkiEmail WHERE eml_DokId=81 AND eml_Status=0")))
            d.Komunikaty.Clear()
            ' With ch_blady unchecked, the same error goes by mail to the Alert address instead of
            ' the screen.
            f.ch_blady.Checked = False
            f.bt_ZamPotw.PerformClick()
            Assert.DoesNotContain("BŁĄD", d.Tekst())
            Dim m = Srodowisko.Maile()
            Assert.Single(m)
            Assert.Equal({Alert, "Błąd w wysyłce Potwierdzeń Zamówień GT. Firma: Firma Przykładowa Sp. z o.o."}, m(0).Take(2))
            ' The alert body repeats the on-screen error text.
            Assert.Contains("BŁĄD: Zamówienie: ZK 81/MAG/2026", m(0)(2))
            f.Close()
        End Using
    End Sub
End Class
