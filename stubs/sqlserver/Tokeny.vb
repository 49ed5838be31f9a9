' Part of the SQL Server stand-in (see Program.vb): writes TDS tokens and reads RPC parameter values.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Public Class Tokeny
    Private ReadOnly s As New MemoryStream()
    Private Shared ReadOnly Dzien0 As New Date(1900, 1, 1)

    Public Function ToArray() As Byte()
        Return s.ToArray()
    End Function
    Public Sub Bajt(b As Integer)
        s.WriteByte(CByte(b))
    End Sub
    Public Sub Bajty(b As Byte())
        s.Write(b, 0, b.Length)
    End Sub
    Public Sub Dwa(v As Integer)
        Bajty(BitConverter.GetBytes(CUShort(v)))
    End Sub
    Public Sub Int(v As Integer)
        Bajty(BitConverter.GetBytes(v))
    End Sub
    Public Sub BVarchar(t As String)
        Bajt(t.Length)
        Bajty(Encoding.Unicode.GetBytes(t))
    End Sub

    Public Sub Done(token As Byte, status As Integer, cmd As Integer, wiersze As Long)
        Bajt(token)
        Dwa(status)
        Dwa(cmd)
        Bajty(BitConverter.GetBytes(wiersze))
    End Sub

    Public Sub Blad(numer As Integer, klasa As Integer, tresc As String)
        Dim serwer = "SqlServerStub"
        Bajt(&HAA)
        Dwa(4 + 1 + 1 + 2 + tresc.Length * 2 + 1 + serwer.Length * 2 + 1 + 4)
        Int(numer)
        Bajt(1)
        Bajt(klasa)
        Dwa(tresc.Length)
        Bajty(Encoding.Unicode.GetBytes(tresc))
        BVarchar(serwer)
        Bajt(0)
        Int(1)
    End Sub

    Public Sub EnvChange(typ As Integer, nowa As String, stara As String)
        Bajt(&HE3)
        Dwa(1 + 1 + nowa.Length * 2 + 1 + stara.Length * 2)
        Bajt(typ)
        BVarchar(nowa)
        BVarchar(stara)
    End Sub

    Public Sub EnvChangeBajty(typ As Integer, nowa As Byte(), stara As Byte())
        Bajt(&HE3)
        Dwa(3 + nowa.Length + stara.Length)
        Bajt(typ)
        Bajt(nowa.Length)
        Bajty(nowa)
        Bajt(stara.Length)
        Bajty(stara)
    End Sub

    Private Enum Rodzaj
        Int
        BigInt
        Float
        DataCzas
        Tekst
    End Enum

    ''' <summary>
    ''' Writes COLMETADATA and the rows. A column's type follows its declared SQLite type, else its
    ''' values: whole numbers int (bigint past its range), other numbers float, stored date-times
    ''' datetime, anything else nvarchar(max).
    ''' </summary>
    Public Function Wynik(r As SqliteDataReader) As Long
        Dim n = r.FieldCount
        Dim wiersze As New List(Of Object())
        While r.Read()
            Dim v(n - 1) As Object
            For i = 0 To n - 1
                Try
                    v(i) = r.GetValue(i)
                Catch ex As Exception
                    v(i) = r.GetString(i)
                End Try
            Next
            wiersze.Add(v)
        End While
        Dim rodzaje(n - 1) As Rodzaj
        For i = 0 To n - 1
            Dim kolumna = i
            rodzaje(i) = UstalRodzaj(r.GetDataTypeName(i), wiersze.Select(Function(w) w(kolumna)).Where(Function(x) Not IsDBNull(x) AndAlso x IsNot Nothing).ToList())
        Next
        Bajt(&H81)
        Dwa(n)
        For i = 0 To n - 1
            Int(0)
            Dwa(1)
            Select Case rodzaje(i)
                Case Rodzaj.Int : Bajty({&H26, 4})
                Case Rodzaj.BigInt : Bajty({&H26, 8})
                Case Rodzaj.Float : Bajty({&H6D, 8})
                Case Rodzaj.DataCzas : Bajty({&H6F, 8})
                ' Every text column goes out as nvarchar(max) with one fixed collation, because
                ' types here come from SQLite declarations and values; SQL Server reports each
                ' column's own declared type, length and collation.
                Case Else : Bajty({&HE7, &HFF, &HFF, &H15, &H4, &HD0, 0, 0})
            End Select
            BVarchar(r.GetName(i))
        Next
        For Each w In wiersze
            Bajt(&HD1)
            For i = 0 To n - 1
                Wartosc(rodzaje(i), w(i))
            Next
        Next
        Return wiersze.Count
    End Function

    Private Shared Function UstalRodzaj(deklarowany As String, wartosci As List(Of Object)) As Rodzaj
        Dim d = If(deklarowany, "").ToUpperInvariant()
        Dim calkowite = wartosci.All(Function(x) TypeOf x Is Integer OrElse TypeOf x Is Long OrElse TypeOf x Is Short OrElse TypeOf x Is Byte OrElse TypeOf x Is Boolean)
        If d.Contains("INT") OrElse (d = "" AndAlso wartosci.Count > 0 AndAlso calkowite) Then
            If calkowite AndAlso wartosci.All(Function(x) CLng(x) >= Integer.MinValue AndAlso CLng(x) <= Integer.MaxValue) Then Return Rodzaj.Int
            Return If(calkowite, Rodzaj.BigInt, Rodzaj.Float)
        End If
        If d.Contains("FLOAT") OrElse d.Contains("REAL") OrElse d.Contains("MONEY") OrElse d.Contains("DEC") OrElse d.Contains("NUMERIC") OrElse
           (d = "" AndAlso wartosci.Count > 0 AndAlso wartosci.All(Function(x) TypeOf x Is Double OrElse TypeOf x Is Integer OrElse TypeOf x Is Long)) Then Return Rodzaj.Float
        If d.Contains("DATE") OrElse (wartosci.Count > 0 AndAlso wartosci.All(Function(x) TypeOf x Is Date OrElse (TypeOf x Is String AndAlso TSql.JestDataIso(CStr(x))))) Then Return Rodzaj.DataCzas
        Return Rodzaj.Tekst
    End Function

    Private Sub Wartosc(rodzaj As Rodzaj, v As Object)
        Dim pusta = IsDBNull(v) OrElse v Is Nothing
        Select Case rodzaj
            Case Rodzaj.Int, Rodzaj.BigInt, Rodzaj.Float, Rodzaj.DataCzas
                If pusta Then
                    Bajt(0)
                ElseIf rodzaj = Rodzaj.Int Then
                    Bajt(4) : Int(CInt(v))
                ElseIf rodzaj = Rodzaj.BigInt Then
                    Bajt(8) : Bajty(BitConverter.GetBytes(CLng(v)))
                ElseIf rodzaj = Rodzaj.Float Then
                    Bajt(8) : Bajty(BitConverter.GetBytes(Convert.ToDouble(v, Globalization.CultureInfo.InvariantCulture)))
                Else
                    Dim d = If(TypeOf v Is Date, CDate(v), TSql.ZDatyIso(CStr(v)))
                    Bajt(8)
                    Int(CInt((d.Date - Dzien0).TotalDays))
                    Bajty(BitConverter.GetBytes(CUInt(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3))))
                End If
            Case Else
                If pusta Then
                    Bajty(BitConverter.GetBytes(ULong.MaxValue))
                Else
                    Dim b = Encoding.Unicode.GetBytes(If(TypeOf v Is Date, TSql.DataIso(CDate(v)), Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)))
                    Bajty(BitConverter.GetBytes(CULng(b.Length)))
                    If b.Length > 0 Then
                        Int(b.Length)
                        Bajty(b)
                    End If
                    Int(0)
                End If
        End Select
    End Sub
End Class

''' <summary>Reads the values of RPC parameters (int, bit, float, datetime, nvarchar).</summary>
Public Class Czytnik
    Private Shared ReadOnly Dzien0 As New Date(1900, 1, 1)
    Private ReadOnly m As Byte()
    Private poz As Integer

    Public Sub New(dane As Byte(), od As Integer)
        m = dane
        poz = od
    End Sub
    Public ReadOnly Property Koniec As Boolean
        Get
            Return poz >= m.Length
        End Get
    End Property
    Public Function Bajt() As Byte
        poz += 1
        Return m(poz - 1)
    End Function
    Public Function Dwa() As Integer
        poz += 2
        Return BitConverter.ToUInt16(m, poz - 2)
    End Function
    Public Function Znaki(n As Integer) As String
        poz += n * 2
        Return Encoding.Unicode.GetString(m, poz - n * 2, n * 2)
    End Function

    Public Function Wartosc() As Object
        Dim typ = Bajt()
        Select Case typ
            Case &H26, &H68, &H6D, &H6F
                Bajt()
                Dim dl = Bajt()
                poz += dl
                If dl = 0 Then Return DBNull.Value
                Dim p = poz - dl
                If typ = &H68 Then Return m(p) <> 0
                If typ = &H6D Then Return BitConverter.ToDouble(m, p)
                If typ = &H6F Then Return Dzien0.AddDays(BitConverter.ToInt32(m, p)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(m, p + 4) / 0.3))
                Select Case dl
                    Case 1 : Return CInt(m(p))
                    Case 2 : Return CInt(BitConverter.ToInt16(m, p))
                    Case 4 : Return BitConverter.ToInt32(m, p)
                    Case Else : Return BitConverter.ToInt64(m, p)
                End Select
            Case &HE7
                Dim maks = Dwa()
                poz += 5
                If maks = &HFFFF Then
                    Dim calosc = BitConverter.ToUInt64(m, poz)
                    poz += 8
                    If calosc = ULong.MaxValue Then Return DBNull.Value
                    Dim bufor As New MemoryStream()
                    Do
                        Dim kawalek = BitConverter.ToInt32(m, poz)
                        poz += 4
                        If kawalek = 0 Then Exit Do
                        bufor.Write(m, poz, kawalek)
                        poz += kawalek
                    Loop
                    Return Encoding.Unicode.GetString(bufor.ToArray())
                End If
                Dim dlugosc = Dwa()
                If dlugosc = &HFFFF Then Return DBNull.Value
                poz += dlugosc
                Return Encoding.Unicode.GetString(m, poz - dlugosc, dlugosc)
            Case Else
                ' Only the intn, bitn, floatn, datetimen and nvarchar parameter types are read,
                ' and any other type throws here; SQL Server also accepts types such as decimal,
                ' varchar or varbinary.
                Throw New NotSupportedException("TDS type " & typ.ToString("X2"))
        End Select
    End Function
End Class
