''' <summary>
''' The About box: the program's name and version and the licence data Form1 keeps.
''' </summary>
Public Class fm_about
    Inherits Form

    Friend lb_opis As New Label With {.Location = New Point(12, 12), .Size = New Size(330, 110)}
    Friend bt_ok As New Button With {.Location = New Point(267, 128), .Text = "OK", .DialogResult = DialogResult.OK}

    Public Sub New()
        Text = "O programie"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(354, 162)
        MaximizeBox = False
        MinimizeBox = False
        Controls.AddRange({lb_opis, bt_ok})
        AcceptButton = bt_ok
    End Sub

    ''' <summary>
    ''' Reads Form1's values each time it is called and then blocks until the box closes, so a
    ''' caller should show the box through init rather than ShowDialog, or the label stays empty.
    ''' </summary>
    Public Sub init()
        lb_opis.Text = Form1.Reg_Proj & vbNewLine & "Wersja: " & Form1.Reg_Proj_Wersja & vbNewLine & vbNewLine &
            "Licencja: " & Form1.licNazwa & vbNewLine & "NIP: " & Form1.okNip & vbNewLine & "Numer licencji: " & Form1.Licencja_Numer.ToString
        ShowDialog()
    End Sub
End Class
