''' <summary>
''' The program's licence record in ralsaza_Licencja. With none the program runs as the demo. A
''' stored record can't be verified here, so it is refused.
''' </summary>
Public Class RALSAZALicense
    Public LicencjaZaktualizowanaWymaganyRestart As Boolean = False
    Private ReadOnly program As Byte

    Public Sub New(program As Byte, minWersja As Integer)
        Me.program = program
    End Sub

    Public Function ReadLicenseDB(conn As SqlConnection, b As Boolean) As Boolean
        Dim dt As New DataTable
        If Not Konfiguracja_RALSAZA.ZalozTabele(conn, "ralsaza_Licencja", "lic_Program int NOT NULL, lic_Dane ntext") OrElse
           Not sql_Select(conn, True, dt, "SELECT lic_Dane FROM dbo.ralsaza_Licencja WHERE lic_Program=@P", "Błąd odczytu licencji", , , {New SqlParameter("@P", CInt(program))}) Then Return False
        Return dt.Rows.Count = 0
    End Function
End Class
