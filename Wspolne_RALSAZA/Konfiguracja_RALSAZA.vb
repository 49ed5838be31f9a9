''' <summary>
''' One settings record per program and number, kept in the company database in the table
''' ralsaza_Konfiguracja, which is created when missing.
''' </summary>
Public Class Konfiguracja_RALSAZA
    ''' <summary>
    ''' Every public field whose name starts with V maps by reflection to the column "kf_" plus its
    ''' name. A new V field therefore needs a matching column in the CREATE TABLE below and in
    ''' existing tables.
    ''' </summary>
    Public VStr1, VStr2, VStr3, VStr4, VStr5 As String
    Public VStrL8, VStrL9, VStrL10 As String
    Public VInt1, VInt2, VInt3, VInt4, VInt5, VInt6, VInt7, VInt8, VInt9 As Integer
    ''' <summary>
    ''' The VBool fields are kept in int columns: they are read back as nonzero means True and
    ''' written as Boolean parameters.
    ''' </summary>
    Public VBool1, VBool2, VBool3, VBool4, VBool5 As Boolean
    ''' <summary>True when nothing was stored yet for this program and number.</summary>
    Public DefaultData As Boolean = True
    Private ReadOnly conn As SqlConnection
    Private ReadOnly nr As Integer
    Private ReadOnly program As Byte

    Public Sub New(conn As SqlConnection, nr As Integer, program As Byte)
        Me.conn = conn
        Me.nr = nr
        Me.program = program
        ' The strings start as "", so a missing row or NULL columns leave "" instead of Nothing.
        VStr1 = "" : VStr2 = "" : VStr3 = "" : VStr4 = "" : VStr5 = ""
        VStrL8 = "" : VStrL9 = "" : VStrL10 = ""
        Dim dt As New DataTable
        ' If the create or the read fails, or no row matches, the fields keep their defaults and
        ' DefaultData stays True.
        If ZalozTabele(conn, "ralsaza_Konfiguracja", "kf_Program int NOT NULL, kf_Nr int NOT NULL, kf_VStr1 nvarchar(255), kf_VStr2 nvarchar(255), kf_VStr3 nvarchar(255), " &
                       "kf_VStr4 nvarchar(255), kf_VStr5 nvarchar(255), kf_VStrL8 ntext, kf_VStrL9 ntext, kf_VStrL10 ntext, kf_VInt1 int, kf_VInt2 int, kf_VInt3 int, " &
                       "kf_VInt4 int, kf_VInt5 int, kf_VInt6 int, kf_VInt7 int, kf_VInt8 int, kf_VInt9 int, kf_VBool1 int, kf_VBool2 int, kf_VBool3 int, kf_VBool4 int, kf_VBool5 int") AndAlso
           sql_Select(conn, True, dt, "SELECT * FROM dbo.ralsaza_Konfiguracja WHERE kf_Program=@P AND kf_Nr=@N", "Błąd odczytu konfiguracji", , , Klucz()) AndAlso dt.Rows.Count > 0 Then
            Dim r = dt.Rows(0)
            For Each pole In GetType(Konfiguracja_RALSAZA).GetFields().Where(Function(f) f.Name.StartsWith("V"))
                Dim v = r("kf_" & pole.Name)
                ' Boolean fields read nonzero as True, and other fields convert through
                ' Convert.ChangeType, for example an int column into Integer. A NULL value keeps
                ' the default.
                If Not IsDBNull(v) Then pole.SetValue(Me, If(pole.FieldType Is GetType(Boolean), CInt(v) <> 0, Convert.ChangeType(v, pole.FieldType)))
            Next
            DefaultData = False
        End If
    End Sub

    Private Function Klucz() As SqlParameter()
        ' CInt sends the Byte as an int, matching kf_Program's type.
        Return {New SqlParameter("@P", CInt(program)), New SqlParameter("@N", nr)}
    End Function

    ''' <summary>Creates the library's own table when sysobjects does not list it.</summary>
    Friend Shared Function ZalozTabele(conn As SqlConnection, tabela As String, kolumny As String) As Boolean
        Dim dt As New DataTable
        ' object_id gives NULL for a missing table, and xtype 'U' limits the match to user tables,
        ' so the query then returns no row.
        If Not sql_Select(conn, True, dt, "select * from sysobjects where id = object_id('[dbo].[" & tabela & "]') and xtype = 'U'", "Błąd odczytu tabeli " & tabela) Then Return False
        ' An existing table returns True without running CREATE, and a failed CREATE shows its
        ' message and returns False.
        Return dt.Rows.Count > 0 OrElse sql_Exec(conn, True, "CREATE TABLE dbo." & tabela & " (" & kolumny & ")", "Błąd tworzenia tabeli " & tabela)
    End Function

    Public Function WriteConfig() As Boolean
        Dim pola = GetType(Konfiguracja_RALSAZA).GetFields().Where(Function(f) f.Name.StartsWith("V")).ToList()
        ' A Nothing string becomes "", because a parameter whose Value is Nothing would not be
        ' sent. Integer and Boolean values are never Nothing.
        Dim par = Klucz().Concat(pola.Select(Function(f) New SqlParameter("@" & f.Name, If(f.GetValue(Me), "")))).ToArray()
        ' The UPDATE changes an existing row, and the INSERT adds one only when none exists, so
        ' one call covers both the first and later saves.
        Dim wynik = sql_Exec(conn, True, {
            "UPDATE dbo.ralsaza_Konfiguracja SET " & String.Join(", ", pola.Select(Function(f) "kf_" & f.Name & "=@" & f.Name)) & " WHERE kf_Program=@P AND kf_Nr=@N",
            "INSERT INTO dbo.ralsaza_Konfiguracja (kf_Program, kf_Nr, " & String.Join(", ", pola.Select(Function(f) "kf_" & f.Name)) & ") SELECT @P, @N, " &
            String.Join(", ", pola.Select(Function(f) "@" & f.Name)) & " WHERE NOT EXISTS (SELECT 1 FROM dbo.ralsaza_Konfiguracja WHERE kf_Program=@P AND kf_Nr=@N)"},
            "Błąd zapisu konfiguracji", , par)
        ' DefaultData turns False only after a successful write.
        If wynik Then DefaultData = False
        Return wynik
    End Function

    ''' <summary>
    ''' The time-limited trial of a database whose NIP is not the licensed one. The end date is
    ''' stored in ralsaza_WersjaDemo when the trial starts; after it the check fails.
    ''' </summary>
    Public Shared Function SprawdzWersjaDemoCzasowa(program As Byte, demo As Boolean, ByRef wersjaDoPisania As Object, wersjaUprawnien As Integer, conn As SqlConnection,
                                                    regProj As String, demodata As Date, licencjaNumer As Integer, werdem As Label, okNip As String, automat As Boolean,
                                                    msgAktywacja As String, msgTestowa As String, msgKoniec As String) As Boolean
        ' Without the demo flag the check passes and touches neither the label nor the database.
        If Not demo Then Return True
        werdem.Visible = True
        Dim dt As New DataTable
        Dim par = Function() New SqlParameter() {New SqlParameter("@P", CInt(program)), New SqlParameter("@D", demodata)}
        If Not ZalozTabele(conn, "ralsaza_WersjaDemo", "wd_Program int NOT NULL, wd_DataKonca datetime NOT NULL") OrElse
           Not sql_Select(conn, True, dt, "SELECT wd_DataKonca FROM dbo.ralsaza_WersjaDemo WHERE wd_Program=@P", "Błąd odczytu wersji demo", , , par()) Then Return False
        Dim komunikat = msgTestowa
        Dim wynik = True
        ' The first check stores demodata as the end date and shows the activation message. Later
        ' checks ignore the passed demodata and use the stored date.
        If dt.Rows.Count = 0 Then
            If Not sql_Exec(conn, True, "INSERT INTO dbo.ralsaza_WersjaDemo (wd_Program, wd_DataKonca) VALUES (@P, @D)", "Błąd zapisu wersji demo", , par()) Then Return False
            komunikat = msgAktywacja
        Else
            demodata = CDate(dt.Rows(0)("wd_DataKonca"))
            ' Only the dates are compared, so an end on day 10 still passes on day 10 and fails on
            ' day 11.
            If Date.Today > demodata.Date Then
                komunikat = msgKoniec
                wynik = False
            End If
        End If
        If Not automat Then
            ' The tags <c>, <b> and </b> are dropped, <cr> becomes a line break, and <RegProj> and
            ' <DemoData> are filled in. automat hides the message but not the result.
            blad(komunikat.Replace("<c>", "").Replace("<b>", "").Replace("</b>", "").Replace("<cr>", vbNewLine).Replace("<RegProj>", regProj).Replace("<DemoData>", dt2str(demodata, Daty2StrEnum.Dt2StrPolska)))
        End If
        Return wynik
    End Function
End Class
