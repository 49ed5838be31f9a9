<Collection("Program")>
Public Class WysylkaTesty
    <Fact>
    Public Sub Przyjecie_zamowienia()
        Using d As New Dialogi()
            Dim f = StartSkonfigurowany()
            Zamowienie(f, 11)
            f.bt_ZamPotw.PerformClick()
            Console.WriteLine(d.Tekst())
            Dim m = Srodowisko.Maile()
            Console.WriteLine(String.Join(vbLf & "----" & vbLf, m.Select(Function(x) String.Join(vbLf, x))))
            f.Close()
        End Using
    End Sub
End Class
