' Part of the SQL Server stand-in (see Program.vb): one client connection speaking TDS 7.4.
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports Mono.Data.Sqlite

Public Class Sesja
    Private ReadOnly klient As TcpClient
    Private ReadOnly strumien As NetworkStream
    Private baza As SqliteConnection
    Private nazwaBazy As String = "master"
    Private typPakietu As Byte

    Public Sub New(k As TcpClient)
        klient = k
        strumien = k.GetStream()
    End Sub

    Public Sub Obsluz()
        Try
            Do
                Dim wiadomosc = CzytajWiadomosc()
                If wiadomosc Is Nothing Then Exit Do
                Select Case typPakietu
                    Case &H12 : Wyslij(PreLogin())
                    Case &H10 : If Not Zaloguj(wiadomosc) Then Exit Do
                    Case &H1 : Wyslij(Wykonaj(Tekst(wiadomosc, DlugoscNaglowkow(wiadomosc)), Nothing, False))
                    Case &H3 : Wyslij(Rpc(wiadomosc))
                    Case &HE : Wyslij(Transakcja(wiadomosc))
                    ' An attention is only acknowledged here and nothing is cancelled, unlike SQL
                    ' Server, which stops the running request.
                    Case &H6 : Wyslij(Done(&HFD, &H20, 0, 0))
                End Select
            Loop
        Catch ex As IOException
        Catch ex As ObjectDisposedException
        Finally
            If baza IsNot Nothing Then baza.Close()
            klient.Close()
        End Try
    End Sub

