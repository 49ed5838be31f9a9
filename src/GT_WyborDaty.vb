''' <summary>
''' A period shown on a LinkLabel. A click on the link opens a dialog with the periods of
''' enumWyborDatyOkresy; the Dowolny… ones take a day, month, year or range from its date fields.
''' DataOd and DataDo are whole days, and PoZmianieDaty is raised after each change.
''' </summary>
Public Class GT_WyborDaty
    ''' <summary>
    ''' Raised only after the dialog is confirmed, not by Init or by calling Ustaw directly.
    ''' </summary>
    Public Event PoZmianieDaty()
    Public Property DataOd As Date = Date.Today
    Public Property DataDo As Date = Date.Today
    ''' <summary>
    ''' Ustaw stores any value here, but for a value that no Case names it leaves DataOd and DataDo
    ''' as they were.
    ''' </summary>
    Public Property Okres As enumWyborDatyOkresy
    Private WithEvents link As LinkLabel

    ''' <summary>
    ''' The dialog lists Values in enumeration order and maps the selected index back through
    ''' Keys.ElementAt, so the click handler depends on Keys and Values enumerating in the same
    ''' order.
    ''' </summary>
    Private Shared ReadOnly Nazwy As New Dictionary(Of enumWyborDatyOkresy, String) From {
        {enumWyborDatyOkresy.BiezacyDzien, "Bieżący dzień"}, {enumWyborDatyOkresy.BiezacyTydzien, "Bieżący tydzień"},
        {enumWyborDatyOkresy.BiezacyMiesiac, "Bieżący miesiąc"}, {enumWyborDatyOkresy.BiezacyKwartal, "Bieżący kwartał"},
        {enumWyborDatyOkresy.BiezacyRok, "Bieżący rok"}, {enumWyborDatyOkresy.Ostatnie7Dni, "Ostatnie 7 dni"},
        {enumWyborDatyOkresy.Ostatnie30Dni, "Ostatnie 30 dni"}, {enumWyborDatyOkresy.Ostatnie60Dni, "Ostatnie 60 dni"},
        {enumWyborDatyOkresy.PoprzedniMiesiac, "Poprzedni miesiąc"}, {enumWyborDatyOkresy.DowolnyDzien, "Dowolny dzień…"},
        {enumWyborDatyOkresy.DowolnyMiesiac, "Dowolny miesiąc…"}, {enumWyborDatyOkresy.DowolnyRok, "Dowolny rok…"},
        {enumWyborDatyOkresy.DowolnyOkres, "Dowolny okres…"}}

    Public Sub Init(lk As LinkLabel, okres As enumWyborDatyOkresy)
        link = lk
        Ustaw(okres, Date.Today, Date.Today)
    End Sub

    ''' <summary>Sets the period; od and do are read only by the Dowolny… periods.</summary>
    Friend Sub Ustaw(okres As enumWyborDatyOkresy, od As Date, [do] As Date)
        Dim dzis = Date.Today
        Me.Okres = okres
        Select Case okres
            Case enumWyborDatyOkresy.BiezacyDzien : DataOd = dzis : DataDo = dzis
            Case enumWyborDatyOkresy.BiezacyTydzien
                ' DayOfWeek counts Sunday as 0, so (0 + 6) Mod 7 = 6 takes Sunday back six days to
                ' Monday, and Wednesday (3) goes back 2. The week therefore runs from Monday to
                ' Sunday.
                DataOd = dzis.AddDays(-((dzis.DayOfWeek + 6) Mod 7)) : DataDo = DataOd.AddDays(6)
            Case enumWyborDatyOkresy.BiezacyMiesiac : DataOd = New Date(dzis.Year, dzis.Month, 1) : DataDo = DataOd.AddMonths(1).AddDays(-1)
            Case enumWyborDatyOkresy.BiezacyKwartal
                ' Example: in August, (8 - 1) \ 3 * 3 + 1 = 7, so the quarter runs from 1 July to
                ' 30 September.
                DataOd = New Date(dzis.Year, (dzis.Month - 1) \ 3 * 3 + 1, 1) : DataDo = DataOd.AddMonths(3).AddDays(-1)
            Case enumWyborDatyOkresy.BiezacyRok : DataOd = New Date(dzis.Year, 1, 1) : DataDo = New Date(dzis.Year, 12, 31)
            ' The last N days include today, so seven days start six days back.
            Case enumWyborDatyOkresy.Ostatnie7Dni : DataOd = dzis.AddDays(-6) : DataDo = dzis
            Case enumWyborDatyOkresy.Ostatnie30Dni : DataOd = dzis.AddDays(-29) : DataDo = dzis
            Case enumWyborDatyOkresy.Ostatnie60Dni : DataOd = dzis.AddDays(-59) : DataDo = dzis
            ' In January, the first of the month moved back one month is 1 December of the
            ' previous year, and DataDo is 31 December.
            Case enumWyborDatyOkresy.PoprzedniMiesiac : DataOd = New Date(dzis.Year, dzis.Month, 1).AddMonths(-1) : DataDo = DataOd.AddMonths(1).AddDays(-1)
            ' .Date drops the time of day that the picker value may carry, so both ends are whole
            ' days.
            Case enumWyborDatyOkresy.DowolnyDzien : DataOd = od.Date : DataDo = od.Date
            Case enumWyborDatyOkresy.DowolnyMiesiac : DataOd = New Date(od.Year, od.Month, 1) : DataDo = DataOd.AddMonths(1).AddDays(-1)
            Case enumWyborDatyOkresy.DowolnyRok : DataOd = New Date(od.Year, 1, 1) : DataDo = New Date(od.Year, 12, 31)
            Case enumWyborDatyOkresy.DowolnyOkres : DataOd = od.Date : DataDo = [do].Date
        End Select
        If link IsNot Nothing Then
            ' TrimEnd removes the ellipsis, so the text reads, for example, "Dowolny dzień: "
            ' followed by the date twice, joined by " - ".
            link.Text = If(Nazwy.ContainsKey(okres), Nazwy(okres).TrimEnd("…"c), "Wybierz Okres") & ": " &
                dt2str(DataOd, Daty2StrEnum.Dt2StrPolska) & " - " & dt2str(DataDo, Daty2StrEnum.Dt2StrPolska)
        End If
    End Sub

    Private Sub link_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles link.LinkClicked
        Dim lista As New ListBox With {.Location = New Point(10, 10), .Size = New Size(180, 190)}
        Dim dtOd As New DateTimePicker With {.Location = New Point(200, 30), .Width = 120, .Format = DateTimePickerFormat.Short, .Value = DataOd}
        Dim dtDo As New DateTimePicker With {.Location = New Point(200, 80), .Width = 120, .Format = DateTimePickerFormat.Short, .Value = DataDo}
        Using f As New Form With {.Text = "Wybierz Okres", .FormBorderStyle = FormBorderStyle.FixedDialog, .StartPosition = FormStartPosition.CenterParent,
                                  .ClientSize = New Size(330, 240), .MinimizeBox = False, .MaximizeBox = False}
            Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(160, 208)}
            Dim anuluj As New Button With {.Text = "Anuluj", .DialogResult = DialogResult.Cancel, .Location = New Point(245, 208)}
            lista.Items.AddRange(Nazwy.Values.ToArray())
            AddHandler lista.SelectedIndexChanged, Sub()
                                                        Dim o = Nazwy.Keys.ElementAt(lista.SelectedIndex)
                                                        dtOd.Enabled = o = enumWyborDatyOkresy.DowolnyDzien OrElse o = enumWyborDatyOkresy.DowolnyMiesiac OrElse o = enumWyborDatyOkresy.DowolnyRok OrElse o = enumWyborDatyOkresy.DowolnyOkres
                                                        dtDo.Enabled = o = enumWyborDatyOkresy.DowolnyOkres
                                                        ' The custom format only narrows what the picker
                                                        ' shows. Its Value stays a full date, and Ustaw
                                                        ' reads just the year, or the year and month, from
                                                        ' it.
                                                        dtOd.CustomFormat = If(o = enumWyborDatyOkresy.DowolnyRok, "yyyy", If(o = enumWyborDatyOkresy.DowolnyMiesiac, "MM.yyyy", "dd.MM.yyyy"))
                                                        dtOd.Format = DateTimePickerFormat.Custom
                                                    End Sub
            ' The handler is attached before the index is set, so setting it fires the handler and
            ' the pickers start enabled correctly. When Okres is not in Nazwy, IndexOf gives -1
            ' and Math.Max picks the first item.
            lista.SelectedIndex = Math.Max(0, Nazwy.Keys.ToList().IndexOf(Okres))
            f.Controls.AddRange({lista, New Label With {.Text = "Od:", .Location = New Point(200, 10)}, dtOd,
                                 New Label With {.Text = "Do:", .Location = New Point(200, 60)}, dtDo, ok, anuluj})
            f.AcceptButton = ok
            f.CancelButton = anuluj
            ' On cancel it returns before Ustaw and before the event, so the period stays
            ' unchanged.
            If f.ShowDialog(link.FindForm()) <> DialogResult.OK Then Return
            ' dtDo's value is passed even when its picker is disabled; only DowolnyOkres reads it.
            Ustaw(Nazwy.Keys.ElementAt(lista.SelectedIndex), dtOd.Value, dtDo.Value)
        End Using
        ' Raised after every confirmed dialog, even when the same period is picked again.
        RaiseEvent PoZmianieDaty()
    End Sub
End Class
