Namespace My
    ''' <summary>
    ''' The start: runs the default instance of Form1, the one fm_konfiguracja reaches as Form1.
    ''' </summary>
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.PotwierdzanieZamowienGT.Form1
        End Sub
    End Class
End Namespace
