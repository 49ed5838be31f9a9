<Collection("Program")>
Public Class StartTesty
    <Fact>
    Public Sub Start_w_oknie()
        Srodowisko.NowaBaza()
        Using d As New Dialogi()
            Dim f = Srodowisko.StartOkna()
            Console.WriteLine(d.Tekst())
            Assert.Equal("Potwierdzanie Zamówień GT - Firma Przykładowa Sp. z o.o.", f.Text)
            f.Close()
        End Using
    End Sub
End Class
