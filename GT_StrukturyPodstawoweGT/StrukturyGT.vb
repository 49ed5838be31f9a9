''' <summary>The connection to a GT company database and the signed-in GT user.</summary>
Public Class StructBazaSQL_NonCOM
    ''' <summary>
    ''' UstawSQL closes and reopens this same object, so everyone holding this instance sees the new
    ''' connection.
    ''' </summary>
    Public SqlConn As New SqlConnection
    Public SqlSrv As String = ""
    Public SqlLogin As String = ""
    Public SqlHaslo As String = ""
    ''' <summary>
    ''' When WinAuth is True, ConnectionString leaves out SqlLogin and SqlHaslo and uses integrated
    ''' security.
    ''' </summary>
    Public WinAuth As Boolean = False
    Public SqlBaza As String = ""
    ''' <summary>
    ''' GTWersja is copied from the dialog's WersjaGT result. A value of 0 means no version was
    ''' read.
    ''' </summary>
    Public GTWersja As Integer = 0
    Public GTNazwaPodmiotu As String = ""
    Public GTUserId As Integer = -1
    Public GTUserNazwiskoImie As String = ""
    Public GTUserHaslo As String = ""
    Public GTMagazynId As Integer = -1
    Public GTKasaId As Integer = -1

    ''' <summary>
    ''' regProj becomes the ApplicationName of the SQL session, and Encrypt is always turned off.
    ''' </summary>
    Friend Function ConnectionString(regProj As String) As String
        Dim b As New SqlConnectionStringBuilder With {.DataSource = SqlSrv, .InitialCatalog = SqlBaza, .IntegratedSecurity = WinAuth, .ApplicationName = regProj, .Encrypt = False}
        If Not WinAuth Then
            b.UserID = SqlLogin
            b.Password = SqlHaslo
        End If
        Return b.ConnectionString
    End Function
End Class

