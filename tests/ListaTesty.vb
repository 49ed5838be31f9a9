''' <summary>The window's lists: orders waiting for a notice, and the send log over a period.</summary>
<Collection("Program")>
Public Class ListaTesty
    ''' <summary>
    ''' Sorted, so the checks do not depend on the order in which the window lists its rows.
    ''' </summary>
    Private Shared Function Numery(dt As DataTable, kolumna As String) As String()
        Return dt.Rows.Cast(Of DataRow).Select(Function(r) r(kolumna).ToString).OrderBy(Function(x) x).ToArray()
    End Function

    <Fact>
    Public Sub Zamowienia_czekajace_wg_rodzaju_powiadomienia_i_F5()
        Using d As New Dialogi()
            Dim f = StartSkonfigurowany()
            Zamowienie(f, 21)
            Zamowienie(f, 22, statusWys:=3, flaga:=2)
            Zamowienie(f, 23, statusWys:=3)
            Zamowienie(f, 24, statusWys:=3)
            Faktura(f, 24)
            Zamowienie(f, 25, statusWys:=5)
            Zamowienie(f, 26, data:=Date.Today.AddDays(-1).ToString("yyyy-MM-dd\T10:00:00"))
            ' Only 21 (status 2), 22 (status 3 with flag 2) and 24 (status 3 with an invoice) wait
            ' for a notice. 23 has status 3 but neither a flag nor an invoice, 25 has status 5,
            ' and 26 is dated yesterday.
            Srodowisko.F5(f)
            Assert.Equal({"ZK 21/MAG/2026", "ZK 22/MAG/2026", "ZK 24/MAG/2026"}, Numery(f.DTZam, "dok_NrPelny"))
            ' Only the invoiced order gets its invoice number in dok_Real.
            Assert.Equal({"FS 124/MAG/2026"}, f.DTZam.Select("dok_Real<>''").Select(Function(r) r("dok_Real").ToString))
            Dim oczekujace As New List(Of String())
            ' Entries 1 to 3 each pick one notice kind: received, ready and dispatched.
            For i = 1 To 3
                f.cmb_ZamowieniaCzekajace.SelectedIndex = i
                oczekujace.Add(Numery(f.DTZam, "dok_NrPelny"))
            Next
            Assert.Equal({"ZK 21/MAG/2026"}, oczekujace(0))
            Assert.Equal({"ZK 22/MAG/2026"}, oczekujace(1))
            Assert.Equal({"ZK 24/MAG/2026"}, oczekujace(2))
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub Log_wysylek_za_wybrany_okres_i_status()
        Using d As New Dialogi()
            Dim f = StartSkonfigurowany()
            Dim dzis = Date.Today
            ' Rows at 23:30 today, 29 days ago, 30 days ago and on 10 March 2025, with send
            ' statuses 1, 0, 1 and 1. The late hour checks that a period's last day counts in
            ' full.
            For Each w In {(1, dzis, 1), (2, dzis.AddDays(-29), 0), (3, dzis.AddDays(-30), 1), (4, New Date(2025, 3, 10), 1)}
                Srodowisko.Wykonaj($"INSERT INTO ralsaza_LogWysylkiEmail (eml_DokId, eml_Rodzaj, eml_DateTime, eml_Status, eml_Info, eml_dokNrPelny, eml_dokPlatnikAdreshId) VALUES ({w.Item1}, 2, '{w.Item2:yyyy-MM-dd}T23:30:00', {w.Item3}, '', 'ZK {w.Item1}', -1)")
            Next
            ' The default period is the last 30 days counting today, so the row that is 30 days
            ' old falls out.
            Assert.Equal({dzis.AddDays(-29), dzis}, {f.WybranyOkres.DataOd, f.WybranyOkres.DataDo})
            Assert.Equal("Ostatnie 30 dni: " & dzis.AddDays(-29).ToString("dd.MM.yyyy") & " - " & dzis.ToString("dd.MM.yyyy"), f.lk_Okres.Text)
            Dim status = CType(f.Controls.Find("cmb_log_Status", True).Single(), ComboBox)
            ' Index 1 lists status 0, index 2 lists status 1, and index 0 lists every status of
            ' the period.
            status.SelectedIndex = 1
            Assert.Equal({"ZK 2"}, Numery(f.DTLog, "eml_dokNrPelny"))
            status.SelectedIndex = 2
            Assert.Equal({"ZK 1"}, Numery(f.DTLog, "eml_dokNrPelny"))
            status.SelectedIndex = 0
            Assert.Equal({"ZK 1", "ZK 2"}, Numery(f.DTLog, "eml_dokNrPelny"))
            ' Answers the period dialog that the link opens with a free range of 1 to 10 March
            ' 2025.
            d.GdyTytul("Wybierz Okres", Sub(o)
                                            o.Controls.OfType(Of ListBox).Single().SelectedItem = "Dowolny okres…"
                                            Dim daty = o.Controls.OfType(Of DateTimePicker).ToArray()
                                            daty(0).Value = New Date(2025, 3, 1)
                                            daty(1).Value = New Date(2025, 3, 10)
                                            CType(o.AcceptButton, Button).PerformClick()
                                        End Sub)
            Srodowisko.Klik(f.lk_Okres)
            Assert.Equal({New Date(2025, 3, 1), New Date(2025, 3, 10)}, {f.WybranyOkres.DataOd, f.WybranyOkres.DataDo})
            ' Only row 4 falls in the chosen range, and its 23:30 time on the end day is included.
            Assert.Equal({"ZK 4"}, Numery(f.DTLog, "eml_dokNrPelny"))
            f.Close()
        End Using
    End Sub
End Class
