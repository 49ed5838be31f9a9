Imports System.IO
Imports System.Xml.Linq

''' <summary>
''' The database dialog: SQL server, login or Windows authentication, and a GT company database
''' from the server's list. The choice is saved in KonfiguracjaBazy.xml in the program's folder
''' (LocalApplicationData\GET IT\regProjXML).
''' </summary>
Public Class fm_konfiguracja_bazy
    Inherits Form

    ''' <summary>
    ''' Logowanie reads the saved XML file, while ZmianaBazy takes the server and credentials from
    ''' Init's arguments and never reads the file.
    ''' </summary>
    Public Enum RodzajUzyciaEnum
        Logowanie
        ZmianaBazy
    End Enum
    Public Enum RodzajBazLoginEnum
        LoginUżytkownika
    End Enum
    Public Enum ZapiszWybranaBazeEnum
        ZapiszWybranaBaze
    End Enum

    ''' <summary>
    ''' Only when XMLDirFullAccess is True does Init create the settings folder. Otherwise the
    ''' folder must already exist for the save in bt_ok_Click to succeed.
    ''' </summary>
    Public XMLDirFullAccess As Boolean = False
    Public SQLWybranaBaza As String = ""
    ''' <summary>
    ''' fmResult is True after Init accepted the saved database or after OK saved a choice, and
    ''' Cancel resets it to False.
    ''' </summary>
    Public fmResult As Boolean = False
    ''' <summary>Nothing here starts the program as a COM DLL, so com_dll stays False.</summary>
    Public com_dll As Boolean = False
    Public com_GTUserID As Integer = -1
    Public com_GTUserNazwiskoImie As String = ""
    Public com_GTUserPasswd As String = ""

    Public WithEvents tx_serwer As New TextBox With {.Location = New Point(120, 12), .Width = 260}
    Public WithEvents ch_winauth As New CheckBox With {.Location = New Point(120, 40), .Width = 260, .Text = "Uwierzytelnianie Windows"}
    Public WithEvents tx_login As New TextBox With {.Location = New Point(120, 68), .Width = 260}
    Public WithEvents tx_haslo As New TextBox With {.Location = New Point(120, 96), .Width = 260, .UseSystemPasswordChar = True}
    Public WithEvents bt_polacz As New Button With {.Location = New Point(120, 124), .Width = 260, .Text = "Połącz i pokaż bazy"}
    Public WithEvents lb_bazy As New ListBox With {.Location = New Point(120, 154), .Size = New Size(260, 130)}
    Public WithEvents bt_ok As New Button With {.Location = New Point(220, 292), .Text = "OK"}
    Public WithEvents bt_anuluj As New Button With {.Location = New Point(305, 292), .Text = "Anuluj", .DialogResult = DialogResult.Cancel}
    ''' <summary>
    ''' Init sets plik and bt_ok_Click saves to it, so Init must run before OK is pressed.
    ''' </summary>
    Private plik As String
    ''' <summary>
    ''' wersja holds WersjaGT of the last database checked, and UstawSQLDaneBaza passes it on as
    ''' GTWersja.
    ''' </summary>
    Private wersja As Integer

    Public Sub New()
        Text = "Wybór bazy danych GT"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(395, 325)
        MaximizeBox = False
        MinimizeBox = False
        ' The labels sit 28 pixels apart from y=15, matching the control rows. The empty texts
        ' keep the rows of the check box and the button.
        For Each opis In {"Serwer SQL:", "", "Login:", "Hasło:", "", "Baza danych:"}.Select(Function(t, i) New Label With {.Text = t, .Location = New Point(10, 15 + i * 28), .Width = 105})
            Controls.Add(opis)
        Next
        Controls.AddRange({tx_serwer, ch_winauth, tx_login, tx_haslo, bt_polacz, lb_bazy, bt_ok, bt_anuluj})
        AcceptButton = bt_ok
        CancelButton = bt_anuluj
    End Sub

    ''' <summary>
    ''' The server and login are trimmed, but the password is passed unchanged.
    ''' </summary>
    Private Function Dane(baza As String) As StructBazaSQL_NonCOM
        Return New StructBazaSQL_NonCOM With {.SqlSrv = tx_serwer.Text.Trim, .WinAuth = ch_winauth.Checked, .SqlLogin = tx_login.Text.Trim, .SqlHaslo = tx_haslo.Text, .SqlBaza = baza}
    End Function

    Public Function Init(owner As Form, rodzaj As RodzajUzyciaEnum, regProj As String, regProjXML As String, rodzajLoginu As RodzajBazLoginEnum,
                         Optional srv As String = "", Optional login As String = "", Optional haslo As String = "", Optional winAuth As Boolean = False,
                         Optional zapisz As ZapiszWybranaBazeEnum = ZapiszWybranaBazeEnum.ZapiszWybranaBaze) As Boolean
        Try
            Dim katalog = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "GET IT", regProjXML)
            If XMLDirFullAccess Then Directory.CreateDirectory(katalog)
            plik = Path.Combine(katalog, "KonfiguracjaBazy.xml")
            Dim zapisana = ""
            If rodzaj = RodzajUzyciaEnum.ZmianaBazy Then
                ' In this mode zapisana stays "", so nothing is preselected and the user must pick
                ' a database.
                tx_serwer.Text = srv : tx_login.Text = login : tx_haslo.Text = haslo : ch_winauth.Checked = winAuth
            ElseIf File.Exists(plik) Then
                Dim x = XElement.Load(plik)
                ' A missing attribute gives Nothing, which the text boxes show as "". WinAuth is
                ' True only for exactly "True", as Boolean.ToString writes it.
                tx_serwer.Text = x.@Serwer : tx_login.Text = x.@Login : tx_haslo.Text = PassDeCode(x.@Haslo) : ch_winauth.Checked = x.@WinAuth = "True"
                ' A missing Baza attribute gives Nothing, which VB's <> treats as equal to "", so
                ' no check runs.
                zapisana = x.@Baza
            End If
            If zapisana <> "" Then
                ' The saved database is accepted only when it opens and reports a version above 0.
                ' Otherwise fmResult stays False.
                Using conn As New SqlConnection(Dane(zapisana).ConnectionString(regProj))
                    conn.Open()
                    wersja = WersjaGT(conn)
                End Using
                If wersja > 0 Then
                    SQLWybranaBaza = zapisana
                    fmResult = True
                End If
            End If
        Catch ex As Exception
            ' When the settings file exists, a failure to reach its database is not reported, and
            ' Init returns True with fmResult False.
            If rodzaj = RodzajUzyciaEnum.ZmianaBazy OrElse Not File.Exists(plik) Then
                blad("Błąd odczytu ustawień bazy danych", ex)
                Return False
            End If
        End Try
        Return True
    End Function

    Private Sub ch_winauth_CheckedChanged(sender As Object, e As EventArgs) Handles ch_winauth.CheckedChanged
        ' The boxes follow only changes of the check box. Init setting Checked to True triggers
        ' this handler, but the default False does not.
        tx_login.Enabled = Not ch_winauth.Checked
        tx_haslo.Enabled = Not ch_winauth.Checked
    End Sub

    Private Sub bt_polacz_Click(sender As Object, e As EventArgs) Handles bt_polacz.Click
        lb_bazy.Items.Clear()
        Dim dt As New DataTable
        Try
            ' The list is read from master, and the form caption becomes ApplicationName instead
            ' of regProj.
            Using conn As New SqlConnection(Dane("master").ConnectionString(Text))
                conn.Open()
                If sql_Select(conn, True, dt, "SELECT name FROM sys.databases ORDER BY name", "Błąd odczytu listy baz") Then
                    For Each r As DataRow In dt.Rows
                        ' Only master is hidden. Other system databases are listed and are refused
                        ' by the version check in bt_ok_Click.
                        If r(0).ToString <> "master" Then lb_bazy.Items.Add(r(0).ToString)
                    Next
                End If
            End Using
        Catch ex As Exception
            blad("Błąd połączenia z serwerem " & tx_serwer.Text, ex)
        End Try
    End Sub

    ''' <summary>Accepts only a GT company database, then saves the choice.</summary>
    Private Sub bt_ok_Click(sender As Object, e As EventArgs) Handles bt_ok.Click
        If lb_bazy.SelectedItem Is Nothing Then
            blad("Wybierz bazę danych")
            Return
        End If
        Dim baza = lb_bazy.SelectedItem.ToString
        Try
            Using conn As New SqlConnection(Dane(baza).ConnectionString(Text))
                conn.Open()
                wersja = WersjaGT(conn)
                Dim dt As New DataTable
                ' A database qualifies only with a version above 0 and at least one pd_Podmiot
                ' row, and both checks lead to the single message below.
                If wersja <= 0 OrElse Not sql_Select(conn, True, dt, "SELECT pd_Nazwa FROM dbo.pd_Podmiot") OrElse dt.Rows.Count = 0 Then
                    blad("Baza " & baza & " nie jest bazą podmiotu GT")
                    ' Returning inside Using closes the connection, and the dialog stays open.
                    Return
                End If
            End Using
            ' The password goes through PassCode, which PassDeCode reverses in Init, and WinAuth
            ' is written as "True" or "False".
            Call New XElement("Baza", New XAttribute("Serwer", tx_serwer.Text.Trim), New XAttribute("Login", tx_login.Text.Trim), New XAttribute("Haslo", PassCode(tx_haslo.Text)),
                              New XAttribute("WinAuth", ch_winauth.Checked.ToString), New XAttribute("Baza", baza)).Save(plik)
        Catch ex As Exception
            blad("Błąd połączenia z bazą " & baza, ex)
            Return
        End Try
        ' This is reached only after the save succeeded, because a failed save goes through Catch
        ' and keeps the dialog open.
        SQLWybranaBaza = baza
        fmResult = True
        Close()
    End Sub

    Private Sub bt_anuluj_Click(sender As Object, e As EventArgs) Handles bt_anuluj.Click
        ' Init may already have set fmResult to True, so Cancel explicitly resets it.
        fmResult = False
        Close()
    End Sub

    ''' <summary>
    ''' UstawSQLDaneBaza only copies the values, and UstawSQL later opens the connection from them.
    ''' </summary>
    Public Sub UstawSQLDaneBaza(db As StructBazaSQL_NonCOM)
        db.SqlSrv = tx_serwer.Text.Trim
        db.SqlLogin = tx_login.Text.Trim
        db.SqlHaslo = tx_haslo.Text
        db.WinAuth = ch_winauth.Checked
        ' SQLWybranaBaza is "" unless Init or OK accepted a database.
        db.SqlBaza = SQLWybranaBaza
        db.GTWersja = wersja
    End Sub
End Class
