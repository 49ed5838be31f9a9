''' <summary>Unattended runs (/ZK, /FS), the log and its error mail, and the exit: each ends its process with End.</summary>
<Collection("Program")>
Public Class AutomatTesty
    Private Const Program As String = "PotwierdzanieZamowienGT.exe"

    ''' <summary>Orders waiting for each notice: received (51), ready (52) and dispatched (53).</summary>
    Private Shared Function TrzyZamowienia() As Form1
        Dim f = StartSkonfigurowany()
        Zamowienie(f, 51)
        Zamowienie(f, 52, statusWys:=3, flaga:=2)
        Zamowienie(f, 53, statusWys:=4)
        Faktura(f, 53)
        f.Close()
        Return f
    End Function

    <Fact>
    Public Sub ZK_wysyla_przyjecia_i_gotowosci_i_konczy_program()
        Dim f As Form1
        Using d As New Dialogi()
            f = TrzyZamowienia()
        End Using
        Assert.Equal(0, Srodowisko.StartProcesu(Program, "/ZK"))
        Assert.Equal({"Potwierdzenie przyjęcia zamówienia", "Zamówienie gotowe do wysyłki"}, Srodowisko.Maile().Select(Function(m) m(1)))
        Assert.Equal({3, 4, 4}, {StatusWysylki(f, 51), StatusWysylki(f, 52), StatusWysylki(f, 53)})
    End Sub

    <Fact>
    Public Sub FS_wysyla_tez_wydania_towaru()
        Dim f As Form1
        Using d As New Dialogi()
            f = TrzyZamowienia()
        End Using
        Assert.Equal(0, Srodowisko.StartProcesu(Program, "/fs"))
        Assert.Equal({"Potwierdzenie przyjęcia zamówienia", "Zamówienie gotowe do wysyłki", "Zamówienie zostało przekazane do wysyłki"}, Srodowisko.Maile().Select(Function(m) m(1)))
        Assert.Equal({3, 4, 5}, {StatusWysylki(f, 51), StatusWysylki(f, 52), StatusWysylki(f, 53)})
    End Sub

    <Fact>
    Public Sub Log_miesieczny_i_bledy_dnia_mailem_po_koncu_wersji_probnej()
        Using d As New Dialogi()
            TrzyZamowienia()
        End Using
        Srodowisko.Wykonaj($"UPDATE ralsaza_WersjaDemo SET wd_DataKonca='{Date.Today.AddDays(-1):yyyy-MM-dd}T00:00:00'")
        Assert.Equal(0, Srodowisko.StartProcesu(Program, "/ZK"))
        Dim m = Srodowisko.Maile().Single()
        Assert.Equal(Alert, m(0))
        Assert.Contains("Błąd. Minęła wersja DMEO", m(2))
        Dim log = File.ReadAllText(Path.Combine(Srodowisko.KatalogProgramu, $"PotwierdzanieZamGT_{Date.Now:MM}_{Date.Now:yyyy}.log"), Text.Encoding.GetEncoding(1250))
        Assert.Contains("Uruchomiono program na komputerze: " & Environment.MachineName & " w trybie : automatycznej synchronizacji:  Zamówień", log)
    End Sub

    <Fact>
    Public Sub Wyjscie_z_menu_i_przyciskiem_konczy_program()
        Using d As New Dialogi()
            StartSkonfigurowany().Close()
        End Using
        Assert.Equal(0, Srodowisko.StartProcesu("PotwierdzanieZamowienGT.Tests.exe", "menu"))
        Assert.Equal(0, Srodowisko.StartProcesu("PotwierdzanieZamowienGT.Tests.exe", "przycisk"))
    End Sub
End Class

''' <summary>
''' The exit test's own process: the window started as the tests start it, then left through
''' Program → Wyjście or the Zakończ button, whose End ends this process; 3 if it goes on.
''' </summary>
Module Wyjscie
    Sub Main(args As String())
        Using d As New Dialogi()
            Dim f = Srodowisko.StartOkna()
            If args(0) = "menu" Then f.WyjścieToolStripMenuItem.PerformClick() Else f.bt_koniec.PerformClick()
        End Using
        Environment.Exit(3)
    End Sub
End Module
