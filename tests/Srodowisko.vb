Imports System.Net.Sockets
Imports System.Reflection
Imports System.Text

<CollectionDefinition("Program")>
Public Class ProgramKolekcja
    Implements ICollectionFixture(Of Srodowisko)
End Class

''' <summary>
''' The test bench: the SQL Server stand-in and aiosmtpd, started once; a new company database per
''' test, saved as the program's database choice; the program's own Form1 started as My.MyApplication
''' starts it; the mails that arrived.
''' </summary>
Public Class Srodowisko
    Implements IDisposable
    Public Const PortSql As Integer = 14341
    Public Const PortSmtp As Integer = 2541
    Public Shared ReadOnly Katalog As String = Path.Combine(Path.GetTempPath(), "pzgt-testy")
    Public Shared ReadOnly Poczta As String = Path.Combine(Katalog, "mail")
    Public Shared ReadOnly KatalogBaz As String = Path.Combine(Katalog, "sql")
    Public Shared ReadOnly KatalogProgramu As String = Path.Combine(Katalog, "dane", "GET IT", "PotwierdzanieZamowien")
    Public Shared Baza As String
    Private Shared licznik As Integer
    Private ReadOnly serwery As New List(Of Process)

    Public Sub New()
        If Directory.Exists(Katalog) Then Directory.Delete(Katalog, True)
        Directory.CreateDirectory(KatalogProgramu)
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", Path.Combine(Katalog, "dane"))
        serwery.Add(Proces("mono", $"SqlServerStub.exe {PortSql} sa Haslo123 ""{KatalogBaz}"""))
        serwery.Add(Proces("/usr/bin/python3", $"-m aiosmtpd -n -l 127.0.0.1:{PortSmtp} -c aiosmtpd.handlers.Mailbox ""{Poczta}"""))
        For Each port In {PortSql, PortSmtp}
            For i = 1 To 100
                Try
                    Using t As New TcpClient("127.0.0.1", port)
                    End Using
                    Exit For
                Catch ex As SocketException
                    Threading.Thread.Sleep(100)
                End Try
            Next
        Next
    End Sub

    Public Shared Function Proces(plik As String, argumenty As String) As Process
        Return Process.Start(New ProcessStartInfo(plik, argumenty) With {.UseShellExecute = False, .WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory})
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each p In serwery
            If Not p.HasExited Then p.Kill()
        Next
    End Sub

    ''' <summary>A new company database from gt.sql, saved as the database the program opens.</summary>
    Public Shared Function NowaBaza() As String
        Baza = UtworzBaze()
        File.WriteAllText(Path.Combine(KatalogProgramu, "KonfiguracjaBazy.xml"),
                          $"<Baza Serwer=""127.0.0.1,{PortSql}"" Login=""sa"" Haslo=""{PassCode("Haslo123")}"" WinAuth=""False"" Baza=""{Baza}"" />")
        For Each m In Directory.GetFiles(Poczta, "*", SearchOption.AllDirectories)
            File.Delete(m)
        Next
        Return Baza
    End Function

    Public Shared Function UtworzBaze() As String
        licznik += 1
        Proces("mono", $"SqlServerStub.exe --create Firma{licznik} ""{KatalogBaz}""").WaitForExit()
        Return "Firma" & licznik
    End Function

    Public Shared Function Polaczenie() As SqlConnection
        Dim conn As New SqlConnection($"Data Source=127.0.0.1,{PortSql};Initial Catalog={Baza};User ID=sa;Password=Haslo123;Encrypt=False")
        conn.Open()
        Return conn
    End Function

    Public Shared Function Wykonaj(sql As String) As Object
        Using conn = Polaczenie(), cmd As New SqlCommand(sql, conn)
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>Form1's default instance on this thread, loaded through Show as the start loads it.</summary>
    Public Shared Function StartOkna() As Form1
        Dim f = PotwierdzanieZamowienGT.My.MyProject.Forms.Form1
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>Raises a LinkLabel's click as a mouse click does.</summary>
    Public Shared Sub Klik(link As LinkLabel)
        GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(link, {New LinkLabelLinkClickedEventArgs(link.Links(0))})
    End Sub

    ''' <summary>Presses F5 in the window.</summary>
    Public Shared Sub F5(f As Form)
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {New KeyEventArgs(Keys.F5)})
    End Sub

    ''' <summary>An exe of the test folder in its own process (End ends the program's).</summary>
    Public Shared Function StartProcesu(exe As String, argumenty As String) As Integer
        Dim p = Proces("mono", exe & " " & argumenty)
        Assert.True(p.WaitForExit(120000))
        Return p.ExitCode
    End Function

    ''' <summary>The mails that arrived, as (recipient, subject, body).</summary>
    Public Shared Function Maile() As List(Of String())
        Dim wynik As New List(Of String())
        For Each plik In Directory.GetFiles(Poczta, "*", SearchOption.AllDirectories).OrderBy(Function(p) File.GetLastWriteTimeUtc(p))
            Dim tekst = File.ReadAllText(plik).Replace(vbCrLf, vbLf)
            Dim podzial = tekst.IndexOf(vbLf & vbLf)
            Dim naglowki = Text.RegularExpressions.Regex.Replace(tekst.Substring(0, podzial), "\n[ \t]+", " ")
            Dim naglowek = Function(n As String) Text.RegularExpressions.Regex.Match(naglowki, "^" & n & ": ?(.*)$", Text.RegularExpressions.RegexOptions.Multiline Or Text.RegularExpressions.RegexOptions.IgnoreCase).Groups(1).Value.Trim
            Dim temat = Text.RegularExpressions.Regex.Replace(naglowek("Subject"), "=\?utf-8\?([BQ])\?(.*?)\?=\s*", Function(m) If(m.Groups(1).Value.ToUpper = "B", Encoding.UTF8.GetString(Convert.FromBase64String(m.Groups(2).Value)), Qp(m.Groups(2).Value.Replace("_", " "))), Text.RegularExpressions.RegexOptions.IgnoreCase)
            Dim tresc = tekst.Substring(podzial + 2)
            Select Case naglowek("Content-Transfer-Encoding").ToLower
                Case "base64" : tresc = Encoding.UTF8.GetString(Convert.FromBase64String(tresc.Replace(vbLf, "")))
                Case "quoted-printable" : tresc = Qp(tresc.Replace("=" & vbLf, ""))
            End Select
            wynik.Add({naglowek("To"), temat, tresc})
        Next
        Return wynik
    End Function

    Private Shared Function Qp(s As String) As String
        Dim bajty As New List(Of Byte)
        Dim i = 0
        While i < s.Length
            If s(i) = "="c AndAlso i + 2 < s.Length AndAlso Uri.IsHexDigit(s(i + 1)) AndAlso Uri.IsHexDigit(s(i + 2)) Then
                bajty.Add(Convert.ToByte(s.Substring(i + 1, 2), 16))
                i += 3
            Else
                bajty.AddRange(Encoding.UTF8.GetBytes(s(i)))
                i += 1
            End If
        End While
        Return Encoding.UTF8.GetString(bajty.ToArray())
    End Function
End Class

''' <summary>
''' Answers the modal dialogs of this thread as a user would: message boxes are noted and answered
''' (Yes unless TakNie says otherwise), the GT login gets HasloGT, and a form type registered with
''' Gdy is handed to its action once.
''' </summary>
Public Class Dialogi
    Implements IDisposable
    Public ReadOnly Komunikaty As New List(Of String)
    Public ReadOnly TakNie As New Queue(Of Boolean)
    Public HasloGT As String = ""
    Private ReadOnly akcje As New List(Of KeyValuePair(Of Type, Action(Of Form)))
    Private ReadOnly obsluzone As New HashSet(Of Form)
    Private ReadOnly bledy As New List(Of Exception)
    Private WithEvents zegar As New Timer With {.Interval = 30}

    Public Sub New()
        zegar.Start()
    End Sub

    Public Sub Gdy(Of T As Form)(akcja As Action(Of T))
        akcje.Add(New KeyValuePair(Of Type, Action(Of Form))(GetType(T), Sub(f) akcja(CType(f, T))))
    End Sub

    ''' <summary>A form of the given title (a dialog built in code).</summary>
    Public Sub GdyTytul(tytul As String, akcja As Action(Of Form))
        Gdy(Of Form)(Sub(f)
                         Assert.Equal(tytul, f.Text)
                         akcja(f)
                     End Sub)
    End Sub

    Private Sub zegar_Tick(sender As Object, e As EventArgs) Handles zegar.Tick
        For Each f In Application.OpenForms.Cast(Of Form).ToList()
            If Not f.Visible OrElse Not f.Modal OrElse obsluzone.Contains(f) Then Continue For
            obsluzone.Add(f)
            ' Posted, so that this tick ends and the timer answers the dialogs the action opens.
            f.BeginInvoke(New Action(Sub()
                                         Try
                                             Obsluz(f)
                                         Catch ex As Exception
                                             bledy.Add(ex)
                                             f.Close()
                                         End Try
                                     End Sub))
        Next
    End Sub

    Private Sub Obsluz(f As Form)
        Dim tekst = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        If tekst IsNot Nothing Then
            Komunikaty.Add(CStr(tekst.GetValue(f)))
            Dim przyciski = CType(f.GetType().GetField("msgbox_buttons", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), MessageBoxButtons)
            f.DialogResult = If(przyciski <> MessageBoxButtons.YesNo, DialogResult.OK, If(TakNie.Count = 0 OrElse TakNie.Dequeue(), DialogResult.Yes, DialogResult.No))
            Return
        End If
        Dim akcja = akcje.FirstOrDefault(Function(a) a.Key.IsInstanceOfType(f) AndAlso (a.Key IsNot GetType(Form) OrElse f.GetType() Is GetType(Form)))
        If akcja.Value IsNot Nothing Then
            akcje.Remove(akcja)
            akcja.Value.Invoke(f)
        ElseIf TypeOf f Is GT_Login Then
            f.Controls.OfType(Of TextBox).Single().Text = HasloGT
            CType(f.AcceptButton, Button).PerformClick()
        Else
            Komunikaty.Add("Nieobsłużone okno: " & f.Text)
            f.Close()
        End If
    End Sub

    ''' <summary>The message boxes shown so far, in one text.</summary>
    Public Function Tekst() As String
        Return String.Join(vbLf, Komunikaty)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        zegar.Stop()
        zegar.Dispose()
        If bledy.Count > 0 Then Throw New AggregateException(bledy)
    End Sub
End Class

''' <summary>Data of a configured company: settings, a flag and orders, as GT and the settings window leave them.</summary>
Public Module Dane
    Public Const Alert As String = "alert@example.com"
    Public Const Klient As String = "klient@example.com"

    ''' <summary>A new database with a second warehouse, the window started, the mail settings stored and gt.sql's flag 2 marking a ready order.</summary>
    Public Function StartSkonfigurowany() As Form1
        Srodowisko.NowaBaza()
        Srodowisko.Wykonaj("INSERT INTO sl_Magazyn VALUES (2, 'M2', 'Magazyn drugi')")
        Dim f = Srodowisko.StartOkna()
        f.konf.VStr1 = Alert
        f.konf.VStr2 = "sklep@example.com"
        f.konf.VStr3 = "sklep"
        f.konf.VStr4 = PassCode("tajne")
        f.konf.VStr5 = "127.0.0.1"
        f.konf.VInt1 = Srodowisko.PortSmtp
        f.konf.VInt7 = 2
        Assert.True(f.konf.WriteConfig())
        Return f
    End Function

    ''' <summary>The pw_Dane column of the field whose id is stored in a setting.</summary>
    Public Function Kolumna(idPola As Integer) As String
        Return CStr(Srodowisko.Wykonaj("SELECT pwp_Pole FROM pw_Pole WHERE pwp_Id=" & idPola))
    End Function

    ''' <summary>
    ''' An order (dok_Typ 16) of a customer with one item: 3 pcs at 100.00 net, 10 % discount, VAT 23 %.
    ''' statusWys is the notice status field, email the order's e-mail field.
    ''' </summary>
    Public Sub Zamowienie(f As Form1, id As Integer, Optional statusWys As Integer = 2, Optional email As String = Klient, Optional status As Integer = 6,
                          Optional mag As Integer = 1, Optional flaga As Integer = 0, Optional data As String = Nothing)
        data = If(data, Date.Today.ToString("yyyy-MM-dd\T10:00:00"))
        Srodowisko.Wykonaj($"INSERT INTO adr_Historia VALUES ({id}, 'Klient {id} Sp. z o.o.', 'ul. Długa {id}', '00-001', 'Warszawa')
            INSERT INTO kh__Kontrahent (kh_Id, kh_EMail) VALUES ({id}, 'glowny{id}@example.com')
            INSERT INTO dok__Dokument (dok_Id, dok_Typ, dok_Nr, dok_NrPelny, dok_NrPelnyOryg, dok_DataWyst, dok_TerminRealizacji, dok_CenyTyp, dok_WartNetto, dok_WartBrutto, dok_Waluta, dok_WalutaKurs, dok_Status, dok_StatusEx, dok_PlatnikId, dok_PlatnikAdreshId, dok_MagId)
                VALUES ({id}, 16, {id}, 'ZK {id}/MAG/2026', 'KL-{id}', '{data}', '{data}', 0, 270, 332.1, 'PLN', 1, {status}, 0, {id}, {id}, {mag})
            INSERT INTO pw_Dane (pwd_TypObiektu, pwd_IdObiektu, {Kolumna(f.konf.VInt3)}, {Kolumna(f.konf.VInt4)}) VALUES (-8, {id}, {statusWys}, '{email}')
            INSERT INTO tw__Towar (tw_Id, tw_Symbol, tw_Nazwa) VALUES ({id}, 'TW-{id}', 'Towar {id}')
            INSERT INTO dok_Pozycja (ob_Id, ob_Znak, ob_TowId, ob_TowRodzaj, ob_Rabat, ob_Ilosc, ob_Jm, ob_VatProc, ob_CenaNetto, ob_CenaBrutto, ob_CenaMag, ob_CenaWaluta, ob_WartMag, ob_DokHanId, ob_DokHanLp)
                VALUES ({id}, 1, {id}, 1, 10, 3, 'szt.', 23, 100, 123, 0, 100, 0, {id}, 1)")
        If flaga > 0 Then Srodowisko.Wykonaj($"INSERT INTO fl_Wartosc (flw_IdGrupyFlag, flw_IdFlagi, flw_IdObiektu) VALUES (8, {flaga}, {id})")
    End Sub

    ''' <summary>An invoice (dok_Typ 2) of the order zk, with courier DHL, a waybill, a delivery address and a card amount.</summary>
    Public Sub Faktura(f As Form1, zk As Integer)
        Dim id = zk + 100
        Dim dhl = Srodowisko.Wykonaj("SELECT sw_Id FROM sl_Wlasny WHERE sw_Nazwa='DHL'")
        Srodowisko.Wykonaj($"INSERT INTO adr_Historia VALUES ({id}, 'Odbiorca {id}', 'ul. Krótka 5', '30-001', 'Kraków')
            INSERT INTO dok__Dokument (dok_Id, dok_Typ, dok_Nr, dok_NrPelny, dok_DoDokId, dok_DataWyst, dok_WartNetto, dok_WartBrutto, dok_Waluta, dok_WalutaKurs, dok_Status, dok_StatusEx, dok_PlatnikId, dok_PlatnikAdreshId, dok_AdresDostawyAdreshId, dok_MagId, dok_KwKarta)
                VALUES ({id}, 2, {id}, 'FS {id}/MAG/2026', {zk}, '{Date.Today:yyyy-MM-dd}T12:00:00', 270, 332.1, 'PLN', 1, 0, 0, {zk}, {zk}, {id}, 1, 332.1)
            INSERT INTO pw_Dane (pwd_TypObiektu, pwd_IdObiektu, {Kolumna(f.konf.VInt5)}, {Kolumna(f.konf.VInt6)}) VALUES (-2, {id}, {dhl}, 'LP{id}')
            INSERT INTO dok_Pozycja (ob_Id, ob_Znak, ob_TowId, ob_TowRodzaj, ob_Rabat, ob_Ilosc, ob_Jm, ob_VatProc, ob_CenaNetto, ob_CenaBrutto, ob_CenaMag, ob_CenaWaluta, ob_WartMag, ob_DokHanId, ob_DokHanLp)
                VALUES ({id}, 1, {zk}, 1, 10, 3, 'szt.', 23, 100, 123, 0, 100, 0, {id}, 1)
            UPDATE dok__Dokument SET dok_Status=8 WHERE dok_Id={zk}")
    End Sub

    ''' <summary>The notice status field of an order.</summary>
    Public Function StatusWysylki(f As Form1, zk As Integer) As Integer
        Return CInt(Srodowisko.Wykonaj($"SELECT {Kolumna(f.konf.VInt3)} FROM pw_Dane WHERE pwd_TypObiektu=-8 AND pwd_IdObiektu={zk}"))
    End Function
End Module