#Region "Pakiety"
    Private Function CzytajDokladnie(n As Integer) As Byte()
        Dim bufor(n - 1) As Byte
        Dim odczytane = 0
        While odczytane < n
            Dim r = strumien.Read(bufor, odczytane, n - odczytane)
            If r <= 0 Then Return Nothing
            odczytane += r
        End While
        Return bufor
    End Function

    ''' <summary>Joins the packets of one message; Nothing when the client has gone.</summary>
    Private Function CzytajWiadomosc() As Byte()
        Dim calosc As New MemoryStream()
        Do
            Dim naglowek = CzytajDokladnie(8)
            If naglowek Is Nothing Then Return Nothing
            typPakietu = naglowek(0)
            Dim dlugosc = naglowek(2) * 256 + naglowek(3)
            Dim dane = CzytajDokladnie(dlugosc - 8)
            If dane Is Nothing Then Return Nothing
            calosc.Write(dane, 0, dane.Length)
            If (naglowek(1) And 1) = 1 Then Return calosc.ToArray()
        Loop
    End Function

    Private Sub Wyslij(dane As Byte())
        Const Rozmiar = 4096 - 8
        Dim nr As Byte = 1
        Dim poz = 0
        Do
            Dim n = Math.Min(Rozmiar, dane.Length - poz)
            Dim ostatni = poz + n >= dane.Length
            Dim pakiet(n + 7) As Byte
            pakiet(0) = 4
            pakiet(1) = If(ostatni, 1, 0)
            pakiet(2) = CByte((n + 8) >> 8)
            pakiet(3) = CByte((n + 8) And 255)
            pakiet(6) = nr
            Array.Copy(dane, poz, pakiet, 8, n)
            strumien.Write(pakiet, 0, pakiet.Length)
            nr = CByte((nr + 1) And 255)
            poz += n
            If ostatni Then Exit Do
        Loop
    End Sub

    Private Shared Function DlugoscNaglowkow(m As Byte()) As Integer
        Return BitConverter.ToInt32(m, 0)
    End Function

    Private Shared Function Tekst(m As Byte(), od As Integer) As String
        Return Encoding.Unicode.GetString(m, od, m.Length - od)
    End Function
#End Region

#Region "Logowanie"
    Private Function PreLogin() As Byte()
        ' VERSION, ENCRYPTION (not supported: the client then logs in without TLS), terminator.
        Dim w As New MemoryStream()
        w.Write({0, 0, 11, 0, 6, 1, 0, 17, 0, 1, &HFF}, 0, 11)
        w.Write({12, 0, 7, &HD0, 0, 0}, 0, 6)
        w.WriteByte(2)
        Return w.ToArray()
    End Function

    Private Function Zaloguj(m As Byte()) As Boolean
        Dim pole = Function(poz As Integer) Encoding.Unicode.GetString(m, BitConverter.ToUInt16(m, poz), BitConverter.ToUInt16(m, poz + 2) * 2)
        Dim uzytkownik = pole(40)
        Dim hasloBajty = New Byte(BitConverter.ToUInt16(m, 46) * 2 - 1) {}
        Array.Copy(m, BitConverter.ToUInt16(m, 44), hasloBajty, 0, hasloBajty.Length)
        For i = 0 To hasloBajty.Length - 1
            Dim b = hasloBajty(i) Xor &HA5
            hasloBajty(i) = CByte(((b << 4) And &HF0) Or (b >> 4))
        Next
        Dim haslo = Encoding.Unicode.GetString(hasloBajty)
        Dim zadanaBaza = pole(68)
        If zadanaBaza = "" Then zadanaBaza = "master"
        Dim w As New Tokeny()
        If uzytkownik <> Program.Login OrElse haslo <> Program.Haslo Then
            w.Blad(18456, 14, "Login failed for user '" & uzytkownik & "'.")
            w.Done(&HFD, 2, 0, 0)
            Wyslij(w.ToArray())
            Return False
        End If
        Dim plik = Path.Combine(Program.DataDir, zadanaBaza & ".sqlite")
        If Not zadanaBaza.Equals("master", StringComparison.OrdinalIgnoreCase) AndAlso Not File.Exists(plik) Then
            w.Blad(4060, 11, "Cannot open database """ & zadanaBaza & """ requested by the login. The login failed.")
            w.Done(&HFD, 2, 0, 0)
            Wyslij(w.ToArray())
            Return False
        End If
        nazwaBazy = zadanaBaza
        ' Here master is an empty in-memory SQLite database for each connection, unlike SQL
        ' Server, where master holds the server's catalog.
        baza = New SqliteConnection("Data Source=" & If(zadanaBaza.Equals("master", StringComparison.OrdinalIgnoreCase), ":memory:", plik))
        baza.Open()
        Using cmd = baza.CreateCommand()
            cmd.CommandText = "PRAGMA busy_timeout=20000"
            cmd.ExecuteNonQuery()
        End Using
        w.EnvChange(1, nazwaBazy, "master")
        w.EnvChangeBajty(7, {&H15, &H4, &HD0, 0, 0}, {})
        ' The packet size is always reported as 4096, whatever size the client asks for, unlike
        ' SQL Server, which can agree on the size requested.
        w.EnvChange(4, "4096", "4096")
        ' LOGINACK: interface 1, TDS 7.4, server name and version 12.0.2000.
        Dim nazwa = "Microsoft SQL Server"
        w.Bajt(&HAD)
        w.Dwa(1 + 4 + 1 + nazwa.Length * 2 + 4)
        w.Bajt(1)
        w.Bajty({&H74, 0, 0, 4})
        w.BVarchar(nazwa)
        w.Bajty({12, 0, 7, &HD0})
        w.Done(&HFD, 0, 0, 0)
        Wyslij(w.ToArray())
        Return True
    End Function
#End Region

#Region "Polecenia"
    Private Function Done(token As Byte, status As Integer, cmd As Integer, wiersze As Long) As Byte()
        Dim w As New Tokeny()
        w.Done(token, status, cmd, wiersze)
        Return w.ToArray()
    End Function

    ''' <summary>Runs a batch or sp_executesql text: each statement gives a result set or a row count.</summary>
    Private Function Wykonaj(sql As String, parametry As List(Of SqliteParameter), rpc As Boolean) As Byte()
        Dim w As New Tokeny()
        Dim polecenia = TSql.NaSQLite(sql)
        Dim tokenDone As Byte = If(rpc, CByte(&HFF), CByte(&HFD))
        Dim blad = False
        For i = 0 To polecenia.Count - 1
            Dim dalej = If(i < polecenia.Count - 1 OrElse rpc, 1, 0)
            Try
                Using cmd = baza.CreateCommand()
                    cmd.CommandText = polecenia(i)
                    If polecenia(i).Contains("temp.sys_databases") Then ListaBaz()
                    If parametry IsNot Nothing Then
                        For Each p In parametry
                            If polecenia(i).IndexOf(p.ParameterName, StringComparison.OrdinalIgnoreCase) >= 0 Then cmd.Parameters.Add(New SqliteParameter(p.ParameterName, p.Value))
                        Next
                    End If
                    Using r = cmd.ExecuteReader()
                        If r.FieldCount > 0 Then
                            Dim n = w.Wynik(r)
                            w.Done(tokenDone, &H10 Or dalej, &HC1, n)
                        Else
                            w.Done(tokenDone, &H10 Or dalej, &HC3, Math.Max(r.RecordsAffected, 0))
                        End If
                    End Using
                End Using
            Catch ex As Exception
                Console.WriteLine("Error: " & ex.Message.Replace(vbLf, " ") & " in: " & polecenia(i))
                ' Every failure is reported as error 50000 with severity 16, unlike SQL Server,
                ' which gives each kind of error its own number.
                w.Blad(50000, 16, ex.Message.Replace(vbLf, " "))
                w.Done(tokenDone, 2 Or If(rpc, 1, 0), 0, 0)
                blad = True
                Exit For
            End Try
        Next
        If polecenia.Count = 0 AndAlso Not rpc Then w.Done(&HFD, 0, 0, 0)
        If rpc Then
            w.Bajt(&H79)
            w.Int(If(blad, 1, 0))
            w.Done(&HFE, If(blad, 2, 0), 0, 0)
        End If
        Return w.ToArray()
    End Function

    ''' <summary>sys.databases lists the data folder's files.</summary>
    Private Sub ListaBaz()
        Using cmd = baza.CreateCommand()
            cmd.CommandText = "DROP TABLE IF EXISTS temp.sys_databases; CREATE TEMP TABLE sys_databases (name varchar(128))"
            cmd.ExecuteNonQuery()
            cmd.CommandText = "INSERT INTO temp.sys_databases (name) VALUES (@n)"
            For Each nazwa In {"master"}.Concat(Program.Bazy())
                cmd.Parameters.Clear()
                cmd.Parameters.Add(New SqliteParameter("@n", nazwa))
                cmd.ExecuteNonQuery()
            Next
        End Using
    End Sub

    ''' <summary>RPC: only sp_executesql (procedure id 10), with its statement, declarations and values.</summary>
    Private Function Rpc(m As Byte()) As Byte()
        Dim r As New Czytnik(m, DlugoscNaglowkow(m))
        Dim dl = r.Dwa()
        Dim nazwa = If(dl = &HFFFF, If(r.Dwa() = 10, "sp_executesql", "?"), r.Znaki(dl))
        r.Dwa()
        ' Only sp_executesql is run. Any other procedure gets error 2812 here even though SQL
        ' Server would run it.
        If Not nazwa.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
            Dim w As New Tokeny()
            w.Blad(2812, 16, "Could not find stored procedure '" & nazwa & "'.")
            w.Done(&HFE, 2, 0, 0)
            Return w.ToArray()
        End If
        Dim sql As String = Nothing
        Dim parametry As New List(Of SqliteParameter)
        Dim nr = 0
        While Not r.Koniec
            Dim nazwaPar = r.Znaki(r.Bajt())
            r.Bajt()
            Dim wartosc = r.Wartosc()
            If nr = 0 Then
                sql = CStr(wartosc)
            ElseIf nr > 1 Then
                If TypeOf wartosc Is Date Then wartosc = TSql.DataIso(CDate(wartosc))
                If TypeOf wartosc Is Boolean Then wartosc = If(CBool(wartosc), 1, 0)
                parametry.Add(New SqliteParameter(nazwaPar, wartosc))
            End If
            nr += 1
        End While
        Return Wykonaj(sql, parametry, True)
    End Function

    ''' <summary>Transaction manager requests: begin (5), commit (7), rollback (8).</summary>
    Private Function Transakcja(m As Byte()) As Byte()
        Dim rodzaj = BitConverter.ToUInt16(m, DlugoscNaglowkow(m))
        Dim w As New Tokeny()
        ' Every transaction gets the same descriptor 1, unlike SQL Server, which gives each
        ' transaction its own.
        Dim deskryptor = BitConverter.GetBytes(CLng(1))
        Try
            Using cmd = baza.CreateCommand()
                cmd.CommandText = If(rodzaj = 5, "BEGIN", If(rodzaj = 7, "COMMIT", "ROLLBACK"))
                cmd.ExecuteNonQuery()
            End Using
            If rodzaj = 5 Then
                w.EnvChangeBajty(8, deskryptor, {})
            Else
                w.EnvChangeBajty(If(rodzaj = 7, 9, 10), {}, deskryptor)
            End If
            w.Done(&HFD, 0, 0, 0)
        Catch ex As Exception
            w.Blad(3902, 16, ex.Message)
            w.Done(&HFD, 2, 0, 0)
        End Try
        Return w.ToArray()
    End Function
#End Region
End Class