''' <summary>A custom field: its name, its SQL column, id and GT type.</summary>
Public Class PolaWlasne
    Public NazwaPola As String
    Public PoleSQL As String
    Public IDPola As Integer
    Public TypPola As Integer

    Public Sub New(idPola As Integer, nazwa As String, poleSQL As String, typ As Integer, s5 As String, b6 As Boolean)
        Me.IDPola = idPola
        NazwaPola = nazwa
        Me.PoleSQL = poleSQL
        TypPola = typ
    End Sub
End Class

''' <summary>
''' TypPw maps these kinds to pwp_Typ values: Tekst gives 1, SQL gives 8, and Slownik and
''' StandardoweKontrahenci give 5.
''' </summary>
Public Enum PolaWlasneTypEnum
    Slownik
    Tekst
    SQL
    StandardoweKontrahenci
End Enum

Public Module StrukturyGT
    ' pwp_Typ of the fields created here: a text field (Opisowa), a dictionary id, an SQL-list id (NId).
    Private Const TypOpisowa As Integer = 1
    Private Const TypSlownik As Integer = 5
    Private Const TypNId As Integer = 8

    ''' <summary>Opens db.SqlConn from db's data and reads the company's name.</summary>
    Public Function UstawSQL(db As StructBazaSQL_NonCOM, regProj As String, owner As Form) As Boolean
        Try
            ' Closing first is needed because SqlConnection throws when ConnectionString is set
            ' while the connection is open. It also lets one db object be pointed at another
            ' database.
            If db.SqlConn.State <> ConnectionState.Closed Then db.SqlConn.Close()
            db.SqlConn.ConnectionString = db.ConnectionString(regProj)
            db.SqlConn.Open()
            Dim dt As New DataTable
            ' A failed query or an empty pd_Podmiot returns False, and the connection opened above
            ' stays open.
            If Not sql_Select(db.SqlConn, True, dt, "SELECT pd_Nazwa, pd_NIP FROM dbo.pd_Podmiot", "Błąd odczytu danych podmiotu") OrElse dt.Rows.Count = 0 Then Return False
            db.GTNazwaPodmiotu = dt.Rows(0)("pd_Nazwa").ToString
            Return True
        Catch ex As Exception
            ' Any exception, including a failed Open, is reported here with the database and
            ' server names, and the result is False.
            blad("Błąd połączenia z bazą " & db.SqlBaza & " na serwerze " & db.SqlSrv, ex)
            Return False
        End Try
    End Function

    ''' <summary>The GT version number of the database, 0 when it is not a GT company database.</summary>
    Friend Function WersjaGT(conn As SqlConnection, Optional tr As SqlTransaction = Nothing) As Integer
        ' No error message is passed, so a missing sys_Wersja gives 0 silently. Pass tr while the
        ' connection has a pending transaction, since ADO.NET rejects a command without it.
        Dim dt As New DataTable
        If sql_Select(conn, True, dt, "SELECT wer_Wersja FROM dbo.sys_Wersja", , tr) AndAlso dt.Rows.Count > 0 Then Return CInt(dt.Rows(0)(0))
        Return 0
    End Function

    Private Function Cyfry(s As String) As String
        ' Cyfry keeps only the digits, so "123-456-78-90" and "1234567890" compare equal. Nothing
        ' is treated as "".
        Return New String(If(s, "").Where(Function(c) Char.IsDigit(c)).ToArray())
    End Function

    Public Function SprawdzNip(conn As SqlConnection, nip As String) As Boolean
        Dim dt As New DataTable
        ' Only the first pd_Podmiot row is compared, and a failed query or an empty table gives
        ' False.
        Return sql_Select(conn, True, dt, "SELECT pd_NIP FROM dbo.pd_Podmiot") AndAlso dt.Rows.Count > 0 AndAlso Cyfry(dt.Rows(0)("pd_NIP").ToString) = Cyfry(nip)
    End Function

    Private Function Typy(t As Integer()) As String
        ' Typy builds one placeholder per object type, so {3, 7} gives "@T0,@T1" inside IN (...).
        ' With an empty array the IN list is empty, the query fails, and callers get "" or False.
        Return String.Join(",", t.Select(Function(x, i) "@T" & i.ToString))
    End Function
    Private Function ParTypy(t As Integer(), ParamArray inne As SqlParameter()) As SqlParameter()
        ' The names match Typy by index, and inne, such as @N and @Y, follow the type parameters.
        Return t.Select(Function(x, i) New SqlParameter("@T" & i.ToString, x)).Concat(inne).ToArray()
    End Function

    ''' <summary>A pw_Dane column of the field's kind that no field of the given object types uses.</summary>
    Public Function ZnajdzWolnePoleWlasne(conn As SqlConnection, typ As PolaWlasneTypEnum, typyObiektow As Integer()) As String
        Dim kolumny As New DataTable, zajete As New DataTable
        ' "WHERE 1=0" returns no rows but still loads pw_Dane's column schema, which the loop
        ' below searches.
        If Not sql_Select(conn, True, kolumny, "SELECT * FROM dbo.pw_Dane WHERE 1=0") OrElse
           Not sql_Select(conn, True, zajete, "SELECT pwp_Pole FROM dbo.pw_Pole WHERE pwp_TypObiektu IN (" & Typy(typyObiektow) & ")", , , , ParTypy(typyObiektow)) Then Return ""
        ' Every kind except Tekst searches the pwd_Liczba columns, so dictionary and SQL-list
        ' fields share them.
        Dim przedrostek = If(typ = PolaWlasneTypEnum.Tekst, "pwd_Tekst", "pwd_Liczba")
        For Each k As DataColumn In kolumny.Columns
            ' A column is taken if any pw_Pole row for these object types names it, compared
            ' without case. The first free column in table order wins.
            If k.ColumnName.StartsWith(przedrostek, StringComparison.OrdinalIgnoreCase) AndAlso
               Not zajete.Rows.Cast(Of DataRow).Any(Function(r) r("pwp_Pole").ToString.Equals(k.ColumnName, StringComparison.OrdinalIgnoreCase)) Then Return k.ColumnName
        Next
        ' Neither query passes an error message, so a failed query and a table with no free column
        ' both return "" without a message.
        Return ""
    End Function

    Private Function TypPw(typ As PolaWlasneTypEnum) As Integer
        Return If(typ = PolaWlasneTypEnum.Tekst, TypOpisowa, If(typ = PolaWlasneTypEnum.SQL, TypNId, TypSlownik))
    End Function

    Public Function CzyIstniejePoleWlase(conn As SqlConnection, typ As PolaWlasneTypEnum, nazwa As String, typyObiektow As Integer()) As Boolean
        Dim dt As New DataTable
        ' The match needs the name, the type code and one of the object types, so the same name
        ' with another type is not found.
        Return sql_Select(conn, True, dt, "SELECT pwp_Id FROM dbo.pw_Pole WHERE pwp_Nazwa=@N AND pwp_Typ=@Y AND pwp_TypObiektu IN (" & Typy(typyObiektow) & ")", , , ,
                          ParTypy(typyObiektow, New SqlParameter("@N", nazwa), New SqlParameter("@Y", TypPw(typ)))) AndAlso dt.Rows.Count > 0
    End Function

    ''' <summary>Reserves ile consecutive ids of the table in ins_ident and returns the first; 0 when it fails.</summary>
    Public Function tbl_insIdent_max_id(conn As SqlConnection, tabela As String, ile As Integer, tr As SqlTransaction) As Integer
        Dim dt As New DataTable
        ' par is a factory, so each statement gets fresh SqlParameter objects. One parameter can
        ' belong to only one command's collection at a time.
        Dim par = Function() New SqlParameter() {New SqlParameter("@T", tabela), New SqlParameter("@I", ile)}
        ' The UPDATE runs first, so the SELECT reads the value after this caller's increment.
        ' Inside tr the updated row stays locked until the transaction ends.
        If sql_Exec(conn, True, "UPDATE dbo.ins_ident SET ido_wartosc=ido_wartosc+@I WHERE ido_nazwa=@T", "Błąd tabeli identyfikatorów", tr, par()) AndAlso
           sql_Select(conn, True, dt, "SELECT ido_wartosc FROM dbo.ins_ident WHERE ido_nazwa=@T", "Błąd tabeli identyfikatorów", tr, , par()) AndAlso dt.Rows.Count > 0 Then
            ' The counter now holds the last reserved id. For example, with ido_wartosc 100 and
            ' ile 3 it becomes 103, and the function returns 101, reserving 101 to 103.
            Return CInt(dt.Rows(0)(0)) - ile + 1
        End If
        ' The result is also 0 when no ins_ident row has that name, because the UPDATE changes
        ' nothing and the SELECT finds no row.
        Return 0
    End Function

    ''' <summary>
    ''' Creates the custom field nazwa for every object type in typyObiektow in one free pw_Dane
    ''' column and returns the id of the one for typyObiektow(0); StandardoweKontrahenci names the
    ''' first unnamed built-in kh_Pole1-8 and returns its number. 0 when it exists, is declined or fails.
    ''' </summary>
    Public Function ZalozPoleWlasne(conn As SqlConnection, typ As PolaWlasneTypEnum, nazwa As String, opis As String, typyObiektow As Integer(),
                                    wymagane As Boolean, rodzajSlownika As Boolean, pytaj As Boolean, formatPola As Integer, idSlownika As Integer, selectSQL As String, domyslna As Object) As Integer
        Dim dt As New DataTable
        Dim wolne = 0
        If typ = PolaWlasneTypEnum.StandardoweKontrahenci Then
            If Not sql_Select(conn, True, dt, "SELECT * FROM dbo.kh_parametrG", "Błąd odczytu pól własnych kontrahentów") OrElse dt.Rows.Count = 0 Then Return 0
            ' Counting down leaves the lowest empty slot in wolne: with slots 2 and 5 empty, the
            ' result is 2. A stored name equal to nazwa sets -1 and stops the loop.
            For i = 8 To 1 Step -1
                Dim n = dt.Rows(0)("khp_Nazwa" & i.ToString).ToString.Trim
                If n = nazwa Then wolne = -1 : Exit For
                If n = "" Then wolne = i
            Next
        ElseIf CzyIstniejePoleWlase(conn, typ, nazwa, typyObiektow) Then
            wolne = -1
        End If
        ' Both paths set wolne to -1 for an existing field, so the refusal comes before the user
        ' is asked.
        If wolne < 0 Then
            blad("Pole własne: " & nazwa & " istnieje, więc nie zakładam")
            Return 0
        End If
        ' Declining the question returns 0 without a message.
        If pytaj AndAlso MsgBox("Czy założyć pole własne " & nazwa & " dla " & opis & " ?", MsgBoxStyle.YesNo, "Pytanie pole własne: " & nazwa) <> MsgBoxResult.Yes Then Return 0
        If typ = PolaWlasneTypEnum.StandardoweKontrahenci Then
            If wolne = 0 Then
                blad("Nie ma wolnego pola własnego kontrahenta dla: " & nazwa)
                Return 0
            End If
            ' wolne is between 1 and 8 here, so the column name is built from it and only the name
            ' is a parameter. The UPDATE has no WHERE, and the slot number is returned instead of
            ' a pw_Pole id.
            Return If(sql_Exec(conn, True, "UPDATE dbo.kh_parametrG SET khp_Nazwa" & wolne.ToString & "=@N", "Błąd zakładania pola własnego " & nazwa, , {New SqlParameter("@N", nazwa)}), wolne, 0)
        End If
        ' One column is shared by all the object types, which is why the search excludes columns
        ' taken by any of them.
        Dim kolumna = ZnajdzWolnePoleWlasne(conn, typ, typyObiektow)
        If kolumna = "" Then
            blad("Nie udało się znaleźć wolnego pola własnego dla: " & nazwa)
            Return 0
        End If
        Dim tr As SqlTransaction = Nothing
        Try
            tr = conn.BeginTransaction()
            ' One id is reserved per object type, and the rows get id, id+1 and so on in array
            ' order, so the returned id belongs to typyObiektow(0).
            Dim id = tbl_insIdent_max_id(conn, "pw_Pole", typyObiektow.Length, tr)
            ' When no id was reserved, ok starts False, and each later sql_Exec then returns False
            ' without running, which ends in the rollback below.
            Dim ok = id > 0
            ' The version is read with tr because the connection has a pending transaction.
            Dim wersja = WersjaGT(conn, tr)
            For i = 0 To typyObiektow.Length - 1
                ' par is rebuilt on each pass, so every INSERT gets fresh parameters. A Nothing
                ' domyslna is sent as DBNull and a Nothing selectSQL as "".
                Dim par = {New SqlParameter("@I", id + i), New SqlParameter("@T", typyObiektow(i)), New SqlParameter("@P", kolumna), New SqlParameter("@Y", TypPw(typ)),
                           New SqlParameter("@F", formatPola), New SqlParameter("@N", nazwa), New SqlParameter("@R", If(rodzajSlownika, 1, 0)), New SqlParameter("@W", If(wymagane, 1, 0)),
                           New SqlParameter("@S", idSlownika), New SqlParameter("@Q", If(selectSQL, "")), New SqlParameter("@D", If(domyslna, DBNull.Value))}
                ok = sql_Exec(conn, ok, "INSERT INTO dbo.pw_Pole (pwp_Id,pwp_TypObiektu,pwp_Pole,pwp_Typ,pwp_Format,pwp_Nazwa,pwp_RodzajSlownika,pwp_Wymagane,pwp_IdSlownika,pwp_Select,pwp_SortSelect,pwp_Domyslna) " &
                              "VALUES (@I,@T,@P,@Y,@F,@N,@R,@W,@S,@Q,0,@D)", "Błąd zakładania pola własnego " & nazwa, tr, par)
                If wersja >= 4400 Then ok = sql_Exec(conn, ok, "INSERT INTO dbo.pw_RelacjaDokDef (pwr_IdPwp,pwr_IdDokDef,pwr_Dostepne) VALUES (@I,0,1)", "Błąd zakładania pola własnego " & nazwa, tr, par)
            Next
            If ok Then
                tr.Commit()
                Return id
            End If
            ' This is reached when any step failed, after sql_Exec has already shown its message.
            tr.Rollback()
        Catch ex As Exception
            blad("Błąd zakładania pola własnego " & nazwa, ex)
            ' tr is Nothing here only when BeginTransaction itself threw.
            If tr IsNot Nothing Then tr.Rollback()
        End Try
        Return 0
    End Function
End Module
