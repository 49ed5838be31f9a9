''' <summary>
''' A choice of several items shown on a LinkLabel: a click opens a checked list of the rows (ID,
''' Nazwa) of a query. With dowolny the first item stands for all (id -1).
''' </summary>
Public Class Wybor_Opcji
    ''' <summary>
    ''' The chosen keys of pozycje: {-1} stands for the all item, and an empty array means nothing
    ''' is chosen, which Pokaz shows as the title.
    ''' </summary>
    Public ZaznaczoneID As Integer() = {}
    Private link As LinkLabel
    Private tytul As String
    Private tip As ToolTip
    Private dowolnyTekst As String
    ''' <summary>
    ''' The dialog lists the items in this order, so a checked row's index in Wybierz is also its
    ''' index here; that is how checked rows map back to ids.
    ''' </summary>
    Private ReadOnly pozycje As New List(Of KeyValuePair(Of Integer, String))

    Public Function Init(link As LinkLabel, tytul As String, conn As SqlConnection, sql As String, Optional p5 As Object = Nothing, Optional dowolny As Boolean = False,
                         Optional dowolnyTekst As String = "", Optional p8 As Object = Nothing, Optional tip As ToolTip = Nothing) As Boolean
        Dim dt As New DataTable
        ' On a failed query it returns False before any field or handler is touched, so an earlier
        ' setup of this object stays as it was.
        If Not sql_Select(conn, True, dt, sql) Then Return False
        Me.link = link
        Me.tytul = tytul
        Me.tip = tip
        Me.dowolnyTekst = dowolnyTekst
        pozycje.Clear()
        ' The all item goes first with key -1, so a query row whose ID is -1 would be taken for
        ' it.
        If dowolny Then pozycje.Add(New KeyValuePair(Of Integer, String)(-1, dowolnyTekst))
        For Each r As DataRow In dt.Rows
            ' The query must return columns named ID and Nazwa, and each ID must convert to
            ' Integer.
            pozycje.Add(New KeyValuePair(Of Integer, String)(CInt(r("ID")), r("Nazwa").ToString))
        Next
        ' Removing the handler before adding it keeps one handler when Init is called again with
        ' the same link.
        RemoveHandler link.LinkClicked, AddressOf Wybierz
        AddHandler link.LinkClicked, AddressOf Wybierz
        Pokaz()
        Return True
    End Function

    ''' <summary>The chosen ids in one string, e.g. "1;3"; "-1" for all.</summary>
    Public ReadOnly Property ZaznaczoneIdStrToSplit As String
        Get
            Return String.Join(";", ZaznaczoneID)
        End Get
    End Property

    ''' <summary>Checks the ids of a stored string.</summary>
    Public Sub ZaznaczID(s As String)
        ' Example: for "3; 1;x;-1", Str2IdSQL gives "3,1,-1", so ids is {3, 1, -1}, and the next
        ' line sets ZaznaczoneID to {-1}.
        Dim ids = Str2IdSQL(s).Split(","c).Where(Function(x) x <> "").Select(Function(x) CInt(x)).ToList()
        ' Ids that are not current items are dropped, and the kept ones follow pozycje's order
        ' rather than the order in the string.
        ZaznaczoneID = If(ids.Contains(-1), {-1}, pozycje.Where(Function(p) p.Key <> -1 AndAlso ids.Contains(p.Key)).Select(Function(p) p.Key).ToArray())
        Pokaz()
    End Sub

    ''' <summary>A stored string as a comma list of whole numbers, for IN (…).</summary>
    Public Shared Function Str2IdSQL(s As String) As String
        Dim liczba As Integer
        ' Any run of characters other than digits and minus splits the text. Pieces that do not
        ' parse as Integer, such as empty ones, a lone "-" or numbers too large, are dropped, so
        ' Nothing gives "".
        Return String.Join(",", Text.RegularExpressions.Regex.Split(If(s, ""), "[^-\d]+").Where(Function(x) Integer.TryParse(x, liczba)).Select(Function(x) CInt(x)))
    End Function

    Private Sub Pokaz()
        If link Is Nothing Then Return
        Dim nazwy = pozycje.Where(Function(p) ZaznaczoneID.Contains(p.Key)).Select(Function(p) p.Value).ToList()
        ' With {-1} the text is dowolnyTekst, and with an empty array it is the title. When none
        ' of the ids is an item it is also dowolnyTekst; otherwise it is the names joined by ", ".
        link.Text = If(ZaznaczoneID.Contains(-1) OrElse nazwy.Count = 0, If(ZaznaczoneID.Length = 0, tytul, dowolnyTekst), String.Join(", ", nazwy))
        If tip IsNot Nothing Then tip.SetToolTip(link, String.Join(vbNewLine, nazwy))
    End Sub

    Private Sub Wybierz(sender As Object, e As LinkLabelLinkClickedEventArgs)
        Using f As New Form With {.Text = tytul, .FormBorderStyle = FormBorderStyle.FixedDialog, .StartPosition = FormStartPosition.CenterParent, .ClientSize = New Size(300, 260), .MinimizeBox = False, .MaximizeBox = False}
            Dim lista As New CheckedListBox With {.Dock = DockStyle.Top, .Height = 220, .CheckOnClick = True}
            Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(130, 228)}
            Dim anuluj As New Button With {.Text = "Anuluj", .DialogResult = DialogResult.Cancel, .Location = New Point(215, 228)}
            For Each p In pozycje
                lista.Items.Add(p.Value, ZaznaczoneID.Contains(p.Key))
            Next
            f.Controls.AddRange({lista, ok, anuluj})
            f.AcceptButton = ok
            f.CancelButton = anuluj
            ' Cancel or closing the dialog leaves ZaznaczoneID and the link text unchanged, and
            ' the Using block still disposes the form.
            If f.ShowDialog(link.FindForm()) <> DialogResult.OK Then Return
            Dim wybrane = lista.CheckedIndices.Cast(Of Integer)().Select(Function(i) pozycje(i).Key).ToArray()
            ' If the all item is checked along with others, only -1 is kept.
            ZaznaczoneID = If(wybrane.Contains(-1), {-1}, wybrane)
        End Using
        Pokaz()
    End Sub
End Class
