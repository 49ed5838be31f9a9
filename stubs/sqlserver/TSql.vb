' Part of the SQL Server stand-in (see Program.vb): rewrites the T-SQL this project sends into
' SQLite statements, and no more. String literals are set aside first, so only code is rewritten.
Imports System.Globalization
Imports System.Text.RegularExpressions

Public Module TSql
    Private Const Opcje As RegexOptions = RegexOptions.IgnoreCase
    Private ReadOnly Literal As String = ChrW(1) & "(\d+)" & ChrW(2)

    Public Function DataIso(d As Date) As String
        Return d.ToString(If(d.Millisecond = 0, "yyyy-MM-dd\THH:mm:ss", "yyyy-MM-dd\THH:mm:ss.fff"), CultureInfo.InvariantCulture)
    End Function
    Public Function JestDataIso(s As String) As Boolean
        Return Regex.IsMatch(s, "^\d{4}-\d\d-\d\dT\d\d:\d\d:\d\d(\.\d{1,3})?$")
    End Function
    Public Function ZDatyIso(s As String) As Date
        Return Date.Parse(s, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>The SQLite statements of one T-SQL batch, in order.</summary>
    Public Function NaSQLite(sql As String) As List(Of String)
        Dim literaly As New List(Of String)
        Dim kod = Regex.Replace(sql, "(?<!\w)N'(?:[^']|'')*'|'(?:[^']|'')*'|--[^\n]*|/\*.*?\*/", Function(m)
                                                                                  If Not m.Value.EndsWith("'") Then Return " "
                                                                                  literaly.Add(m.Value.TrimStart("N"c, "n"c))
                                                                                  Return ChrW(1) & (literaly.Count - 1).ToString() & ChrW(2)
                                                                              End Function, RegexOptions.Singleline)
        Dim nazwa = Function(m As Match, grupa As Integer) Regex.Replace(literaly(CInt(m.Groups(grupa).Value)).Trim("'"c), "\[dbo\]\.|dbo\.|\[|\]", "")
        Dim obiekt = "sysobjects\s+where\s+id\s*=\s*object_id\s*\(\s*" & Literal & "\s*\)\s+and\s+xtype\s*=\s*" & Literal
        kod = Regex.Replace(kod, "if\s+exists\s*\(\s*select\s+\*\s+from\s+" & obiekt & "\s*\)\s*drop\s+table\s+([\w\[\]\.]+)",
                            Function(m) ";DROP TABLE IF EXISTS " & nazwa(m, 1) & ";", Opcje)
        kod = Regex.Replace(kod, obiekt, Function(m)
                                             literaly.Add("'" & nazwa(m, 1) & "'")
                                             Return "sqlite_master where type='table' and name=" & ChrW(1) & (literaly.Count - 1).ToString() & ChrW(2)
                                         End Function, Opcje)
        kod = Regex.Replace(kod, "\[dbo\]\.|\bdbo\.", "", Opcje)
        kod = Regex.Replace(kod, "\bsys\.databases\b", "temp.sys_databases", Opcje)
        kod = Regex.Replace(kod, "\bISNULL\s*\(", "IFNULL(", Opcje)
        ' LEN in SQL Server ignores trailing spaces, while SQLite's length counts them, so results
        ' differ for such strings.
        kod = Regex.Replace(kod, "\bLEN\s*\(", "length(", Opcje)
        kod = Regex.Replace(kod, "\[?int\]?\s+IDENTITY\s*\(\s*1\s*,\s*1\s*\)", "INTEGER PRIMARY KEY AUTOINCREMENT", Opcje)
        kod = Regex.Replace(kod, "\bCOLLATE\s+\w+", "", Opcje)
        kod = Regex.Replace(kod, "\bON\s+\[PRIMARY\]", "", Opcje)
        kod = Regex.Replace(kod, "\bINSERT\s+(?!INTO\b)", "INSERT INTO ", Opcje)
        kod = Regex.Replace(kod, "(" & Literal & ")\s*\+", "$1 ||")
        kod = Regex.Replace(kod, "\+\s*(" & Literal & ")", "|| $1")
        ' T-SQL needs no semicolons: a statement keyword outside brackets starts a new statement.
        Dim glebokosc = 0
        Dim wynik As New Text.StringBuilder()
        For Each m As Match In Regex.Matches(kod, "[()]|\b(INSERT|UPDATE|DELETE|CREATE|DROP)\b|[^()\w]+|\w+", Opcje)
            If m.Value = "(" Then glebokosc += 1
            If m.Value = ")" Then glebokosc -= 1
            ' Only these five keywords start a new statement here. Two SELECTs in one batch with
            ' no semicolon stay one statement, which SQL Server would run as two.
            If m.Groups(1).Success AndAlso glebokosc = 0 Then wynik.Append(";")
            wynik.Append(m.Value)
        Next
        Dim polecenia As New List(Of String)
        For Each p In wynik.ToString().Split(";"c)
            If p.Trim() = "" Then Continue For
            Dim top = Regex.Match(p, "^\s*SELECT\s+TOP\s*\(?\s*(\d+)\s*\)?\s", Opcje)
            ' Only a numeric TOP at the very start of a statement becomes LIMIT. Any other TOP
            ' reaches SQLite unchanged, and SQLite has no TOP.
            If top.Success Then p = "SELECT " & p.Substring(top.Length) & " LIMIT " & top.Groups(1).Value
            p = Aliasy(p)
            polecenia.Add(Regex.Replace(p, Literal, Function(m) literaly(CInt(m.Groups(1).Value))).Trim())
        Next
        Return polecenia
    End Function

    ''' <summary>
    ''' T-SQL's ORDER BY finds a select-list column by its name; SQLite only by its alias, so a
    ''' plain T.column of the select list gets the alias column.
    ''' </summary>
    Private Function Aliasy(p As String) As String
        Dim m = Regex.Match(p, "^\s*SELECT\s+", Opcje)
        If Not m.Success Then Return p
        Dim glebokosc = 0
        Dim poczatek = m.Length
        Dim wynik As New Text.StringBuilder(p.Substring(0, poczatek))
        For i = poczatek To p.Length
            Dim koniec = i = p.Length OrElse (glebokosc = 0 AndAlso Regex.IsMatch(p.Substring(i), "^FROM\b", Opcje) AndAlso Not Char.IsLetterOrDigit(p(i - 1)))
            If i < p.Length AndAlso p(i) = "("c Then glebokosc += 1
            If i < p.Length AndAlso p(i) = ")"c Then glebokosc -= 1
            If koniec OrElse (glebokosc = 0 AndAlso p(i) = ","c) Then
                Dim pozycja = p.Substring(poczatek, i - poczatek)
                wynik.Append(Regex.Replace(pozycja, "^(\s*\w+\.(\w+))(\s*)$", "$1 AS $2$3"))
                If koniec Then Return wynik.Append(p.Substring(i)).ToString()
                wynik.Append(","c)
                poczatek = i + 1
            End If
        Next
        Return p
    End Function
End Module
