''' <summary>
''' The GT user login: a user from pd_Uzytkownik and the password. GT's own sign-in is not rebuilt:
''' the password is compared with the stored one. fmResult is the user's id, -1 when cancelled.
''' </summary>
Public Class GT_Login
    Inherits Form

    ''' <summary>
    ''' fmResult changes only in the OK handler, where it becomes the row's uz_Id. Closing the
    ''' window any other way leaves it at -1.
    ''' </summary>
    Public fmResult As Integer = -1
    Public GTNazwiskoImie As String = ""
    Public GTUserId As Integer = -1
    Public GTHaslo As String = ""
    ''' <summary>
    ''' GTMagazynId becomes -1 when uz_MagId is NULL in the chosen row, and GTKasaId follows the
    ''' same rule for uz_KasaId.
    ''' </summary>
    Public GTMagazynId As Integer = -1
    Public GTKasaId As Integer = -1
    Public WithEvents cmb_uzytkownik As New ComboBox With {.Location = New Point(100, 12), .Width = 200, .DropDownStyle = ComboBoxStyle.DropDownList}
    Public WithEvents tx_haslo As New TextBox With {.Location = New Point(100, 42), .Width = 200, .UseSystemPasswordChar = True}
    Public WithEvents bt_ok As New Button With {.Location = New Point(140, 74), .Text = "Zaloguj"}
    Public WithEvents bt_anuluj As New Button With {.Location = New Point(225, 74), .Text = "Anuluj", .DialogResult = DialogResult.Cancel}
    ''' <summary>
    ''' Init fills this table, and its row order matches the combo's items. That match lets the OK
    ''' handler pick a row by SelectedIndex.
    ''' </summary>
    Private ReadOnly uzytkownicy As New DataTable

    Public Sub New()
        Text = "Logowanie do GT"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(315, 108)
        MaximizeBox = False
        MinimizeBox = False
        Controls.AddRange({New Label With {.Text = "Użytkownik:", .Location = New Point(10, 15)}, New Label With {.Text = "Hasło:", .Location = New Point(10, 45)},
                           cmb_uzytkownik, tx_haslo, bt_ok, bt_anuluj})
        AcceptButton = bt_ok
        CancelButton = bt_anuluj
    End Sub

    ''' <summary>
    ''' Init returns False when the query fails or pd_Uzytkownik has no rows. It must run before the
    ''' form is shown, or the list stays empty.
    ''' </summary>
    Public Function Init(conn As SqlConnection, regProjXML As String) As Boolean
        If Not sql_Select(conn, True, uzytkownicy, "SELECT uz_Id, uz_Nazwisko, uz_Imie, uz_Identyfikator, uz_Haslo, uz_MagId, uz_KasaId FROM dbo.pd_Uzytkownik ORDER BY uz_Identyfikator", "Błąd odczytu użytkowników GT") Then Return False
        For Each r As DataRow In uzytkownicy.Rows
            cmb_uzytkownik.Items.Add(r("uz_Identyfikator").ToString)
        Next
        ' The first identifier is preselected, so SelectedIndex is -1 only when no user exists.
        If cmb_uzytkownik.Items.Count > 0 Then cmb_uzytkownik.SelectedIndex = 0
        Return cmb_uzytkownik.Items.Count > 0
    End Function

    Private Sub bt_ok_Click(sender As Object, e As EventArgs) Handles bt_ok.Click
        If cmb_uzytkownik.SelectedIndex < 0 Then Return
        ' The row index equals the combo index only because the items were added in DataTable
        ' order, so sorting the combo would pair a name with another user's row.
        Dim r = uzytkownicy.Rows(cmb_uzytkownik.SelectedIndex)
        ' A NULL uz_Haslo gives "" through ToString, so an empty password box matches it.
        If tx_haslo.Text <> r("uz_Haslo").ToString Then
            ' The form stays open after a wrong password, so the user can try again.
            blad("Błędne hasło użytkownika " & cmb_uzytkownik.Text)
            Return
        End If
        GTUserId = CInt(r("uz_Id"))
        ' Trim drops the joining space when one part is empty, so "" and "Nowak" give "Nowak".
        GTNazwiskoImie = (r("uz_Imie").ToString & " " & r("uz_Nazwisko").ToString).Trim
        GTHaslo = tx_haslo.Text
        GTMagazynId = If(IsDBNull(r("uz_MagId")), -1, CInt(r("uz_MagId")))
        GTKasaId = If(IsDBNull(r("uz_KasaId")), -1, CInt(r("uz_KasaId")))
        fmResult = GTUserId
        Close()
    End Sub
End Class
