''' <summary>
''' Shared helpers of the programs: SQL, messages, dates, e-mail and stored passwords.
''' </summary>
Public Module Wspolne
    Public Enum Daty2StrEnum
        Dt2StrPolska
        Dt2StrSQL
        Dt2StrSQLCzas
    End Enum

    ''' <summary>
    ''' Empties dt and fills it with the query's result. With res False nothing runs and the result
    ''' is False, so callers can chain their _res through it.
    ''' </summary>
    Public Function sql_Select(conn As SqlConnection, res As Boolean, dt As DataTable, sql As String, Optional errMsg As String = Nothing,
                               Optional tr As SqlTransaction = Nothing, Optional timeout As Integer = 30, Optional params As SqlParameter() = Nothing) As Boolean
        ' A False res skips the query, so a chain of calls stops at its first failure.
        If Not res Then Return False
        Try
            ' Clearing the columns too lets one DataTable take a query of another shape, because
            ' Fill rebuilds the schema.
            dt.Clear()
            dt.Columns.Clear()
            Using cmd As New SqlCommand(sql, conn, tr)
                ' The timeout is in seconds, and 0 means no limit.
                cmd.CommandTimeout = timeout
                If params IsNot Nothing Then cmd.Parameters.AddRange(params)
                Using da As New SqlDataAdapter(cmd)
                    da.Fill(dt)
                End Using
                ' Clearing detaches the caller's parameters so they can join another command. If
                ' Fill throws, this line is skipped and they stay attached, which is why callers
                ' build fresh parameters.
                cmd.Parameters.Clear()
            End Using
            Return True
        Catch ex As Exception
            ' With errMsg Nothing a failure is silent, which probing queries such as WersjaGT rely
            ' on.
            If errMsg IsNot Nothing Then blad(errMsg, ex)
            Return False
        End Try
    End Function

    Public Function sql_Exec(conn As SqlConnection, res As Boolean, sql As String, Optional errMsg As String = Nothing,
                             Optional tr As SqlTransaction = Nothing, Optional params As SqlParameter() = Nothing) As Boolean
        Return sql_Exec(conn, res, New String() {sql}, errMsg, tr, params)
    End Function

    ''' <summary>Runs the statements in order and stops at the first failure.</summary>
    Public Function sql_Exec(conn As SqlConnection, res As Boolean, sql As String(), Optional errMsg As String = Nothing,
                             Optional tr As SqlTransaction = Nothing, Optional params As SqlParameter() = Nothing) As Boolean
        If Not res Then Return False
        Try
            ' The same params are added to each statement in turn, and clearing after each one
            ' allows that. Earlier statements stay done when a later one fails, unless tr is
            ' rolled back.
            For Each polecenie In sql
                Using cmd As New SqlCommand(polecenie, conn, tr)
                    If params IsNot Nothing Then cmd.Parameters.AddRange(params)
                    cmd.ExecuteNonQuery()
                    cmd.Parameters.Clear()
                End Using
            Next
            Return True
        Catch ex As Exception
            If errMsg IsNot Nothing Then blad(errMsg, ex)
            Return False
        End Try
    End Function

    Public Sub blad(msg As String, Optional ex As Exception = Nothing)
        MessageBox.Show(If(ex Is Nothing, msg, msg & vbNewLine & ex.Message), Application.ProductName)
    End Sub

    ''' <summary>Polska: dd.MM.yyyy. SQL, SQLCzas: a quoted datetime literal of the day, or of the moment.</summary>
    Public Function dt2str(d As Date, kind As Daty2StrEnum) As String
        Select Case kind
            Case Daty2StrEnum.Dt2StrPolska
                Return d.ToString("dd.MM.yyyy", Globalization.CultureInfo.InvariantCulture)
            Case Daty2StrEnum.Dt2StrSQL
                ' The backslashes make the quotes and the T literal, so Dt2StrSQL always gives the
                ' day at T00:00:00 in single quotes.
                Return d.ToString("\'yyyy-MM-dd\T00:00:00\'", Globalization.CultureInfo.InvariantCulture)
            ' Case Else covers Dt2StrSQLCzas and any other value.
            Case Else
                Return d.ToString("\'yyyy-MM-dd\THH:mm:ss\'", Globalization.CultureInfo.InvariantCulture)
        End Select
    End Function

    Public Function str2sqlQuot(s As String, unicode As Boolean) As String
        ' Doubling quotes turns it's into 'it''s'. The N prefix marks a Unicode literal, and s
        ' must not be Nothing.
        Return If(unicode, "N'", "'") & s.Replace("'", "''") & "'"
    End Function

    ''' <summary>Stored passwords are kept as Base64 of their UTF-8 bytes.</summary>
    Public Function PassCode(s As String) As String
        ' A Nothing password is encoded as "".
        Return Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(If(s, "")))
    End Function

    Public Function PassDeCode(s As String) As String
        Try
            Return Text.Encoding.UTF8.GetString(Convert.FromBase64String(If(s, "")))
        Catch ex As FormatException
            Return ""
        End Try
    End Function

    Public Sub TipShowUni(ctrl As Control, tip As ToolTip, text As String, blad As Boolean)
        tip.ToolTipIcon = If(blad, ToolTipIcon.Error, ToolTipIcon.None)
        tip.ToolTipTitle = If(blad, "Błąd", "")
        tip.SetToolTip(ctrl, text)
        ' The balloon shows for 4000 ms below the control's centre, and SetToolTip keeps the same
        ' text for hovering.
        tip.Show(text, ctrl, ctrl.Width \ 2, ctrl.Height, 4000)
    End Sub

    ''' <summary>Sends one mail; "" when sent, else the error's text.</summary>
    Public Function SendEmail(od As String, [do] As String, login As String, haslo As String, serwer As String, temat As String, tresc As String, port As Integer,
                              Optional zalaczniki As String() = Nothing, Optional html As Boolean = False, Optional ssl As Boolean = False,
                              Optional kopia As String = "", Optional ukrytaKopia As String = "", Optional odpowiedzDo As String = "",
                              Optional potwierdzenieOdczytu As Boolean = False, Optional priorytetWysoki As Boolean = False, Optional nazwaNadawcy As String = "") As String
        Try
            Using mail As New Net.Mail.MailMessage()
                ' The addresses are trimmed, and the sender's display name is encoded as UTF-8.
                mail.From = New Net.Mail.MailAddress(od.Trim, If(nazwaNadawcy, ""), Text.Encoding.UTF8)
                mail.To.Add([do].Trim)
                ' MailAddressCollection.Add accepts comma-separated lists here and for Bcc and
                ' Reply-To.
                If Not String.IsNullOrEmpty(kopia) Then mail.CC.Add(kopia)
                If Not String.IsNullOrEmpty(ukrytaKopia) Then mail.Bcc.Add(ukrytaKopia)
                If Not String.IsNullOrEmpty(odpowiedzDo) Then mail.ReplyToList.Add(odpowiedzDo)
                If potwierdzenieOdczytu Then mail.Headers.Add("Disposition-Notification-To", od.Trim)
                If priorytetWysoki Then mail.Priority = Net.Mail.MailPriority.High
                mail.Subject = temat
                mail.SubjectEncoding = Text.Encoding.UTF8
                mail.Body = tresc
                mail.BodyEncoding = Text.Encoding.UTF8
                mail.IsBodyHtml = html
                If zalaczniki IsNot Nothing Then
                    For Each plik In zalaczniki
                        ' Disposing the MailMessage at the end of Using also releases the
                        ' attachment files.
                        mail.Attachments.Add(New Net.Mail.Attachment(plik))
                    Next
                End If
                Using smtp As New Net.Mail.SmtpClient(serwer.Trim, port)
                    smtp.EnableSsl = ssl
                    ' Credentials are always set, even when login and haslo are empty.
                    smtp.Credentials = New Net.NetworkCredential(login, haslo)
                    smtp.Send(mail)
                End Using
            End Using
            Return ""
        Catch ex As Exception
            ' The inner exception's message is appended when present, so the underlying cause is
            ' shown too.
            Return ex.Message & If(ex.InnerException Is Nothing, "", " " & ex.InnerException.Message)
        End Try
    End Function
End Module
