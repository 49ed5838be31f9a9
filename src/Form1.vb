' Sends e-mail notices to the customers of orders at three stages (order accepted, ready for
' dispatch, goods issued) and shows the waiting orders and the send log in two grids. Form1_Start
' connects and logs in, checks version and licence, creates the two helper tables and loads the
' field catalogues through Init_Form. It then either runs the stages unattended (/ZK, /FS
' arguments) and ends, or leaves the window open. WysylkaPowiadomien takes the order list from
' SQL_CoDoWysylki and calls WysylkaPotwierdzenia for each order, which fills a template from konf
' and konf2, sends it, moves the order's status field on and writes a row to
' ralsaza_LogWysylkiEmail. Every query takes its column names from PodajNazwePola, so Init_Form
' and the loading of konf must both come before any query is built.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text
Imports Wspolne_RALSAZA
Imports GT_StrukturyPodstawoweGT

Public Class Form1

    '***************************** Konfigurcja produktów ************************************************************
    Public Const Reg_Proj As String = "Potwierdzanie Zamówień GT" 'Nazwa Programu do Rejestru TRSADM  i tytuły okien
    ''' <summary>
    ''' Used as the name of the subfolder of the local configuration directory, and passed with
    ''' Reg_Proj to the database-settings and login forms.
    ''' </summary>
    Public Const Reg_Proj_XML As String = "PotwierdzanieZamowien"
    Public Const Reg_Proj_Wersja As String = "1.09 18.04.2021"
    ''' <summary>
    ''' Selectors for PodajNazwePola; each member picks the field array to search and the konf
    ''' setting that holds the chosen field id: KontrahentEmail uses KhPolaWlasne and VInt2,
    ''' ZamowienieStatus and ZamowienieEmail use ZamPolaWlasne with VInt3 and VInt4, FSWysylka and
    ''' FSNumerListu use FSPolaWlasne with VInt5 and VInt6, SymbolTowaru uses TwPolaWlasne and
    ''' VInt9.
    ''' </summary>
    Public Enum IdPolaEnum As Integer
        KontrahentEmail = 2
        ZamowienieStatus = 3
        ZamowienieEmail = 4
        FSWysylka = 5
        FSNumerListu = 6
        SymbolTowaru = 9
    End Enum
    ''' <summary>
    ''' pwp_Typ values of the custom fields that the settings window accepts: Tekst for the built-in
    ''' fields, Opisowa for a text field, nCałkowita for a dictionary id (joined to sl_Wlasny) and
    ''' NId for an id from an SQL list.
    ''' </summary>
    Public Enum enumPolaWlTyp As Integer
        Tekst = 0
        Opisowa = 1
        nCałkowita = 5
        NId = 8
    End Enum


    ''' <summary>
    ''' Passed to the licence object, to both Konfiguracja_RALSAZA rows and to the demo check, so
    ''' stored settings and licence data are all read under this number.
    ''' </summary>
    Public Shared ProgramNumer As Byte = 38 'Numer programu w rejestrze
    Public LicInfo As New RALSAZALicense(ProgramNumer, MinWersjaUprawenien) 'Ustawienia licencji do pobrania
    ''' <summary>Szczegóły wersji z pliku licencji do Versji programu</summary>
    Public Shared WersjaUprawenien As Integer = 100
    Public Shared MinWersjaUprawenien As Integer = 100  'ostatnia wersja bez uprawnien
    ''' <summary>
    ''' Set True in Form1_Start when SprawdzNip fails for the connected database and okNip, then
    ''' handed with licNazwa and demodata to the demo-period check.
    ''' </summary>
    Public Shared demo As Boolean = False
    Public Shared licNazwa As String = "Wersja DEMO"
    Public Shared okNip As String = "111-111-11-11"
    Public Shared Licencja_Numer As Integer = 0
    Public Shared SerwisInsert As Boolean = False
    Public Shared Login_Serwis As String = ""
    Public Shared demodata As DateTime = CDate("2039/12/31") 'data do wstawienia gdy zaczyna się kontrola demo
    Public Shared Liczba_Stanowisk As Integer = 0 'Liczba Uzytkownikow pod tym serwerem
    Public Shared Data_Waznosci_Hasla As DateTime
    Public Shared Haslo_Serwis As String
    Public Shared Master_Haslo_Serwis As String

    '****************************************************************************************************************
    Public DTFlagiZam As New DataTable
    ''' <summary>
    ''' Categories filled by Init_Form; SQL_CoDoWysylki uses the category in konf.VInt8 only if its
    ''' id is found here.
    ''' </summary>
    Public DtKategorie As New DataTable
    ''' <summary>
    ''' Grid sources: reload_log refills DTLog and reload_ZK refills DTZam, and each is emptied when
    ''' its query fails.
    ''' </summary>
    Public DTLog As New DataTable
    Public DTZam As New DataTable
    ''' <summary>
    ''' Chooses the path in Form1_Start: Logowanie on the first start from Form1_Load, and
    ''' ZmianaBazy once the menu item has set it; it is not set back, so each later run of
    ''' Form1_Start takes the database-change path.
    ''' </summary>
    Public TrybStartu As fm_konfiguracja_bazy.RodzajUzyciaEnum = fm_konfiguracja_bazy.RodzajUzyciaEnum.Logowanie
    ''' <summary>
    ''' Set from the /ZK and /FS arguments in Form1_Start. While either is True no login window or
    ''' message boxes for send errors are shown, errors go to the log and the error mail, and the
    ''' process ends after sending. /ZK covers the acceptance and readiness stages, /FS adds the
    ''' goods-issued stage.
    ''' </summary>
    Public SynchAutomatZK As Boolean = False
    Public SynchAutomatALL As Boolean = False
    Public strSQLMagazyn As String
    ''' <summary>
    ''' Monthly log file in xml_konfig_dir, set in Form1_Start; zapisz_log appends to it and
    ''' WyslijLogEmail reads it back.
    ''' </summary>
    Public log_file As String = ""

    Public xml_konfig_dir As String = "" '------> katalog lokalny dla konfiguracji programu "LocalApplicationData\GET IT\NazwaProg_XML"
    ''' <summary>
    ''' Connection state shared by every query in this class; Form1_Start fills it from the database
    ''' form and the login window, and a database change clears its user, warehouse and till ids.
    ''' </summary>
    Public Myconn As New StructBazaSQL_NonCOM
    Friend WersjaDoPisania = False 'False tylko do odczytu , True - czy można unowocześniać program 
    ''' <summary>
    ''' Two settings rows of this program, row 0 and row 1, loaded in Form1_Start after Init_Form.
    ''' konf holds the SMTP data (VStr1 error-mail recipient, VStr2 sender, VStr3 login, VStr4
    ''' encoded password, VStr5 server, VInt1 port), the bodies VStrL8 to VStrL10 for stages 2 to 4,
    ''' the switches VBool1 to VBool5 and the field ids; konf2 holds the three subjects, the start
    ''' date, the repeat prefix and the warehouse list.
    ''' </summary>
    Friend konf As Konfiguracja_RALSAZA
    Friend konf2 As Konfiguracja_RALSAZA

    ''' <summary>
    ''' Field catalogues rebuilt by Init_Form, each entry pairing a display name, an SQL column, an
    ''' id and a type; PodajNazwePola searches them by the ids kept in konf, and Friend makes them
    ''' readable by the project's other forms.
    ''' </summary>
    Friend KhPolaWlasne(-1) As PolaWlasne
    Friend ZamPolaWlasne(-1) As PolaWlasne
    Friend FSPolaWlasne(-1) As PolaWlasne
    Friend TwPolaWlasne(-1) As PolaWlasne

    ''' <summary>
    ''' False until Form1_Start has finished setup; the refresh link and both combo handlers return
    ''' at once while it is False, so the SelectedIndex changes made during start-up do not run
    ''' queries before the fields and settings exist.
    ''' </summary>
    Friend PrgInit As Boolean = False
    ''' <summary>
    ''' Date range for the log grid; Form1_Start binds it to lk_Okres with the last 30 days and
    ''' attaches reload_log to its date-change event.
    ''' </summary>
    Public WybranyOkres As New GT_WyborDaty
    ''' <summary>
    ''' Process name compared by IloscProcesowProgramu; starts as Reg_Proj_XML and is replaced in
    ''' Form1_Load by the running executable's file name without extension.
    ''' </summary>
    Public StartowyExe As String = Reg_Proj_XML
    ''' <summary>
    ''' Set by bt_przerwij_wysylke and polled by WysylkaPowiadomien after each order; it is reset
    ''' before each loop, and the poll happens only in window mode, where Application.DoEvents lets
    ''' the click through.
    ''' </summary>
    Public PrzerwijWysylke As Boolean = False
    ''' <summary>
    ''' Returns False when something needed for sending is missing: error-mail recipient, sender,
    ''' login, password and server, the stage-2 subject, the repeat prefix, the warehouse list, and
    ''' the stage-3 and stage-4 body and subject only when that stage is on (VBool1, VBool2). It
    ''' also requires a port of at least 1, a flag or a category when stage 3 is on, a start date
    ''' that parses, and field ids in VInt2 to VInt6 and VInt9 not below -65000.
    ''' </summary>
    Private Function CzyKonfiguracjaOK() As Boolean
        Dim wynik As Boolean = True
        Dim dt As DateTime
        If String.IsNullOrEmpty(konf.VStr1) Or String.IsNullOrEmpty(konf2.VStr1) Or
            String.IsNullOrEmpty(konf2.VStr5) Or
            String.IsNullOrEmpty(konf.VStr2) Or
            String.IsNullOrEmpty(konf.VStr3) Or
            String.IsNullOrEmpty(konf.VStr4) Or
            String.IsNullOrEmpty(konf.VStr5) Or
            String.IsNullOrEmpty(konf2.VStrL8) Or
            (konf.VBool1 AndAlso (String.IsNullOrEmpty(konf.VStrL9) Or String.IsNullOrEmpty(konf2.VStr2))) Or
            (konf.VBool2 AndAlso (String.IsNullOrEmpty(konf.VStrL10) Or String.IsNullOrEmpty(konf2.VStr3))) Or
            konf.VInt1 < 1 Or
            (konf.VBool1 And (konf.VInt7 < 1) And (konf.VInt8 < 1)) Or
            (Not DateTime.TryParse(konf2.VStr4, dt)) Or
            konf.VInt2 < -65000 Or
            konf.VInt3 < -65000 Or
            konf.VInt4 < -65000 Or
            konf.VInt5 < -65000 Or
            konf.VInt6 < -65000 Or
            konf.VInt9 < -65000 Then wynik = False
        Return wynik
    End Function
    Private Sub OProgramieToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OprogramieToolStripMenuItem.Click
        Dim f As New fm_about
        f.init()
        f.Close()
        f.Dispose()
    End Sub

    Private Sub KonfiguracjaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KonfiguracjaToolStripMenuItem.Click
        Dim f As New fm_konfiguracja()
        f.ShowDialog(Me)
        f.Close()
        f.Dispose()
    End Sub

    ''' <summary>
    ''' End after Close stops the process at once instead of waiting for the form's remaining
    ''' events.
    ''' </summary>
    Private Sub WyjścieToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WyjścieToolStripMenuItem.Click
        Me.Close()
        End
    End Sub
    ''' <summary>
    ''' The executable name comes from the first command-line element; any failure keeps the default
    ''' StartowyExe. KeyPreview lets Form1_KeyDown see F5 before the focused control does.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            If Environment.GetCommandLineArgs.Length > 0 Then
                StartowyExe = Path.GetFileNameWithoutExtension(Environment.GetCommandLineArgs(0))
            End If
        Catch ex As Exception
        End Try
        Me.KeyPreview = True
        Form1_Start()
    End Sub
    ''' <summary>
    ''' F5 acts like the refresh link; SuppressKeyPress stops the key from also reaching the focused
    ''' control.
    ''' </summary>
    Private Sub Form1_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F5 Then
            e.SuppressKeyPress = True
            lb_odswiez_LinkClicked(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Scans every row without stopping, so with duplicate ids the last row's text wins; an unknown
    ''' id gives an empty string.
    ''' </summary>
    Private Function PodajNazweFlagi(id As Integer) As String
        Dim RetNazwa As String = ""
        For Each row As DataRow In DTFlagiZam.Rows
            If row("flg_id") = id Then RetNazwa = row("flg_Text")
        Next
        Return RetNazwa
    End Function

    ''' <summary>
    ''' Starts from an entry with empty PoleSQL and IDPola -65535, then copies the entry of the
    ''' chosen array whose id equals the configured konf value; the loop does not stop, so the last
    ''' match wins, and with no match the empty PoleSQL is returned. Example: SymbolTowaru with the
    ''' default VInt9 of -1 finds TwPolaWlasne(0) and gives tw_symbol.
    ''' </summary>
    Private Function PodajNazwePola(RodzajPola As IdPolaEnum) As PolaWlasne
        Dim WybranePole As New PolaWlasne(-19999999, "", "", 0, "", True)
        WybranePole.NazwaPola = ""
        WybranePole.IDPola = -65535
        WybranePole.TypPola = -1
        WybranePole.PoleSQL = ""
        Select Case RodzajPola
            Case IdPolaEnum.FSNumerListu
                For i = 0 To FSPolaWlasne.Length - 1
                    If FSPolaWlasne(i).IDPola = konf.VInt6 Then
                        WybranePole.PoleSQL = FSPolaWlasne(i).PoleSQL
                        WybranePole.IDPola = FSPolaWlasne(i).IDPola
                        WybranePole.TypPola = FSPolaWlasne(i).TypPola
                        WybranePole.NazwaPola = FSPolaWlasne(i).NazwaPola
                    End If
                Next
            Case IdPolaEnum.FSWysylka
                For i = 0 To FSPolaWlasne.Length - 1
                    If FSPolaWlasne(i).IDPola = konf.VInt5 Then
                        WybranePole.PoleSQL = FSPolaWlasne(i).PoleSQL
                        WybranePole.IDPola = FSPolaWlasne(i).IDPola
                        WybranePole.TypPola = FSPolaWlasne(i).TypPola
                        WybranePole.NazwaPola = FSPolaWlasne(i).NazwaPola
                    End If
                Next
            Case IdPolaEnum.KontrahentEmail
                For i = 0 To KhPolaWlasne.Length - 1
                    If KhPolaWlasne(i).IDPola = konf.VInt2 Then
                        WybranePole.PoleSQL = KhPolaWlasne(i).PoleSQL
                        WybranePole.IDPola = KhPolaWlasne(i).IDPola
                        WybranePole.TypPola = KhPolaWlasne(i).TypPola
                        WybranePole.NazwaPola = KhPolaWlasne(i).NazwaPola
                    End If
                Next
            Case IdPolaEnum.SymbolTowaru
                For i = 0 To TwPolaWlasne.Length - 1
                    If TwPolaWlasne(i).IDPola = konf.VInt9 Then
                        WybranePole.PoleSQL = TwPolaWlasne(i).PoleSQL
                        WybranePole.IDPola = TwPolaWlasne(i).IDPola
                        WybranePole.TypPola = TwPolaWlasne(i).TypPola
                        WybranePole.NazwaPola = TwPolaWlasne(i).NazwaPola
                    End If
                Next
            Case IdPolaEnum.ZamowienieEmail
                For i = 0 To ZamPolaWlasne.Length - 1
                    If ZamPolaWlasne(i).IDPola = konf.VInt4 Then
                        WybranePole.PoleSQL = ZamPolaWlasne(i).PoleSQL
                        WybranePole.IDPola = ZamPolaWlasne(i).IDPola
                        WybranePole.TypPola = ZamPolaWlasne(i).TypPola
                        WybranePole.NazwaPola = ZamPolaWlasne(i).NazwaPola
                    End If
                Next
            Case IdPolaEnum.ZamowienieStatus
                For i = 0 To ZamPolaWlasne.Length - 1
                    If ZamPolaWlasne(i).IDPola = konf.VInt3 Then
                        WybranePole.PoleSQL = ZamPolaWlasne(i).PoleSQL
                        WybranePole.IDPola = ZamPolaWlasne(i).IDPola
                        WybranePole.TypPola = ZamPolaWlasne(i).TypPola
                        WybranePole.NazwaPola = ZamPolaWlasne(i).NazwaPola
                    End If
                Next
        End Select
        Return WybranePole
    End Function

    ''' <summary>
    ''' Counts running processes whose trimmed, upper-cased name equals StartowyExe in upper case.
    ''' The current process counts too, so 1 means this copy alone, and any result above 1 stops
    ''' sending in the buttons and in the unattended run.
    ''' </summary>
    Private Function IloscProcesowProgramu() As Integer
        Dim Licznik As Integer = 0
        Dim Procesy As Process() = Process.GetProcesses()
        For i As Integer = 0 To Procesy.Length - 1
            If String.Compare(Procesy(i).ProcessName.Trim.ToUpper, StartowyExe.ToUpper) = 0 Then
                Licznik += 1
            End If
        Next

        Return Licznik
    End Function

#Region " Init "

    ''' <summary>
    ''' Rebuilds the four field catalogues and reloads the flag and category lists. Steps chain
    ''' through _res: after a failed step the later blocks are skipped (the three fixed product
    ''' entries are still added), and the result tells Form1_Start and ZalozPolaWlasne whether
    ''' everything loaded. Errors are logged, and shown in a box only in window mode, except the
    ''' missing contractor parameter row, which is always shown.
    ''' </summary>
    Private Function Init_Form() As Boolean
        Dim _res As Boolean = True
        Dim _DtKhKonfig As New DataTable
        Dim _DtTwKonfig As New DataTable
        Dim _DtPwKh As New DataTable
        Dim _DtPwZam As New DataTable
        Dim _DtPwFS As New DataTable

        ' Each array is emptied before refilling, so repeated calls (ZalozPolaWlasne calls this
        ' after every field it creates) never keep entries from an earlier load.
        ReDim KhPolaWlasne(-1)
        '*********************** POBIERAM PARAMETRY KONFIGURACJI KONTRAHENTA ***************************
        If _res Then
            ' The running _res is passed in and replaced by the result, so a failure here carries
            ' into the later queries that receive it.
            _res = sql_Select(Myconn.SqlConn, _res, _DtKhKonfig, "SELECT khp_Nazwa1, khp_Nazwa2, khp_Nazwa3, khp_Nazwa4, khp_Nazwa5, khp_Nazwa6, " & _
                                    "khp_Nazwa7, khp_Nazwa8 from kh_parametrG")
            If Not _res Then
                If Not SynchAutomatALL AndAlso Not SynchAutomatZK Then blad("Błąd odczytu danych pól własnych kontrahentów")
                zapisz_log("Błąd odczytu danych pól własnych kontrahentów", False)
            End If
            ' A successful read that returns no parameter row is treated as an error, because the
            ' names of the eight built-in fields come from that row.
            If _res AndAlso _DtKhKonfig.Rows.Count > 0 Then
                For i = 1 To 8 '--- PObranie definicji Pól _własnych 1-8
                    ' Built-in contractor fields take indices 0 to 7 with ids -1 to -8 and columns
                    ' kh_Pole1 to kh_Pole8; a negative id makes the order queries join
                    ' kh__Kontrahent rather than pw_Dane for the contractor e-mail.
                    ReDim Preserve KhPolaWlasne(i - 1)
                    KhPolaWlasne(i - 1) = New PolaWlasne(-19999999, "", "", 0, "", True)
                    ' Name example: with khp_Nazwa3 set to 'Region' the entry reads 'Pole Własne
                    ' 3: Region'; a NULL or blank name leaves just 'Pole Własne 3'.
                    KhPolaWlasne(i - 1).NazwaPola = ("Pole Własne " & i.ToString) + IIf(IsDBNull(_DtKhKonfig.Rows(0)("khp_Nazwa" + i.ToString)), "", IIf(_DtKhKonfig.Rows(0)("khp_Nazwa" + i.ToString).ToString.Trim.Length > 0, (": " + _DtKhKonfig.Rows(0)("khp_Nazwa" + i.ToString)), ""))
                    KhPolaWlasne(i - 1).PoleSQL = "kh_Pole" + i.ToString
                    KhPolaWlasne(i - 1).IDPola = -i
                    KhPolaWlasne(i - 1).TypPola = enumPolaWlTyp.Tekst
                Next
            Else
                blad("Błąd ustawienia odczytu danych pól własnych kontrahentów.")
                _res = False
            End If

            '******************* POBIERZ DEFINICJE POL WLASNYCH ROZSZERZONYCH KONTRAHENTOW *******************************
            _res = sql_Select(Myconn.SqlConn, _res, _DtPwKh, "SELECT pwp_Id, pwp_Nazwa, pwp_Pole, pwp_Typ FROM dbo.pw_Pole WHERE pwp_TypObiektu=-12 ORDER BY pwp_Pole")
            If Not _res Then
                If Not SynchAutomatALL AndAlso Not SynchAutomatZK Then blad("Błąd odczytu danych pól własnych rozszerzonych towarów")
                zapisz_log("Błąd odczytu danych pól własnych rozszerzonych towarów", False)
            End If
            If _res AndAlso _DtPwKh.Rows.Count > 0 Then
                For i = 0 To _DtPwKh.Rows.Count - 1
                    ReDim Preserve KhPolaWlasne(8 + i)
                    KhPolaWlasne(8 + i) = New PolaWlasne(-19999999, "", "", 0, "", True)
                    KhPolaWlasne(8 + i).NazwaPola = "Pole Rozszerzone: " + _DtPwKh.Rows(i)("pwp_Nazwa")
                    KhPolaWlasne(8 + i).PoleSQL = _DtPwKh.Rows(i)("pwp_Pole")
                    KhPolaWlasne(8 + i).IDPola = _DtPwKh.Rows(i)("pwp_Id")
                    KhPolaWlasne(8 + i).TypPola = _DtPwKh.Rows(i)("pwp_Typ")
                Next
            End If
        End If
        '************************** POBIERZ DEFINICJE POL WLASNYCH ROZSZERZONYCH ZK *******************************
        ReDim ZamPolaWlasne(-1)
        If _res Then
            ' Extended fields of type -8 make up the whole ZamPolaWlasne array; the order status
            ' and order e-mail fields chosen in VInt3 and VInt4 must be among them, as every query
            ' reads both from pw_Dane of type -8.
            _res = sql_Select(Myconn.SqlConn, _res, _DtPwZam, "SELECT pwp_Id, pwp_Nazwa, pwp_Pole, pwp_Typ FROM dbo.pw_Pole WHERE pwp_TypObiektu=-8 ORDER BY pwp_Pole")
            If Not _res Then
                If Not SynchAutomatALL AndAlso Not SynchAutomatZK Then blad("Błąd odczytu danych pól własnych rozszerzonych ZK")
                zapisz_log("Błąd odczytu danych pól własnych rozszerzonych ZK", False)
            End If
            If _res AndAlso _DtPwZam.Rows.Count > 0 Then
                For i = 0 To _DtPwZam.Rows.Count - 1
                    ReDim Preserve ZamPolaWlasne(i)
                    ZamPolaWlasne(i) = New PolaWlasne(-19999999, "", "", 0, "", True)
                    ZamPolaWlasne(i).NazwaPola = "Pole Rozszerzone: " + _DtPwZam.Rows(i)("pwp_Nazwa")
                    ZamPolaWlasne(i).PoleSQL = _DtPwZam.Rows(i)("pwp_Pole")
                    ZamPolaWlasne(i).IDPola = _DtPwZam.Rows(i)("pwp_Id")
                    ZamPolaWlasne(i).TypPola = _DtPwZam.Rows(i)("pwp_Typ")
                Next
            End If
        End If
        '************************** POBIERZ DEFINICJE POL WLASNYCH ROZSZERZONYCH FS *******************************
        ReDim FSPolaWlasne(-1)
        If _res Then
            ' FSPolaWlasne holds only the type -2 fields; the dispatch and waybill fields in VInt5
            ' and VInt6 are looked up here, which is why ZalozPolaWlasne stores the id of the -2
            ' copy of the dispatch field.
            _res = sql_Select(Myconn.SqlConn, _res, _DtPwFS, "SELECT pwp_Id, pwp_Nazwa, pwp_Pole, pwp_Typ FROM dbo.pw_Pole WHERE pwp_TypObiektu=-2 ORDER BY pwp_Pole")
            If Not _res Then
                If Not SynchAutomatALL AndAlso Not SynchAutomatZK Then blad("Błąd odczytu danych pól własnych rozszerzonych FS")
                zapisz_log("Błąd odczytu danych pól własnych rozszerzonych FS", False)
            End If
            If _res AndAlso _DtPwFS.Rows.Count > 0 Then
                For i = 0 To _DtPwFS.Rows.Count - 1
                    ReDim Preserve FSPolaWlasne(i)
                    FSPolaWlasne(i) = New PolaWlasne(-19999999, "", "", 0, "", True)
                    FSPolaWlasne(i).NazwaPola = "Pole Rozszerzone: " + _DtPwFS.Rows(i)("pwp_Nazwa")
                    FSPolaWlasne(i).PoleSQL = _DtPwFS.Rows(i)("pwp_Pole")
                    FSPolaWlasne(i).IDPola = _DtPwFS.Rows(i)("pwp_Id")
                    FSPolaWlasne(i).TypPola = _DtPwFS.Rows(i)("pwp_Typ")
                Next
            End If
        End If


        '************************ POBIERAM PODSTAWOWE INFORMACJE O PARAMETRACH TOWARÓW
        ReDim TwPolaWlasne(-1)
        ' The product list starts with three fixed columns with ids -1 to -3. Built-in fields
        ' follow at indices 3 to 10 with ids -4 to -11 (-(i + 3), so i = 1 gives -4), and
        ' extended fields start at index 11.
        ReDim Preserve TwPolaWlasne(2)
        TwPolaWlasne(0) = New PolaWlasne(-19999999, "", "", 0, "", True)
        TwPolaWlasne(1) = New PolaWlasne(-19999999, "", "", 0, "", True)
        TwPolaWlasne(2) = New PolaWlasne(-19999999, "", "", 0, "", True)
        TwPolaWlasne(0).NazwaPola = "Symbol towaru"
        TwPolaWlasne(0).PoleSQL = "tw_symbol"
        TwPolaWlasne(0).IDPola = -1
        TwPolaWlasne(0).TypPola = enumPolaWlTyp.Tekst
        TwPolaWlasne(1).NazwaPola = "Symbol dostwcy towaru"
        TwPolaWlasne(1).PoleSQL = "tw_DostSymbol"
        TwPolaWlasne(1).IDPola = -2
        TwPolaWlasne(1).TypPola = enumPolaWlTyp.Tekst
        TwPolaWlasne(2).NazwaPola = "Podstawowy Kod kreskowy (EAN)"
        TwPolaWlasne(2).PoleSQL = "tw_PodstKodKresk"
        TwPolaWlasne(2).IDPola = -3
        TwPolaWlasne(2).TypPola = enumPolaWlTyp.Tekst

        If _res Then
            ' The product parameter row is read into the table used for the contractor row; a
            ' failed read or a missing row counts as a failed step.
            _res = sql_Select(Myconn.SqlConn, _res, _DtKhKonfig, "SELECT twp_Nazwa1, twp_Nazwa2, twp_Nazwa3, twp_Nazwa4, twp_Nazwa5, twp_Nazwa6, " & _
                                    "twp_Nazwa7, twp_Nazwa8 from tw_parametr")
            If Not _res OrElse _DtKhKonfig.Rows.Count = 0 Then
                If Not SynchAutomatALL AndAlso Not SynchAutomatZK Then blad("Błąd odczytu danych pól własnych towarów.")
                zapisz_log("Błąd odczytu danych pól własnych towarów.", False)
                _res = False
            Else
                For i = 1 To 8 '--- PObranie definicji Pól _własnych 1-8
                    ReDim Preserve TwPolaWlasne(i + 2)
                    TwPolaWlasne(i + 2) = New PolaWlasne(-19999999, "", "", 0, "", True)
                    TwPolaWlasne(i + 2).NazwaPola = ("Pole Własne " & i.ToString) + IIf(IsDBNull(_DtKhKonfig.Rows(0)("twp_Nazwa" + i.ToString)), "", IIf(_DtKhKonfig.Rows(0)("twp_Nazwa" + i.ToString).ToString.Trim.Length > 0, (": " + _DtKhKonfig.Rows(0)("twp_Nazwa" + i.ToString)), ""))
                    TwPolaWlasne(i + 2).PoleSQL = "tw_Pole" + i.ToString
                    TwPolaWlasne(i + 2).IDPola = -(i + 3)
                    TwPolaWlasne(i + 2).TypPola = enumPolaWlTyp.Tekst
                Next
            End If

            'wybieram i sortuje pola do select
            _res = sql_Select(Myconn.SqlConn, _res, _DtTwKonfig, "SELECT pwp_Id, pwp_Nazwa, pwp_Pole, pwp_Typ FROM dbo.pw_Pole WHERE pwp_TypObiektu=-14 ORDER BY pwp_Pole")
            If Not _res Then
                If Not SynchAutomatALL AndAlso Not SynchAutomatZK Then blad("Błąd odczytu danych pól własnych rozszerzonych towarów.")
                zapisz_log("Błąd odczytu danych pól własnych rozszerzonych towarów", False)
            End If
            If _res AndAlso _DtTwKonfig.Rows.Count > 0 Then
                For i = 0 To _DtTwKonfig.Rows.Count - 1
                    ReDim Preserve TwPolaWlasne(11 + i)
                    TwPolaWlasne(11 + i) = New PolaWlasne(-19999999, "", "", 0, "", True)
                    TwPolaWlasne(11 + i).NazwaPola = "Pole Rozszerzone: " + _DtTwKonfig.Rows(i)("pwp_Nazwa")
                    TwPolaWlasne(11 + i).PoleSQL = _DtTwKonfig.Rows(i)("pwp_Pole")
                    TwPolaWlasne(11 + i).IDPola = _DtTwKonfig.Rows(i)("pwp_Id")
                    TwPolaWlasne(11 + i).TypPola = _DtTwKonfig.Rows(i)("pwp_Typ")
                Next
            End If
        End If
        If _res Then
            ' These two lists are read with True rather than _res, but only after all catalogues
            ' loaded; SQL_CoDoWysylki checks the configured flag and category against them.
            _res = sql_Select(Myconn.SqlConn, True, DTFlagiZam, "SELECT flg_Id, flg_Text FROM dbo.fl__Flagi WHERE flg_IdGrupy=8 ORDER BY flg_Text")
            If Not _res Then
                If Not SynchAutomatALL AndAlso Not SynchAutomatZK Then blad("Błąd odczytu flag zamówień")
                zapisz_log("Błąd odczytu flag zamówień", False)
            End If
        End If
        If _res Then
            _res = sql_Select(Myconn.SqlConn, True, DtKategorie, "SELECT kat_Id, kat_Nazwa FROM dbo.sl_Kategoria ORDER BY kat_nazwa")
            If Not _res Then
                If Not SynchAutomatALL AndAlso Not SynchAutomatZK Then blad("Błąd odczytu kategorii")
                zapisz_log("Błąd odczytu kategorii", False)
            End If
        End If
        Return _res
    End Function

#End Region
    ''' <summary>
    ''' Runs at load and again after the database-change menu item. Order: choose or confirm the
    ''' database, check the version, open the company database, check the licence, log in, load the
    ''' catalogues, load or create settings, run the demo check, create the helper tables, set up
    ''' custom fields once, then send unattended and end, or enable the window. A fatal step logs,
    ''' mails the log when unattended, and ends the process.
    ''' </summary>
    Private Sub Form1_Start()
        Dim WysylkaBezBledow As Boolean = True
        Dim FormKonfig As New fm_konfiguracja_bazy
        Dim LoginForm As GT_Login
        Dim tr As SqlClient.SqlTransaction = Nothing
        Dim DtSQL As New DataTable
        Dim sql(-1) As String
        ' Shows and repaints the window before the possibly long start so it does not stay blank
        ' meanwhile.
        Activate()
        Me.Refresh()
        Application.DoEvents()
        ' Both flags are cleared first and only the Logowanie path sets them again from the
        ' arguments, so a database change never runs unattended.
        SynchAutomatZK = False
        SynchAutomatALL = False
        Select Case TrybStartu

            Case fm_konfiguracja_bazy.RodzajUzyciaEnum.Logowanie
                PrgInit = False
                '-----------------------------config/log--------------------------------|
                xml_konfig_dir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "GET IT")
                Try
                    If Not Directory.Exists(xml_konfig_dir) Then
                        Directory.CreateDirectory(xml_konfig_dir)
                    End If
                Catch ex As Exception
                    blad("Błąd tworzenia katalogu logu: " + xml_konfig_dir, ex)
                    End
                End Try
                xml_konfig_dir = Path.Combine(xml_konfig_dir, Reg_Proj_XML)
                Try
                    If Not Directory.Exists(xml_konfig_dir) Then
                        Directory.CreateDirectory(xml_konfig_dir)
                    End If
                Catch ex As Exception
                    blad("Błąd tworzenia katalogu logu: " + xml_konfig_dir, ex)
                    End
                End Try
                ' One log file per month: month 4 gives the suffix _04_ followed by the four-digit
                ' year, so each month's entries collect in one file that WyslijLogEmail later
                ' scans.
                log_file = Path.Combine(xml_konfig_dir, "PotwierdzanieZamGT_" & Date.Now.Month.ToString("00") & "_" & Date.Now.Year.ToString("0000") & ".log")
                ' Arguments are compared case-insensitively; /ZK and /FS may be given together.
                For Each arg In Environment.GetCommandLineArgs
                    If arg.ToUpper = "/ZK" Then SynchAutomatZK = True
                    If arg.ToUpper = "/FS" Then SynchAutomatALL = True
                Next

                '--------------------------log----------------------------------------
                zapisz_log("Uruchomiono program na komputerze: " & Environment.MachineName & " w trybie : " & IIf(SynchAutomatZK Or SynchAutomatALL, "automatycznej synchronizacji: " & IIf(SynchAutomatALL, "Wszystkiego", "") & IIf(SynchAutomatZK, " Zamówień", ""), "trybie normalnego okna"), True)
                '-----------------------------------------------------------------------
                FormKonfig.XMLDirFullAccess = True
                ' The database form reads or shows the saved connection. With com_dll True the
                ' user identity is taken from its com_ properties and no dialog is shown;
                ' otherwise the dialog appears only when no database is chosen yet. fmResult False
                ' at this point ends the program.
                If Not FormKonfig.Init(Me, fm_konfiguracja_bazy.RodzajUzyciaEnum.Logowanie, Reg_Proj, Reg_Proj_XML, fm_konfiguracja_bazy.RodzajBazLoginEnum.LoginUżytkownika) Then
                    zapisz_log("Błąd uruchomienia, logowanie do bazy. Etap 1", True)
                    If SynchAutomatZK Or SynchAutomatALL Then
                        '-----------------------------------------------------------
                        WyslijLogEmail()
                    End If
                    End
                Else
                    If Not FormKonfig.com_dll Then
                        If String.IsNullOrEmpty(FormKonfig.SQLWybranaBaza) Then
                            FormKonfig.ShowDialog(Me)
                        End If
                    Else
                        Myconn.GTUserId = FormKonfig.com_GTUserID
                        Myconn.GTUserNazwiskoImie = FormKonfig.com_GTUserNazwiskoImie
                        Myconn.GTUserHaslo = FormKonfig.com_GTUserPasswd
                    End If
                    If Not FormKonfig.fmResult Then
                        zapisz_log("Błąd uruchomienia, logowanie do bazy. Etap 2", True)
                        If SynchAutomatZK Or SynchAutomatALL Then
                            '-----------------------------------------------------------
                            WyslijLogEmail()
                        End If
                        End
                    End If
                End If

            ' Database change: the form opens with the current server and credentials. On OK the
            ' stored user, warehouse and till are cleared, so the login window runs again further
            ' on; on cancel the method returns and the previous connection stays in use.
            Case Else
                zapisz_log("Wywołano zmianę bazy na komputerze: " & Environment.MachineName, True)
                FormKonfig.XMLDirFullAccess = True
                If Not FormKonfig.Init(Me, fm_konfiguracja_bazy.RodzajUzyciaEnum.ZmianaBazy, Reg_Proj, Reg_Proj_XML, fm_konfiguracja_bazy.RodzajBazLoginEnum.LoginUżytkownika,
                                       Myconn.SqlSrv, Myconn.SqlLogin, Myconn.SqlHaslo, Myconn.WinAuth, fm_konfiguracja_bazy.ZapiszWybranaBazeEnum.ZapiszWybranaBaze) Then
                    zapisz_log("Błąd uruchomienia, logowanie do bazy. Etap 1", True)
                    If SynchAutomatZK Or SynchAutomatALL Then
                        '-----------------------------------------------------------
                        WyslijLogEmail()
                    End If
                    End
                Else
                    FormKonfig.ShowDialog(Me)
                    If FormKonfig.fmResult Then
                        Myconn.GTMagazynId = -1
                        Myconn.GTUserId = -1
                        Myconn.GTUserNazwiskoImie = ""
                        Myconn.GTUserHaslo = ""
                        Myconn.GTKasaId = -1
                    Else
                        Exit Sub
                    End If
                End If
        End Select
        ' The chosen server data is copied into Myconn before the form is disposed; every later
        ' step works only through Myconn.
        FormKonfig.UstawSQLDaneBaza(Myconn)
        FormKonfig.Dispose()

        ' Databases whose GTWersja is below 5700 are refused; the connection is closed before the
        ' process ends.
        If Myconn.GTWersja < 5700 Then
            If Not SynchAutomatALL AndAlso Not SynchAutomatZK Then blad("Wersja GT starsza niż wymagana 1.57. Dalsza praca nie możliwa.")
            zapisz_log("Wersja GT starsza niż wymagana 1.57. Dalsza praca nie możliwa.", True)
            If SynchAutomatZK Or SynchAutomatALL Then
                '-----------------------------------------------------------
                WyslijLogEmail()
            End If
            Myconn.SqlConn.Close()
            End
        End If
        ' A failed connection to the company database ends the program; on success the company
        ' name is logged, and it later appears in the title bar and in the error-mail subjects.
        If Not UstawSQL(Myconn, Reg_Proj, Me) Then
            zapisz_log("Błąd połączenia z bazą podmiotu", True)
            If SynchAutomatZK Or SynchAutomatALL Then
                '-----------------------------------------------------------
                WyslijLogEmail()
            End If
            End
        Else
            zapisz_log("Podmiot: " + Myconn.GTNazwaPodmiotu.Trim, False)
        End If
        ' A failed licence read ends the program in every case; the error is reported only when
        ' LicencjaZaktualizowanaWymaganyRestart is False, by mail when unattended or by a message
        ' box otherwise.
        If Not LicInfo.ReadLicenseDB(Myconn.SqlConn, False) Then
            If Not LicInfo.LicencjaZaktualizowanaWymaganyRestart Then
                zapisz_log("Błąd uruchomienia. Błędne dane licencyjne.", True)
                If SynchAutomatZK Or SynchAutomatALL Then
                    '-----------------------------------------------------------
                    WyslijLogEmail()
                Else
                    blad("Błąd uruchomienia. Błędne dane licencyjne.")
                End If
            End If
            Application.DoEvents()
            End
        End If

        ' The login window appears only in window mode and only when the database form supplied no
        ' user id; a cancelled or failed login ends the program.
        If Myconn.GTUserId <= 0 And Not SynchAutomatZK And Not SynchAutomatALL Then
            LoginForm = New GT_Login
            If LoginForm.Init(Myconn.SqlConn, Reg_Proj_XML) Then
                LoginForm.ShowDialog(Me)
                If LoginForm.fmResult >= 0 Then
                    Myconn.GTUserNazwiskoImie = LoginForm.GTNazwiskoImie
                    Myconn.GTUserId = LoginForm.GTUserId
                    Myconn.GTUserHaslo = LoginForm.GTHaslo
                    Myconn.GTMagazynId = LoginForm.GTMagazynId
                    Myconn.GTKasaId = LoginForm.GTKasaId
                    zapisz_log("Zalogowano do programu jako: " + Myconn.GTUserNazwiskoImie, True)
                Else
                    zapisz_log("Błąd logowania do bazy GT", False)
                    If SynchAutomatZK Or SynchAutomatALL Then
                        '-----------------------------------------------------------
                        WyslijLogEmail()
                    End If
                    End
                End If
            Else
                zapisz_log("Błąd logowania do bazy GT", False)
                If SynchAutomatZK Or SynchAutomatALL Then
                    '-----------------------------------------------------------
                    WyslijLogEmail()
                End If
                End
            End If
        End If
        ' Catalogues load here, before konf exists; PodajNazwePola needs both, and the first query
        ' built with it comes only after the settings are loaded.
        If Not Init_Form() Then
            zapisz_log("Nie udała się inicjalizacja programu", True)
            If SynchAutomatZK Or SynchAutomatALL Then
                '-----------------------------------------------------------
                WyslijLogEmail()
            End If
            End
        End If
        ' Settings row 0. When DefaultData reports a new row, the three templates and switches
        ' below are set and saved once. Tokens in braces such as {ZKNR}, {ZKPOZ} and {FSPOZ} are
        ' replaced by WysylkaPotwierdzenia, and the HTML tags stay as written because the body is
        ' wrapped in an HTML page.
        konf = New Konfiguracja_RALSAZA(Myconn.SqlConn, 0, ProgramNumer)
        If konf.DefaultData Then 'Domyślne wartości konfiguracji
            konf.VStrL8 = "Informujemy, że Państwa zamówienie <b>{ZKNRK}</b>" & vbNewLine
            konf.VStrL8 += "Dla firmy: {ZKFIRMA}" & vbNewLine
            konf.VStrL8 += "Zostało przyjęte do realizacji pod numerem <b>{ZKNR}</b> w dniu {DTZK} z oczekiwanym terminem realizacji {DTZKR}" & vbNewLine
            konf.VStrL8 += "Zamówienie na kwotę netto: {ZKNETTO} brutto: {ZKBRUTTO} {ZKWALUTA}" & vbNewLine & vbNewLine
            konf.VStrL8 += "O postępach w realizacji będziemy zawiadamiać w kolejnych mailach." & vbNewLine
            konf.VStrL8 += vbNewLine & "Dział Sprzedaży" & vbNewLine & vbNewLine + "{ZKPOZ}"
            konf.VStrL9 = "Informujemy, że Państwa zamówienie <b>{ZKNRK}</b>, nasz numer: <b>{ZKNR}</b> z dnia {DTZK}" & vbNewLine
            konf.VStrL9 += "Dla firmy: {ZKFIRMA}" & vbNewLine
            konf.VStrL9 += "Zostało już skompletowane i oczekuje na transport." & vbNewLine
            konf.VStrL9 += vbNewLine & "Dział Sprzedaży" & vbNewLine & vbNewLine + "{ZKPOZ}"
            konf.VStrL10 = "Informujemy, że do Państwa zamówienia <b>{ZKNRK}</b>, nasz numer: <b>{ZKNR}</b> z dnia {DTZK}" & vbNewLine
            konf.VStrL10 += "Dla firmy: {ZKFIRMA}" & vbNewLine
            konf.VStrL10 += "Została wygenerowana faktura/WZ <b>{FSNR}</b>, na rzecz firmy {FSFIRMA}" & vbNewLine
            konf.VStrL10 += "Towar został przekazany do wysyłki przez: {FSWYS}. Dostawa powinna nastąpić w ciągu najbliższych dwóch dni roboczych." & vbNewLine
            konf.VStrL10 += "Kwota pobrania przy odbiorze przesyłki wyniesie: {FSPOBRANIEKARTA}." & vbNewLine
            konf.VStrL10 += "Numer listu przewozowego otrzymacie Państwo w mailu nadanym przez spedytora. W razie jego braku prosimy o kontakt z naszą firmą." & vbNewLine & vbNewLine
            konf.VStrL10 += "Dziękujemy za współpracę" & vbNewLine
            konf.VStrL10 += "Dział Sprzedaży" & vbNewLine & vbNewLine + "{FSPOZ}"
            ' Defaults: stages 3 and 4 on, custom fields not yet set up (VBool3), main contractor
            ' e-mail not used (VBool4), port 587, product symbol from tw_symbol (-1), and no flag
            ' or category. With VBool1 True and both filters 0, CzyKonfiguracjaOK reports the
            ' configuration incomplete until a flag or category is chosen.
            konf.VBool1 = True
            konf.VBool2 = True
            konf.VBool3 = False
            konf.VBool4 = False
            konf.VBool5 = False
            konf.VInt1 = 587
            konf.VInt9 = -1 'Symbol towaru
            konf.VInt7 = 0
            konf.VInt8 = 0
            konf.WriteConfig()
        End If

        ' Settings row 1: the three subjects, the start date set to today, the prefix for repeated
        ' sends, and the warehouse list, where "-1" means no warehouse filter in SQL_CoDoWysylki.
        konf2 = New Konfiguracja_RALSAZA(Myconn.SqlConn, 1, ProgramNumer)
        If konf2.DefaultData Then
            konf2.VStr1 = "Potwierdzenie przyjęcia zamówienia"
            konf2.VStr2 = "Zamówienie gotowe do wysyłki"
            konf2.VStr3 = "Zamówienie zostało przekazane do wysyłki"
            konf2.VStr4 = dt2str(Date.Today, Daty2StrEnum.Dt2StrPolska) ' Data startowa zamówień do wysyłki
            konf2.VStr5 = "KOREKTA"
            konf2.VStrL8 = "-1" 'Magazyny czyli domyślnie wszystkie
            konf2.WriteConfig()
        End If

        Me.Text = "Potwierdzanie Zamówień GT" + " - " + Myconn.GTNazwaPodmiotu
        pgtxt.Text = "Zalogowano: " + Myconn.GTUserNazwiskoImie + "  Wersja SQL " + Myconn.SqlConn.ServerVersion
        pg1.Visible = False
        ' A database failing SprawdzNip runs as demo; SprawdzWersjaDemoCzasowa then decides, with
        ' the three message texts, whether work may go on, and a False result closes the
        ' connection and ends the program.
        If Not SprawdzNip(Myconn.SqlConn, okNip) Then
            demo = True
        End If
        If Not Konfiguracja_RALSAZA.SprawdzWersjaDemoCzasowa(ProgramNumer, demo, WersjaDoPisania, WersjaUprawenien, Myconn.SqlConn, Reg_Proj, demodata, Licencja_Numer, werdem, okNip, SynchAutomatZK Or SynchAutomatALL,
                                       "<c><b>Aktywowano czasową wersję próbną programu <RegProj></b><cr>Wersja DEMO aktywna do dnia: <DemoData><cr>" &
                                       "Po minięciu okresu testowego funkcjonalność programu zostanie ograniczona do pracy z podmiotem DEMO o NIP 111-11-11-111",
                                       "<c><b>Uruchomiono wersję testową programu.</b><cr>Program będzie działał bez ograniczeń do dnia: <DemoData>",
                                       "<c><b>Uruchomiono wersję DEMO programu. Minął czas testowy.</b><cr>Program bez ograniczeń działa tylko z podmiotem DEMO o numerze NIP 111-11-11-111") Then
            Myconn.SqlConn.Close()
            zapisz_log("Błąd. Minęła wersja DMEO", True)
            If SynchAutomatZK Or SynchAutomatALL Then
                '-----------------------------------------------------------
                WyslijLogEmail()
            End If
            Application.DoEvents()
            End
        End If
        '----------------------------------------------------------------------------------------
        '---------------------------------- inicjalizacja tabel BAZY insert----------------------
        '----------------------------------------------------------------------------------------

        '------------------------ stworzenie tabeli opisu wysyłki --------------------|

        If Not sql_Select(Myconn.SqlConn, True, DtSQL, "SELECT * FROM dbo.ralsaza_OpisStatusuWysylki") OrElse DtSQL.Rows.Count < 5 Then
            ReDim sql(6)
            sql(0) = "if exists (select * from sysobjects where id = object_id('[dbo].[ralsaza_OpisStatusuWysylki]') and xtype = 'U') " & vbNewLine
            sql(0) += "  drop table [dbo].[ralsaza_OpisStatusuWysylki]"
            sql(1) = "CREATE TABLE [dbo].[ralsaza_OpisStatusuWysylki] (" & vbNewLine
            sql(1) += "  [sle_Id] [int] NOT NULL ," & vbNewLine
            sql(1) += " [sle_Opis] [varchar] (100) COLLATE Polish_CI_AS NOT NULL) ON [PRIMARY]"
            sql(2) = "INSERT INTO [dbo].[ralsaza_OpisStatusuWysylki]  (sle_Id, sle_Opis) VALUES (1,'Nie wysyłać powiadomienia')"
            sql(3) = "INSERT INTO [dbo].[ralsaza_OpisStatusuWysylki]  (sle_Id, sle_Opis) VALUES (2,'Powiadomienie o złożeniu zamówienia')"
            sql(4) = "INSERT INTO [dbo].[ralsaza_OpisStatusuWysylki]  (sle_Id, sle_Opis) VALUES (3,'Powiadomienie o zatwierdzeniu zamówienia/gotowości do realizacji')"
            sql(5) = "INSERT INTO [dbo].[ralsaza_OpisStatusuWysylki]  (sle_Id, sle_Opis) VALUES (4,'Powiadomienie o realizacji zamówienia/wydaniu towaru')"
            sql(6) = "INSERT INTO [dbo].[ralsaza_OpisStatusuWysylki]  (sle_Id, sle_Opis) VALUES (5,'Wysłano wszystkie powiadomienia')"
            ' All seven statements run in one transaction; on a failure or exception it is rolled
            ' back and the program ends, because the status field's list created later reads from
            ' this table.
            tr = Nothing
            Try
                tr = Myconn.SqlConn.BeginTransaction

                If sql_Exec(Myconn.SqlConn, True, sql, "Błąd tworzenia tabeli opisu wysyłek", tr) Then
                    tr.Commit()
                Else
                    tr.Rollback()
                    Myconn.SqlConn.Close()
                    SqlClient.SqlConnection.ClearAllPools()
                    End
                End If
            Catch ex As Exception
                If Not tr Is Nothing Then
                    Try
                        tr.Rollback()
                        Myconn.SqlConn.Close()
                        SqlClient.SqlConnection.ClearAllPools()
                    Catch ex1 As Exception
                    End Try
                End If
                End
            End Try
        End If


        '------------------------ stworzenie tabeli LOG wysyłki --------------------

        tr = Nothing
        ' The log table is created only when the sysobjects lookup succeeds and finds nothing, so
        ' existing log rows are not dropped here and the drop statement in the batch has nothing
        ' to remove.
        If sql_Select(Myconn.SqlConn, True, DtSQL, "select * from sysobjects where id = object_id('[dbo].[ralsaza_LogWysylkiEmail]') and xtype = 'U'") AndAlso _
                DtSQL.Rows.Count = 0 Then
            ReDim sql(2)
            sql(0) = "if exists (select * from sysobjects where id = object_id('[dbo].[ralsaza_LogWysylkiEmail]') and xtype = 'U') " & vbNewLine
            sql(0) += "  drop table [dbo].[ralsaza_LogWysylkiEmail]"
            sql(1) = "CREATE TABLE [dbo].[ralsaza_LogWysylkiEmail] (" & vbNewLine
            sql(1) += "[eml_Id] [int] IDENTITY (1, 1) NOT NULL ," & vbNewLine
            sql(1) += "[eml_DokId] [int] NOT NULL ," & vbNewLine
            sql(1) += "[eml_Rodzaj] [int] NOT NULL ," & vbNewLine
            sql(1) += "[eml_DateTime] [datetime] NULL ," & vbNewLine
            sql(1) += "[eml_Status] [int] NOT NULL,  -- 1 - Poprawnie, 0, -1 -- błąd" + vbNewLine
            sql(1) += "[eml_Info] [varchar] (500) COLLATE Polish_CI_AS NULL," + vbNewLine
            sql(1) += "[eml_dokNrPelny] [varchar] (100) COLLATE Polish_CI_AS NULL," + vbNewLine
            sql(1) += "[eml_dokPlatnikAdreshId] [int] NOT NULL" & vbNewLine
            sql(1) += ") ON [PRIMARY]" & vbNewLine
            ' The index covers eml_DokId, eml_Status and eml_Rodzaj, the three columns
            ' WysylkaPotwierdzenia filters on when it checks for an earlier successful send.
            sql(2) = "CREATE  INDEX [IX_ralsaza_LogWysylkiEmail] ON [dbo].[ralsaza_LogWysylkiEmail] ([eml_DokId], [eml_Status], [eml_Rodzaj])  ON [PRIMARY]"
            Try
                tr = Myconn.SqlConn.BeginTransaction

                If sql_Exec(Myconn.SqlConn, True, sql, "Błąd tworzenia tabeli opisu wysyłek", tr) Then
                    tr.Commit()
                Else
                    tr.Rollback()
                    Myconn.SqlConn.Close()
                    SqlClient.SqlConnection.ClearAllPools()
                    End
                End If
            Catch ex As Exception
                If Not tr Is Nothing Then
                    Try
                        tr.Rollback()
                        Myconn.SqlConn.Close()
                        SqlClient.SqlConnection.ClearAllPools()
                    Catch ex1 As Exception
                    End Try
                End If
                End
            End Try
        End If
        '----------------------------------Koniec Bazy -----------------------------------
        '----------------------------------------------------------------------------------------
        WybranyOkres.Init(lk_Okres, enumWyborDatyOkresy.Ostatnie30Dni)
        ' Removing before adding keeps a single reload_log subscription when Form1_Start runs
        ' again after a database change.
        RemoveHandler WybranyOkres.PoZmianieDaty, AddressOf reload_log
        AddHandler WybranyOkres.PoZmianieDaty, AddressOf reload_log

        ' VBool3 marks that the custom fields were set up. The field arrays are reloaded
        ' afterwards so PodajNazwePola finds the new fields. ZalozPolaWlasne sets VBool3 in a
        ' window run, so this block runs once.
        If Not konf.VBool3 Then
            ZalozPolaWlasne()
            If Not Init_Form() Then
                zapisz_log("Nie udała się ponowna inicjalizacja programu po założeniu pól własnych", True)
                If SynchAutomatZK Or SynchAutomatALL Then
                    '-----------------------------------------------------------
                    WyslijLogEmail()
                End If
                End
            End If
        End If
        ' Index 0 of both combos means all; reload_ZK adds 1, so index 0 asks SQL_CoDoWysylki for
        ' orders of every stage and index n for stage n + 1.
        cmb_log_Status.SelectedIndex = 0 'zawsze zaczynaj od wszystkich
        cmb_ZamowieniaCzekajace.SelectedIndex = 0 'zawsze zaczynaj od wszystkich
        If SynchAutomatZK Or SynchAutomatALL Then
            ' WysylkaBezBledow turns False only for another running copy or a failed order query;
            ' per-order errors are mailed inside WysylkaPowiadomien.
            WysylkaBezBledow = True 'Czy wysyłka przebiegła bez błędów
            'Najpierw potwierdzenia przyjęcia zamówienia
            zapisz_log("Automatyczna wysyłka potwierdzeń przyjęcia zamówienia", True)
            ' Each stage checks for another running copy just before sending, so a second copy on
            ' the same workstation blocks that stage.
            If IloscProcesowProgramu() > 1 Then
                zapisz_log("Pracuje więcej kopii programu na tym stanowisku. Wysyłka nie jest możliwa.", False)
                WysylkaBezBledow = False
            Else
                ' Stage 2 always runs; stage 3 follows only when VBool1 is on.
                If Not WysylkaPowiadomien(2, True) Then WysylkaBezBledow = False
                zapisz_log("Zakończono wysyłkę", True)
                If konf.VBool1 Then
                    zapisz_log("Automatyczna wysyłka potwierdzeń o gotowości do realizacji", True)
                    If IloscProcesowProgramu() > 1 Then
                        zapisz_log("Pracuje więcej kopii programu na tym stanowisku. Wysyłka nie jest możliwa.", False)
                        WysylkaBezBledow = False
                    Else
                        If Not WysylkaPowiadomien(3, True) Then WysylkaBezBledow = False
                    End If
                    zapisz_log("Zakończono wysyłkę", True)
                End If
            End If
            ' With /ZK alone the run ends here after closing the connection and clearing the
            ' pools; the log is mailed only when WysylkaBezBledow turned False.
            If Not SynchAutomatALL Then '------- powiadomienie o wydaniu tylko w trybie pełnej synchronizacji
                Try
                    Myconn.SqlConn.Close()
                    SqlClient.SqlConnection.ClearAllPools()
                Catch ex As Exception
                End Try
                If Not WysylkaBezBledow Then WyslijLogEmail()
                End
            End If
        End If
        ' With /FS, stage 4 runs after stages 2 and 3 when VBool2 is on, and the process then ends
        ' the same way.
        If SynchAutomatALL AndAlso konf.VBool2 Then
            zapisz_log("Automatyczna wysyłka potwierdzeń wydania towaru", True)
            WysylkaBezBledow = True
            If IloscProcesowProgramu() > 1 Then
                zapisz_log("Pracuje więcej kopii programu na tym stanowisku. Wysyłka nie jest możliwa.", False)
                WysylkaBezBledow = False
            Else
                If Not WysylkaPowiadomien(4, True) Then WysylkaBezBledow = False
            End If
            zapisz_log("Zakończono wysyłkę", True)
            Try
                Myconn.SqlConn.Close()
                SqlClient.SqlConnection.ClearAllPools()
            Catch ex As Exception

            End Try
            If Not WysylkaBezBledow Then WyslijLogEmail()
            End
        End If

        ' From here the window is live and the refresh and combo handlers load data. An incomplete
        ' configuration is only reported; lb_odswiez_LinkClicked then reports it again and loads
        ' nothing.
        PrgInit = True

        If CzyKonfiguracjaOK() = False Then
            blad("Program nie został skonfigurowany. Bez poprawnej konfiguracji nie może działać prawidłowo.")
        End If
        lb_odswiez_LinkClicked(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Appends one line in code page 1250, prefixed with the short date and time when DodajDate is
    ''' True; write errors are swallowed so logging cannot stop a run. Only dated lines can later be
    ''' picked up by WyslijLogEmail.
    ''' </summary>
    Friend Sub zapisz_log(ByVal opis As String, Optional ByVal DodajDate As Boolean = False)
        Try
            Dim SW As New System.IO.StreamWriter(log_file, True, System.Text.Encoding.GetEncoding(1250))
            SW.WriteLine(IIf(DodajDate, Date.Today.ToShortDateString & " ", "") + IIf(DodajDate, Date.Now.ToShortTimeString & " ", "") + opis)
            SW.Close()
            SW.Dispose()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Sends Wiadomosc to the error-mail recipient konf.VStr1 with the configured sender, login,
    ''' decoded password, server and port under a fixed subject naming the company; a send error is
    ''' shown only in window mode.
    ''' </summary>
    Public Sub WyslijInfoEmail(ByVal Temat As String, ByVal Wiadomosc As String)
        Dim StrBlad As String

        StrBlad = SendEmail(konf.VStr2, konf.VStr1, konf.VStr3, PassDeCode(konf.VStr4), konf.VStr5,
                            "Błąd w wysyłce Potwierdzeń Zamówień GT. Firma: " + Myconn.GTNazwaPodmiotu, Wiadomosc, konf.VInt1, Nothing, False, konf.VBool5, "", "", "", False, False, "")
        If Not (SynchAutomatZK Or SynchAutomatALL) And StrBlad.Length > 0 Then blad("Bład wysyłki emaila z logiem błędów: " + StrBlad)
    End Sub

    ''' <summary>
    ''' Reads the whole log and gathers the lines that contain today's short date and, in lower
    ''' case, 'błąd', so 'BŁĄD' lines match too. Only lines written with DodajDate carry the date,
    ''' so undated per-order lines are not gathered; those reach the recipient through
    ''' WyslijInfoEmail. Nothing is sent when no line matched.
    ''' </summary>
    Public Sub WyslijLogEmail()
        Dim strBlad As String = ""
        Dim str As String = "", StrBlad2 As String
        ' Read with the same code page as zapisz_log writes, so the Polish letters in 'błąd'
        ' compare correctly.
        Dim log_file_err As New StreamReader(log_file, System.Text.Encoding.GetEncoding(1250))
        While Not log_file_err.EndOfStream
            str = log_file_err.ReadLine()
            If str.Contains(Date.Today.ToShortDateString) And str.ToLower.Contains("błąd") Then
                strBlad = strBlad + str + vbCrLf
            End If
        End While
        log_file_err.Close()
        If strBlad.Length > 0 Then
            StrBlad2 = SendEmail(konf.VStr2, konf.VStr1, konf.VStr3, PassDeCode(konf.VStr4), konf.VStr5,
                                 "Błąd w wysyłce Potwierdzeń Zamówień GT. Firma: " + Myconn.GTNazwaPodmiotu, strBlad, konf.VInt1, Nothing, False, konf.VBool5, "", "", "", False, False, "")
            If Not (SynchAutomatZK Or SynchAutomatALL) And StrBlad2.Length > 0 Then blad("Błąd wysyłki emaila z logiem błędów: " + StrBlad2)
        End If
    End Sub

    ''' <summary>
    ''' Sends Form1_Start down the database-change path; TrybStartu stays ZmianaBazy afterwards.
    ''' </summary>
    Private Sub ZmianaBazyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ZmianaBazyToolStripMenuItem.Click
        TrybStartu = fm_konfiguracja_bazy.RodzajUzyciaEnum.ZmianaBazy
        Form1_Start()
    End Sub

#Region "Dodaj Pozycje Potwierdzania - warstwa biznesowa"
    ''' <summary>
    ''' Wykonuje wysyłke potwierdzenia Emaila do pojedynczego dokumentu ZAMOWIENIA GT. 
    ''' </summary>
    ''' <param name="DokId">Id Dokumentu</param>
    ''' <param name="RodzajWysylki">1-Nie wysyłać Powiadomienia, 2-potwierdzenie przyjęcia zamówienia, 3-potwierdzenie gotowości do wysyłki, 4 - Potwierdzenie wysłania towaru</param>
    ''' <param name="msgBody">Treśc maila, jeśli nie ma to pobrana z konfigi</param>
    ''' <param name="msgTemat">Temat maila, jeśli brak, to pobrany z konfigi</param>
    ''' <param name="emailOd">Email nadawcy, jeśli pusty, to pobrany z konfigi</param>
    ''' <param name="smtpServer">Adres Serwera Wysyłki, jeśli brak, to z Konfi</param>
    ''' <param name="smtpLogin">Login logowania do serwera, jesli brak, to z konfi</param>
    ''' <param name="smtpHaslo">Hasło logowania do serwera, jesli brak, to z konfi</param>
    ''' <param name="smtpPort">port smtp, jesli brak serwera, to z konfi</param>
    ''' <param name="emailDo">Email odbiorcy, jeśli niepodany to pobierany z zamówienia lub płatnika zamówienia</param>
    ''' <param name="test">Czy wysyłka ma charakter testowy, jeśli True, to nie jest sprawdzana poprzednia wysyłka i nie jest zapisywany status ani log</param>
    ''' <returns>Treść błędu jeśli nastąpił, Jeśli jest pusty, to wysyłka powiodła się prawidłowo</returns>
    ''' <remarks></remarks>
    Friend Function WysylkaPotwierdzenia(ByVal DokId As Integer, ByVal RodzajWysylki As Byte,
                                         Optional ByVal msgBody As String = "", Optional ByVal msgTemat As String = "", Optional ByVal emailOd As String = "",
                                         Optional ByVal smtpServer As String = "", Optional ByVal smtpLogin As String = "", Optional ByVal smtpHaslo As String = "",
                                         Optional ByVal smtpPort As Integer = -1, Optional ByVal emailDo As String = "", Optional ByVal test As Boolean = False) As String
        '1-Nie wysyłać Powiadomienia, 2-potwierdzenie przyjęcia zamówienia, 3-potwierdzenie gotowości do wysyłki, 4 - Potwierdzenie wysłania towaru
        Dim _Wynik As String = ""
        Dim _StrWyn As String = ""
        Dim _res As Boolean = True
        Dim _DtFs As New DataTable
        Dim _DtZamow As New DataTable
        Dim _DtWZ As New DataTable
        Dim _DtFSPoz As New DataTable
        Dim _DtZamPoz As New DataTable
        Dim _DtWZDoFS As New DataTable
        Dim _DtLogWysylki As New DataTable
        Dim _SQLA As String
        Dim _SQLB As String
        Dim _SQLPozA As String
        Dim _SQLPozB As String
        Dim _SQLWZ As String
        Dim _SQLWZDoFS As String
        Dim ParWysylki(6) As SqlParameter

        ' Kinds outside 2 to 4 return an empty string, which WysylkaPowiadomien counts as success;
        ' nothing is sent or logged.
        If RodzajWysylki < 2 Or RodzajWysylki > 4 Then Return "" 'Nie ma co robić - nie ma takiej wysyłki
        '-------------------SPRAWDZAM BODY I TEMAT DO POWIADOMIENIA A JESLI PUSTE TO BIORE Z KONFIGRACJI------
        If msgBody.Trim.Length = 0 And msgTemat.Trim.Length = 0 Then
            Select Case RodzajWysylki
                Case 2
                    msgBody = konf.VStrL8
                    msgTemat = konf2.VStr1
                Case 3
                    msgBody = konf.VStrL9
                    msgTemat = konf2.VStr2
                Case 4
                    msgBody = konf.VStrL10
                    msgTemat = konf2.VStr3
                Case Else
                    'Dla pozostałych nie ma co robić
            End Select
        End If
        '---------------------------------------------
        '-------------------SPRAWDZAM INFORMACJE SERWERA, EMAILA NADAWCY------
        If emailOd.Trim.Length = 0 And smtpServer.Trim.Length = 0 And smtpLogin.Trim.Length = 0 Then 'jeśli brak nadawcy, serwera, loginu
            emailOd = konf.VStr2
            smtpServer = konf.VStr5
            smtpLogin = konf.VStr3
            smtpHaslo = PassDeCode(konf.VStr4)
            smtpPort = konf.VInt1
        End If
        ' An earlier successful send of the same kind (eml_Status 1 in the log) makes this a
        ' repeat, and the subject gets the konf2.VStr5 prefix: with the defaults 'KOREKTA
        ' Potwierdzenie przyjęcia zamówienia'. A failed lookup marks the whole send as failed.
        If Not test Then '----------------- Tylko dla wysyłek rzeczywistych
            If Not sql_Select(Myconn.SqlConn, True, _DtLogWysylki, "SELECT * FROM dbo.ralsaza_LogWysylkiEmail WHERE eml_DokId=" & DokId.ToString &
                              " AND eml_Status=1 AND eml_Rodzaj=" + RodzajWysylki.ToString) Then
                _Wynik += "Błąd sprawdzania czy istnieje poprzednia wysyłka do zamówienia. "
                _res = False
            Else
                If _DtLogWysylki.Rows.Count > 0 Then msgTemat = konf2.VStr5 & " " & msgTemat
            End If
        End If
        '--------------------------------------------------------------------------------
        Dim _DT_FsData As Date = Nothing
        Dim _dt_ZkData As Date = Nothing
        Dim _dt_zakTermRealizacji As Date = Nothing
        Dim _strFSNr As String = ""
        Dim _strZKNr As String = ""
        Dim _strZKKlientNr As String = ""
        Dim _strPlatnikFirma As String = ""
        Dim _strOdbiorcaFirma As String = ""
        Dim _strWysKurier As String = ""
        Dim _strWysUlica As String = ""
        Dim _strWysMiasto As String = ""
        Dim _strFSNrListu As String = ""
        Dim _decZKNetto As Decimal = 0
        Dim _decZKBrutto As Decimal = 0
        Dim _decFSBrutto As Decimal = 0
        Dim _decFSNetto As Decimal = 0
        Dim _decFSKartaKwota As Decimal = 0
        Dim _decFSKredytKwota As Decimal = 0
        Dim _strFSWaluta As String = "PLN"
        Dim _strZKWaluta As String = "PLN"
        Dim _decZKKur As Decimal = 1
        Dim _decFSKur As Decimal = 1
        Dim _intFSId As Integer = -1
        Dim _intWZId As Integer = -1
        Dim _strZKEmail As String
        Dim _strPlatnikEmail As String
        Dim _strPlatnikEmailGlowny As String
        Dim _BodyHTML As String = ""

        ' The page header defines the right, center and Stil1 classes used by HTMLDokPoz; the
        ' template follows with its line breaks turned into <br>, and the closing tags are added
        ' once the tokens are replaced.
        _BodyHTML = "<html>" & vbNewLine & "<head>" & vbNewLine & "<title>Zamówienie</title>" & vbNewLine & "<BODY>" & vbNewLine & "<STYLE>" & vbNewLine &
                  vbTab & ".right {text-align: right;}" & vbNewLine &
                  vbTab & ".center {text-align: center;}" & vbNewLine & "</STYLE>" & vbNewLine & "<style type=""text/css"">" & vbNewLine & "<!--" & vbNewLine &
                  ".Stil1 {" & vbNewLine &
                  vbTab & "font-family: Verdana, Arial, Helvetica, sans-serif;" & vbNewLine &
                  vbTab & "font-size: 12px;" & vbNewLine & "}" & vbNewLine &
                  ".Stil2 {font-family: Verdana, Arial, Helvetica, sans-serif}" & vbNewLine &
                  "-->" & vbNewLine & "</style>" & vbNewLine
        _BodyHTML += msgBody.Replace(vbNewLine, "<br>")
        '---------------------------------------------
        '------------------------START-przygotowywanie poleceń SQL i pobieranie danych  ------------------------
        Dim _DrZam As DataRow = Nothing
        Dim _DrFS As DataRow = Nothing
        Dim _DrWZ As DataRow = Nothing


        ' Position query template for one document, with XYZTR replaced by its id. Rows are
        ' grouped by ob_DoId, or by ob_Id when it is NULL, so a position and the rows pointing to
        ' it sum into one line; quantities are summed with ob_Znak as the sign, and rows of
        ' documents with dok_typ 5, 6 or 14 are left out. Prices and values use the discount of
        ' the leading row P.
        _SQLPozB = "SELECT K.ob_Id as ob_Id,P.ob_TowId,P.ob_TowRodzaj,P.ob_Rabat,K.ob_Ilosc AS ob_IloscJm,P.ob_Jm,P.ob_VatProc, " & vbNewLine
        _SQLPozB += "K.cenaNetto AS cenaPierwotna, Round (K.cenaNetto * (100 - P.ob_Rabat)/100,2) As ob_CenaNetto, " & vbNewLine
        _SQLPozB += "Round (K.cenaBrutto * (100 - P.ob_Rabat)/100,2) As ob_CenaBrutto, K.cenaMag As ob_CenaMag,K.cenaWaluta As ob_CenaWaluta, " & vbNewLine
        _SQLPozB += "IsNull(Z.ob_DokHanId,P.ob_DokHanId) As ob_DokHanId, IsNull(Z.ob_DokMagId,P.ob_DokMagId) As ob_DokMagId, " & vbNewLine
        ' Example: cenaNetto 100.00 with ob_Rabat 10 gives a price of 90.00; for quantity 3 and
        ' ob_VatProc 23 the net value is 270.00 and the gross value 270.00 + 62.10 = 332.10, each
        ' part rounded to 2 places.
        _SQLPozB += "Round(K.cenaNetto * K.ob_Ilosc * (100 - P.ob_Rabat) / 100,2) AS ob_WartNetto, Round(K.cenaNetto * K.ob_Ilosc * (100 - P.ob_Rabat) / 100,2) + " & vbNewLine
        _SQLPozB += "Round((K.cenaNetto * K.ob_Ilosc * (100 - P.ob_Rabat) / 100) * P.ob_VatProc / 100,2) As ob_WartBrutto, " & vbNewLine
        ' Positions without a product show ob_Opis as their name, since T is left-joined.
        _SQLPozB += "K.ob_WartMag as ob_WartMag, P.ob_Opis, P.ob_DokHanLp, " & PodajNazwePola(IdPolaEnum.SymbolTowaru).PoleSQL & " as tw_Symbol, ISNULL (T.tw_Nazwa,P.ob_Opis) as tw_Nazwa " & vbNewLine
        _SQLPozB += "from (select max(ob_Id) as ob_Id, sum(ob_CenaNetto) as cenaNetto,sum(ob_Znak * ob_Ilosc) as ob_Ilosc, " & vbNewLine
        _SQLPozB += "sum(ob_CenaBrutto) as cenaBrutto, sum(ob_CenaMag) as CenaMag, sum(ob_CenaWaluta) as CenaWaluta, sum(ob_WartMag) as ob_WartMag " & vbNewLine
        _SQLPozB += "from dok_Pozycja INNER JOIN dbo.dok__dokument ON dok_id=ISNULL (ob_DokHanId,ob_DokMagId) WHERE dok_typ NOT IN (5,6,14) " & vbNewLine
        _SQLPozB += "group by case when ob_DoId is NULL then ob_Id else ob_DoId END ) as K JOIN dok_Pozycja as P on P.ob_Id = K.ob_Id LEFT JOIN dok_Pozycja as Z on Z.ob_Id = P.ob_DoId " & vbNewLine
        _SQLPozB += "LEFT JOIN dbo.tw__towar T ON P.ob_TowId=T.tw_id LEFT JOIN dbo.pw_Dane PW ON PW.pwd_TypObiektu=-14 AND PW.pwd_IdObiektu=T.tw_id " & vbNewLine
        _SQLPozB += "WHERE P.ob_DokHanId=XYZTR ORDER BY ob_dokHanId, ob_DokHanLp, ob_Id"
        ' _SQLPozA is the order's own position list; _SQLPozB stays a template and is reused below
        ' for the FS or WZ.
        _SQLPozA = _SQLPozB.Replace("=XYZTR", "=" & DokId.ToString)
        ' Sales-document query, completed by appending a dok_id. It returns the document with
        ' three address sets, payer (A, adrh_*), recipient (O, adrO_*) and delivery (S, adrD_*),
        ' each with postcode and town in one *_Miejscowosc column, plus the courier name and
        ' waybill number from the document's pw_Dane row.
        _SQLA = "SELECT D.*, ISNULL (O.adrh_Nazwa,'') as adrO_Nazwa, ISNULL (O.adrh_Adres,'') as adrO_Adres, ISNULL (O.adrh_Kod,'')+' '+ISNULL (O.adrh_Miejscowosc,'') as adrO_Miejscowosc, " & vbNewLine
        _SQLA += "ISNULL (S.adrh_Nazwa,'') as adrD_Nazwa, ISNULL (S.adrh_Adres,'') as adrD_Adres, ISNULL (S.adrh_Kod,'')+' '+ISNULL (S.adrh_Miejscowosc,'') as adrD_Miejscowosc, " & vbNewLine
        _SQLA += "ISNULL (A.adrh_Adres,'') as adrh_Adres, ISNULL (A.adrh_Kod,'')+' '+ISNULL (A.adrh_Miejscowosc,'') as adrh_Miejscowosc, "
        ' A field of type nCałkowita holds an id into sl_Wlasny, so its name is joined in. This is
        ' the type of the dispatch field created in ZalozPolaWlasne. Any other type is shown as
        ' stored, and 'Nie określono' stands in when the value is NULL.
        _SQLA += "ISNULL (A.adrh_Nazwa,'') as adrh_Nazwa, ISNULL (" + IIf(PodajNazwePola(IdPolaEnum.FSWysylka).TypPola = enumPolaWlTyp.nCałkowita, "W.sw_Nazwa", PodajNazwePola(IdPolaEnum.FSWysylka).PoleSQL) + ",'Nie określono') as Kurier, ISNULL (PW." & _
                 PodajNazwePola(IdPolaEnum.FSNumerListu).PoleSQL & ",'') as KurierNr " + vbNewLine
        ' The pw_Dane row may belong to any of the listed object types; _SQLWZ below swaps this
        ' list for (-4,-44,-45) to read a WZ with the same query.
        _SQLA += "FROM dbo.dok__Dokument D LEFT JOIN dbo.pw_Dane PW ON PW.pwd_IdObiektu=D.dok_id AND PW.pwd_TypObiektu IN (-2,-9,-16,-28,-33,-34) " & vbNewLine
        _SQLA += "LEFT JOIN dbo.adr_Historia A ON D.dok_PlatnikAdreshId=A.adrh_id LEFT JOIN dbo.adr_Historia O ON D.dok_OdbiorcaAdreshId=O.adrh_id " & vbNewLine
        _SQLA += "LEFT JOIN dbo.adr_Historia S ON D.dok_AdresDostawyAdreshId=S.adrh_id " + IIf(PodajNazwePola(IdPolaEnum.FSWysylka).TypPola = enumPolaWlTyp.nCałkowita, "LEFT JOIN dbo.sl_Wlasny W ON W.sw_Id=PW." + PodajNazwePola(IdPolaEnum.FSWysylka).PoleSQL, "") + " WHERE D.dok_id="
        ' Order query. DW is a type 11 document that the order points to through dok_DoDokId, DF a
        ' document of type 2, 4 or 21 that points back to the order; their ids return as dok_WZId
        ' and dok_FSid, -1 when absent. ZKEmail, KhEmail and StatusWys come from the fields chosen
        ' in konf, KhEmailGl from the contractor record.
        _SQLB = "SELECT D.dok_DataWyst, D.dok_NrPelny, ISNULL (D.dok_NrPelnyOryg,'') as dok_NrPelnyOryg, ISNULL (D.dok_DoDokId,-1) as dok_DoDokId, D.dok_DoDokNrPelny, D.dok_CenyTyp, D.dok_WartNetto, D.dok_WartBrutto, D.dok_Waluta, D.dok_WalutaKurs, D.dok_Status, D.dok_StatusEx, D.dok_TerminRealizacji, " & vbNewLine
        _SQLB += "ISNULL (A.adrh_Nazwa,'') as adrh_Nazwa, ISNULL (A.adrh_Adres,'') as adrh_Adres, ISNULL (A.adrh_Kod,'')+' '+ISNULL (A.adrh_Miejscowosc,'') as adrh_Miejscowosc, ISNULL (PW." & PodajNazwePola(IdPolaEnum.ZamowienieEmail).PoleSQL & ",'') as ZKEmail, D.dok_PlatnikAdreshId, " & vbNewLine
        _SQLB += "ISNULL (PK." & PodajNazwePola(IdPolaEnum.KontrahentEmail).PoleSQL & ",'') as KhEmail, ISNULL (KH.kh_EMail,'') as KhEmailGl, ISNULL (PW." & PodajNazwePola(IdPolaEnum.ZamowienieStatus).PoleSQL & ",-1) as StatusWys, ISNULL (DW.dok_Id,-1) as dok_WZId, ISNULL (DW.dok_NrPelny,'') as dok_WZNr, " & vbNewLine
        _SQLB += "ISNULL (DF.dok_Id,-1) as dok_FSid, ISNULL (DF.dok_Typ,-1) as dok_FSTyp, ISNULL (DF.dok_NrPelny,'') as dok_FSNr " & vbNewLine
        _SQLB += "FROM dbo.dok__Dokument D LEFT JOIN dbo.dok__Dokument DW ON (DW.dok_id=D.dok_DoDokId AND DW.dok_Typ=11) LEFT JOIN dbo.dok__Dokument DF ON (D.dok_id=DF.dok_DoDokId AND DF.dok_typ IN (2,4,21))" & vbNewLine
        _SQLB += "LEFT JOIN dbo.pw_Dane PW ON PW.pwd_IdObiektu=D.dok_id AND PW.pwd_TypObiektu=-8 LEFT JOIN dbo.adr_Historia A ON D.dok_PlatnikAdreshId=A.adrh_id LEFT JOIN dbo.kh__Kontrahent KH ON KH.kh_id=D.dok_PlatnikId " & vbNewLine
        ' A built-in contractor field (negative id) is a column of kh__Kontrahent and an extended
        ' one lives in pw_Dane of type -12, so PK is joined to whichever holds the chosen e-mail
        ' column.
        If PodajNazwePola(IdPolaEnum.KontrahentEmail).IDPola < 0 Then
            _SQLB += "LEFT JOIN dbo.kh__Kontrahent PK ON PK.kh_id=D.dok_PlatnikId"
        Else
            _SQLB += "LEFT JOIN dbo.pw_Dane PK ON PK.pwd_IdObiektu=D.dok_PlatnikId AND PK.pwd_TypObiektu=-12"
        End If
        _SQLB += " WHERE D.dok_id=" + DokId.ToString
        _SQLWZ = _SQLA.Replace("(-2,-9,-16,-28,-33,-34)", "(-4,-44,-45)")

        ' Finds the type 11 document pointing to a sales document; the FS id is appended below.
        _SQLWZDoFS = "SELECT dok_Id, dok_Typ, dok_NrPelny FROM dbo.dok__Dokument WHERE dok_Typ=11 AND dok_DoDokId="
        '----------------------------------BEGIN -wysyłam poszczególne polecenia  -------------------------------------
        _res = sql_Select(Myconn.SqlConn, _res, _DtZamow, _SQLB)
        If _res AndAlso _DtZamow.Rows.Count = 1 Then '---- Wszystko ok I jest Dokument
            _DrZam = _DtZamow.Rows(0)
            _dt_ZkData = _DrZam("dok_DataWyst")
            _dt_zakTermRealizacji = _DrZam("dok_TerminRealizacji")
            _strZKNr = _DrZam("dok_NrPelny").ToString
            _strZKKlientNr = _DrZam("dok_NrPelnyOryg").ToString
            _decZKKur = _DrZam("dok_WalutaKurs")
            _strZKWaluta = _DrZam("dok_Waluta").ToString
            _strPlatnikFirma = _DrZam("adrh_Nazwa").ToString
            ' Header amounts are divided by the exchange rate and rounded to 2 places: 4305.00 at
            ' rate 4.305 gives 1000.00. A rate of 0 or less gives 0 instead of a division.
            If _decZKKur > 0 Then
                _decZKNetto = Math.Round(_DrZam("dok_WartNetto") / _decZKKur, 2)
                _decZKBrutto = Math.Round(_DrZam("dok_WartBrutto") / _decZKKur, 2)
            Else
                _decZKNetto = 0
                _decZKBrutto = 0
            End If
            _strZKEmail = _DrZam("ZKEmail").ToString
            _strPlatnikEmail = _DrZam("KhEmail").ToString
            _strPlatnikEmailGlowny = _DrZam("KhEmailGl").ToString
            'Kolejność adresów: email z zamówienia, email z pola kontrahenta, email główny kontrahenta
            If emailDo.Trim.Length = 0 Then
                If _strZKEmail.Trim.Length > 0 Then
                    emailDo = _strZKEmail
                ElseIf _strPlatnikEmail.Trim.Length > 0 Then
                    emailDo = _strPlatnikEmail.Trim
                ElseIf konf.VBool4 AndAlso _strPlatnikEmailGlowny.Trim.Length > 0 Then
                    emailDo = _strPlatnikEmailGlowny.Trim
                Else
                    ' A missing address sets _res to False, which skips the placeholder filling
                    ' and the send below; the message is added to the result.
                    _res = False
                    _Wynik += "Brak adresu email do wysyłki zamówienia"
                End If
            End If
            ' These ids choose the branch below: a sales document wins, and a WZ is used only when
            ' there is none.
            _intFSId = _DrZam("dok_FSid")
            _intWZId = _DrZam("dok_WZId")
            _res = sql_Select(Myconn.SqlConn, _res, _DtZamPoz, _SQLPozA)
            If _res Then
                If _intFSId > 0 Then '---- Istnieje faktura do zamówienia
                    ' The FS, its positions and any type 11 document pointing to it are read in
                    ' turn, each call taking the previous _res.
                    _res = sql_Select(Myconn.SqlConn, _res, _DtFs, _SQLA & _intFSId.ToString)
                    _res = sql_Select(Myconn.SqlConn, _res, _DtFSPoz, _SQLPozB.Replace("=XYZTR", "=" & _intFSId.ToString))
                    _res = sql_Select(Myconn.SqlConn, _res, _DtWZDoFS, _SQLWZDoFS & _intFSId.ToString)
                    ' A WZ pointing to the FS is used only when exactly one exists; it then
                    ' supplies the courier and waybill number where the FS fields are blank.
                    If _res AndAlso _DtWZDoFS.Rows.Count = 1 Then
                        _intWZId = _DtWZDoFS.Rows(0)("dok_Id")
                        If _intWZId > 0 Then
                            _res = sql_Select(Myconn.SqlConn, _res, _DtWZ, _SQLWZ & _intWZId.ToString)
                            If _res AndAlso _DtWZ.Rows.Count = 1 Then _DrWZ = _DtWZ.Rows(0)
                        End If
                    End If
                    If _res And _DtFs.Rows.Count = 1 Then
                        _DrFS = _DtFs.Rows(0)
                        _strFSWaluta = _DrFS("dok_Waluta")
                        _decFSKur = _DrFS("dok_WalutaKurs")
                        _strFSNr = _DrFS("dok_NrPelny")
                        _DT_FsData = _DrFS("dok_DataWyst")
                        _strOdbiorcaFirma = _DrFS("adrh_Nazwa").ToString
                        If _decFSKur > 0 Then
                            _decFSNetto = Math.Round(_DrFS("dok_WartNetto") / _decFSKur, 2)
                            _decFSBrutto = Math.Round(_DrFS("dok_WartBrutto") / _decFSKur, 2)
                        Else
                            _decFSNetto = 0
                            _decFSBrutto = 0
                        End If
                        ' FS values win; the WZ values are used only when the FS value is blank.
                        If _DrFS("Kurier").ToString.Trim.Length > 0 Then
                            _strWysKurier = _DrFS("Kurier").ToString.Trim
                        ElseIf _DrWZ IsNot Nothing AndAlso _DrWZ("Kurier").ToString.Trim.Length > 0 Then
                            _strWysKurier = _DrWZ("Kurier").ToString.Trim
                        End If
                        If _DrFS("KurierNr").ToString.Trim.Length > 0 Then
                            _strFSNrListu = _DrFS("KurierNr").ToString.Trim
                        ElseIf _DrWZ IsNot Nothing AndAlso _DrWZ("KurierNr").ToString.Trim.Length > 0 Then
                            _strFSNrListu = _DrWZ("KurierNr").ToString.Trim
                        End If
                        'Możliwe opcje
                        'Adres wysyłki to Adres dostawy
                        'Adres wysyłki to Adres odbiorcy dostawy
                        If Not IsDBNull(_DrFS("dok_AdresDostawyAdreshId")) AndAlso _DrFS("dok_AdresDostawyAdreshId") > 0 Then
                            If _DrFS("adrD_Adres").ToString.Trim.Length > 0 OrElse _DrFS("adrD_Miejscowosc").ToString.Trim.Length > 0 Then
                                _strWysUlica = _DrFS("adrD_Adres").ToString.Trim
                                _strWysMiasto = _DrFS("adrD_Miejscowosc").ToString.Trim
                                GoTo DalejNaDokumentSprzedazy
                            End If
                        End If
                        If Not IsDBNull(_DrFS("dok_OdbiorcaAdreshId")) AndAlso _DrFS("dok_OdbiorcaAdreshId") > 0 Then
                            If _DrFS("adrO_Adres").ToString.Trim.Length > 0 OrElse _DrFS("adrO_Miejscowosc").ToString.Trim.Length > 0 Then
                                _strWysUlica = _DrFS("adrO_Adres").ToString.Trim
                                _strWysMiasto = _DrFS("adrO_Miejscowosc").ToString.Trim
                                GoTo DalejNaDokumentSprzedazy
                            End If
                        End If
                        _strWysUlica = _DrFS("adrh_Adres").ToString.Trim
                        _strWysMiasto = _DrFS("adrh_Miejscowosc").ToString.Trim
                    End If
                ElseIf _intWZId > 0 Then    '---- Nie ma FS - sprawdzam dokument WZ do zamówienia
                    ' No sales document: the WZ and its positions are read. If the WZ points to a
                    ' document through dok_DoDokId, that one is loaded with the sales query and
                    ' used for courier, waybill and the payer address; number, date and amounts
                    ' always come from the WZ.
                    _res = sql_Select(Myconn.SqlConn, _res, _DtWZ, _SQLWZ & _intWZId.ToString)
                    _res = sql_Select(Myconn.SqlConn, _res, _DtFSPoz, _SQLPozB.Replace("=XYZTR", "=" & _intWZId.ToString))
                    If _res AndAlso _DtWZ.Rows.Count = 1 Then
                        If Not IsDBNull(_DtWZ.Rows(0)("dok_DoDokId")) AndAlso _DtWZ.Rows(0)("dok_DoDokId") > 0 Then  '---- Sprawdzam czy WZ jest powiązana z dokumentem sprzedaży
                            _intFSId = _DtWZ.Rows(0)("dok_DoDokId")
                            _res = sql_Select(Myconn.SqlConn, _res, _DtFs, _SQLA & _intFSId.ToString)
                            If _res AndAlso _DtFs.Rows.Count = 1 Then _DrFS = _DtFs.Rows(0)
                        End If
                        If _res Then
                            _DrWZ = _DtWZ.Rows(0)
                            _strFSWaluta = _DrWZ("dok_Waluta")
                            _decFSKur = _DrWZ("dok_WalutaKurs")
                            _strFSNr = _DrWZ("dok_NrPelny")
                            _DT_FsData = _DrWZ("dok_DataWyst")
                            _strOdbiorcaFirma = _DrWZ("adrh_Nazwa").ToString
                            If _decFSKur > 0 Then
                                _decFSNetto = Math.Round(_DrWZ("dok_WartNetto") / _decFSKur, 2)
                                _decFSBrutto = Math.Round(_DrWZ("dok_WartBrutto") / _decFSKur, 2)
                            Else
                                _decFSNetto = 0
                                _decFSBrutto = 0
                            End If
                            If _DrFS IsNot Nothing AndAlso _DrFS("Kurier").ToString.Trim.Length > 0 Then
                                _strWysKurier = _DrFS("Kurier").ToString.Trim
                            ElseIf _DrWZ IsNot Nothing AndAlso _DrWZ("Kurier").ToString.Trim.Length > 0 Then
                                _strWysKurier = _DrWZ("Kurier").ToString.Trim
                            End If
                            If _DrFS IsNot Nothing AndAlso _DrFS("KurierNr").ToString.Trim.Length > 0 Then
                                _strFSNrListu = _DrFS("KurierNr").ToString.Trim
                            ElseIf _DrWZ IsNot Nothing AndAlso _DrWZ("KurierNr").ToString.Trim.Length > 0 Then
                                _strFSNrListu = _DrWZ("KurierNr").ToString.Trim
                            End If
                            If Not IsDBNull(_DrWZ("dok_AdresDostawyAdreshId")) AndAlso _DrWZ("dok_AdresDostawyAdreshId") > 0 Then
                                If _DrWZ("adrD_Adres").ToString.Trim.Length > 0 OrElse _DrWZ("adrD_Miejscowosc").ToString.Trim.Length > 0 Then
                                    _strWysUlica = _DrWZ("adrD_Adres").ToString.Trim
                                    _strWysMiasto = _DrWZ("adrD_Miejscowosc").ToString.Trim
                                    GoTo DalejNaDokumentSprzedazy
                                End If
                            End If
                            If Not IsDBNull(_DrWZ("dok_OdbiorcaAdreshId")) AndAlso _DrWZ("dok_OdbiorcaAdreshId") > 0 Then
                                If _DrWZ("adrO_Adres").ToString.Trim.Length > 0 OrElse _DrWZ("adrO_Miejscowosc").ToString.Trim.Length > 0 Then
                                    _strWysUlica = _DrWZ("adrO_Adres").ToString.Trim
                                    _strWysMiasto = _DrWZ("adrO_Miejscowosc").ToString.Trim
                                    GoTo DalejNaDokumentSprzedazy
                                End If
                            End If
                            ' The payer address comes only from a linked sales document; a WZ
                            ' without one, and without a delivery or recipient address, leaves the
                            ' address tokens empty.
                            If _DrFS IsNot Nothing Then
                                _strWysUlica = _DrFS("adrh_Adres").ToString.Trim
                                _strWysMiasto = _DrFS("adrh_Miejscowosc").ToString.Trim
                            End If
                        End If
                    End If
                End If
            End If
' Both branches, and the case with neither document, meet here; with neither, the FS tokens keep
' their defaults: empty texts, zero amounts and PLN.
DalejNaDokumentSprzedazy:

            If _res Then
                ' Card and credit amounts come only from a loaded sales document and only when
                ' positive; otherwise their tokens show zero.
                If _DrFS IsNot Nothing AndAlso Not IsDBNull(_DrFS("dok_KwKarta")) AndAlso _DrFS("dok_KwKarta") > 0 Then _decFSKartaKwota = _DrFS("dok_KwKarta")
                If _DrFS IsNot Nothing AndAlso Not IsDBNull(_DrFS("dok_KwKredyt")) AndAlso _DrFS("dok_KwKredyt") > 0 Then _decFSKredytKwota = _DrFS("dok_KwKredyt")
                ' An empty position list gives an empty string, so a position token for a missing
                ' document disappears from the message.
                _BodyHTML = _BodyHTML.Replace("{ZKPOZ}", HTMLDokPoz(_DtZamPoz, _strZKWaluta, _decZKNetto, _decZKBrutto))
                _BodyHTML = _BodyHTML.Replace("{FSPOZ}", HTMLDokPoz(_DtFSPoz, _strFSWaluta, _decFSNetto, _decFSBrutto))
                _BodyHTML = _BodyHTML.Replace("{DTZK}", dt2str(_dt_ZkData, Daty2StrEnum.Dt2StrPolska))
                _BodyHTML = _BodyHTML.Replace("{DTZKR}", dt2str(_dt_zakTermRealizacji, Daty2StrEnum.Dt2StrPolska))
                ' The date starts as the default Date, so without an FS or WZ the test fails and
                ' {DTFS} becomes empty rather than a year-one date.
                _BodyHTML = _BodyHTML.Replace("{DTFS}", If(_DT_FsData > New DateTime(1990, 1, 1), dt2str(_DT_FsData, Daty2StrEnum.Dt2StrPolska), ""))
                _BodyHTML = _BodyHTML.Replace("{FSNR}", _strFSNr)
                _BodyHTML = _BodyHTML.Replace("{ZKNR}", _strZKNr)
                _BodyHTML = _BodyHTML.Replace("{ZKNRK}", _strZKKlientNr)
                _BodyHTML = _BodyHTML.Replace("{FSWYS}", _strWysKurier)
                _BodyHTML = _BodyHTML.Replace("{FSNRLIST}", _strFSNrListu)
                ' The spaces in the amount pattern are literal characters that group the digits;
                ' the decimal separator follows the current culture.
                _BodyHTML = _BodyHTML.Replace("{ZKNETTO}", _decZKNetto.ToString("### ### ### ##0.00"))
                _BodyHTML = _BodyHTML.Replace("{ZKBRUTTO}", _decZKBrutto.ToString("### ### ### ##0.00"))
                _BodyHTML = _BodyHTML.Replace("{FSNETTO}", _decFSNetto.ToString("### ### ### ##0.00"))
                _BodyHTML = _BodyHTML.Replace("{FSBRUTTO}", _decFSBrutto.ToString("### ### ### ##0.00"))
                _BodyHTML = _BodyHTML.Replace("{FSPOBRANIEKARTA}", _decFSKartaKwota.ToString("### ### ### ##0.00"))
                _BodyHTML = _BodyHTML.Replace("{FSPOBRANIEKREDYT}", _decFSKredytKwota.ToString("### ### ### ##0.00"))
                _BodyHTML = _BodyHTML.Replace("{ZKFIRMA}", _strPlatnikFirma)
                _BodyHTML = _BodyHTML.Replace("{FSFIRMA}", _strOdbiorcaFirma)
                _BodyHTML = _BodyHTML.Replace("{FSWYSULICA}", _strWysUlica)
                _BodyHTML = _BodyHTML.Replace("{FSWYSMIAST}", _strWysMiasto)
                _BodyHTML = _BodyHTML.Replace("{ZKWALUTA}", _strZKWaluta)
                _BodyHTML = _BodyHTML.Replace("{FSWALUTA}", _strFSWaluta)
            End If
            '-------------------------------------------------------------------------------------
            _BodyHTML += "</BODY></HTML>" & vbNewLine
            'wysłanie maila tylko gdy dane dokumentów zostały odczytane
            If _res Then
                ' An empty return from SendEmail is taken as success here and in the status and
                ' log steps below.
                _StrWyn = SendEmail(emailOd, emailDo, smtpLogin, smtpHaslo, smtpServer, msgTemat, _BodyHTML, smtpPort, Nothing, True, konf.VBool5, "", "", "", True, False, "Wysyłka Zamowien RALSAZA")
            Else
                _StrWyn = "    !!!! Nie wysłano powiadomienia"
            End If
            _Wynik += _StrWyn
            ' Test sends change no status and write no log row.
            If Not test Then
                If String.IsNullOrEmpty(_StrWyn.Trim) Then
                    '-----------------------------jesli jest wysłany mail to aktualizacja statusu wysyłki ZK---------------
                    Dim _intNowyStatus As Integer = RodzajWysylki + 1
                    ' The new status is the next kind, skipping stages that are off: after kind 2
                    ' with VBool1 off and VBool2 on it becomes 4; with both off 5, all sent; after
                    ' kind 3 with VBool2 off it becomes 5. SQL_CoDoWysylki selects orders by these
                    ' values, so this update is what moves an order to its next notice.
                    If _intNowyStatus = 3 AndAlso Not konf.VBool1 Then _intNowyStatus += 1
                    If _intNowyStatus = 4 AndAlso Not konf.VBool2 Then _intNowyStatus += 1
                    ' Only the order's existing pw_Dane row of type -8 is updated; the column is
                    ' the status field chosen in konf.VInt3.
                    _SQLA = "UPDATE dbo.pw_Dane SET " & PodajNazwePola(IdPolaEnum.ZamowienieStatus).PoleSQL & "=" & _intNowyStatus.ToString & " WHERE pwd_TypObiektu=-8 AND pwd_IdObiektu=" & DokId.ToString
                    _res = sql_Exec(Myconn.SqlConn, True, _SQLA)
                    If Not _res Then _Wynik += " Błąd aktualizacji statusu wysyłki Email w zamówieniu."
                End If
                ' One log row per real attempt, successful or not; eml_Status is 1 only when
                ' SendEmail returned nothing, whatever the status update did. The info text is cut
                ' to 500 characters to fit eml_Info.
                _SQLA = "INSERT dbo.ralsaza_LogWysylkiEmail (eml_DokId, eml_Rodzaj, eml_DateTime, eml_Status, eml_Info, eml_dokNrPelny, eml_dokPlatnikAdreshId) VALUES (@ID,@RD,@DT,@ST,@INFO,@NR,@ADRH)"
                ParWysylki(0) = New SqlParameter("@INFO", Strings.Left(_Wynik.Trim, 500))
                ParWysylki(0).SqlDbType = SqlDbType.NVarChar
                ParWysylki(1) = New SqlParameter("@DT", Date.Now)
                ParWysylki(1).SqlDbType = SqlDbType.DateTime
                ParWysylki(2) = New SqlParameter("@ID", DokId)
                ParWysylki(2).SqlDbType = SqlDbType.Int
                ParWysylki(3) = New SqlParameter("@RD", RodzajWysylki)
                ParWysylki(3).SqlDbType = SqlDbType.Int
                ParWysylki(4) = New SqlParameter("@ST", If(_StrWyn.Trim.Length = 0, 1, 0))
                ParWysylki(4).SqlDbType = SqlDbType.Int
                ' Payer address id and order number come from the order row and feed reload_log's
                ' company and number columns; NULL becomes -1 or an empty string.
                ParWysylki(5) = New SqlParameter("@ADRH", If(Not IsDBNull(_DrZam("dok_PlatnikAdreshId")), _DrZam("dok_PlatnikAdreshId"), -1))
                ParWysylki(5).SqlDbType = SqlDbType.Int
                ParWysylki(6) = New SqlParameter("@NR", If(Not IsDBNull(_DrZam("dok_NrPelny")), _DrZam("dok_NrPelny").ToString, ""))
                ParWysylki(6).SqlDbType = SqlDbType.NVarChar
                ' Text appended after a successful send, from a failed status update or log
                ' insert, makes the result non-empty, and the caller then treats the order as
                ' failed although the mail went out.
                If Not sql_Exec(Myconn.SqlConn, True, _SQLA, Nothing, Nothing, ParWysylki) Then
                    _Wynik += vbNewLine + "  !!!! Błąd zapisu do logu informacji o wysyłce Email"
                End If
            End If
        Else
            _Wynik = _Wynik + "BŁĄD odczytu danych zamówienia dok_id=" + DokId.ToString + vbNewLine + "    !!!! Nie wysłano powiadomienia" + vbNewLine
        End If
        Return _Wynik
    End Function
    ''' <summary>
    ''' Builds the table for {ZKPOZ} and {FSPOZ}: one row per position with number, symbol, name,
    ''' quantity to three decimals, unit, currency price and net and gross values, then a totals row
    ''' with the amounts passed in, which are the document's header values rather than a sum of the
    ''' rows. An empty table gives an empty string.
    ''' </summary>
    Private Function HTMLDokPoz(DTPoz As DataTable, Waluta As String, NettoRazem As Decimal, BruttoRazem As Decimal) As String
        Dim _Html As String = ""
        If DTPoz.Rows.Count > 0 Then
            Dim lp = 1
            Dim dec As Decimal
            _Html = "<TABLE width=90% cellspacing=0 cellpadding=2 border=1>" & vbNewLine
            _Html += "        <TBODY>" & vbNewLine
            _Html += "        <TR class=""Stil1"">" & vbNewLine
            _Html += "          <TH>Lp</TH>" & vbNewLine
            _Html += "          <TH>Symbol</TH>" & vbNewLine
            _Html += "          <TH>Nazwa</TH>" & vbNewLine
            _Html += "          <TH width=""100"">Ilość</TH>" & vbNewLine
            _Html += "          <TH>j.m.</TH>" & vbNewLine
            _Html += "          <TH width=""80"">Cena netto</TH>" & vbNewLine
            _Html += "          <TH width=""80"">Wartość netto</TH>" & vbNewLine
            _Html += "          <TH width=""80"">Wartość brutto</TH></TR>" & vbNewLine
            For Each row As DataRow In DTPoz.Rows
                _Html += "        <TR class=""Stil1"">" & vbNewLine
                _Html += "          <TD class=""center"">" & lp.ToString & ".</TD>" & vbNewLine
                _Html += "          <TD class=""left"">" & row("tw_Symbol").ToString.Trim & "</TD>" & vbNewLine
                _Html += "          <TD class=""left"">" & row("tw_Nazwa").ToString.Trim & "</TD>" & vbNewLine
                dec = row("ob_IloscJm")
                _Html += "          <TD class=""right""><SPAN style=""white-space: nowrap;"">" & dec.ToString("### ### ### ##0.000") & "</SPAN></TD>" & vbNewLine
                _Html += "          <TD class=""center"">" & row("ob_Jm").ToString.Trim & "</TD>" & vbNewLine
                dec = row("ob_CenaWaluta")
                _Html += "          <TD class=""right""><SPAN style=""white-space: nowrap;"">" & dec.ToString("### ### ### ##0.00") & "</SPAN></TD>" & vbNewLine
                dec = row("ob_WartNetto")
                _Html += "          <TD class=""right""><SPAN style=""white-space: nowrap;"">" & dec.ToString("### ### ### ##0.00") & "</SPAN></TD>" & vbNewLine
                dec = row("ob_WartBrutto")
                _Html += "          <TD class=""right""><SPAN style=""white-space: nowrap;"">" & dec.ToString("### ### ### ##0.00") & "</SPAN></TD>" & vbNewLine
                lp += 1
                _Html += "          </TR>" & vbNewLine
            Next
            _Html += "         <TR class=""Stil1"">" & vbNewLine
            ' colspan 6 makes the label span the first six columns, so the two totals fall under
            ' the net and gross value columns.
            _Html += "          <td colspan=""6"" align=right border=0>Suma Razem " & Waluta & ": </td>" & vbNewLine
            _Html += "          <td align=right>" & NettoRazem.ToString("### ### ### ##0.00") & "</td>" & vbNewLine
            _Html += "          <td align=right>" & BruttoRazem.ToString("### ### ### ##0.00") & "</td>" & vbNewLine
            _Html += "        </TR>" & vbNewLine
            _Html += "</TBODY></TABLE>" & vbNewLine
        End If
        Return _Html
    End Function
    ''' <summary>
    ''' Creates the custom fields the program relies on and stores their ids in konf: the dispatch
    ''' dictionary with its field on six document types (VInt5), the waybill number (VInt6), the
    ''' order status (VInt3), the order e-mail (VInt4) and the contractor e-mail (VInt2). Each step
    ''' after the dictionary runs only while ResTr is True. In a window run VBool3 is saved True at
    ''' the end whatever happened, so Form1_Start calls this once.
    ''' </summary>
    Sub ZalozPolaWlasne()
        Dim Ok As Boolean = False
        Dim ord, NoweId, PierwszeIdWpisu, PierwszeIdPola As Integer
        Dim TypObiektu As Integer
        Dim ResTr As Boolean = True
        Dim sql(-1) As String
        Dim Typy() As Integer = {-2, -33, -34, -4, -44, -45}
        ' An unattended run asks nothing; the fields are set up at the next start in a window.
        If SynchAutomatZK Or SynchAutomatALL Then Exit Sub
        ' The answer decides the contractor e-mail field at the end: Yes creates an extended field
        ' whose id goes to VInt2, No takes a built-in contractor field.
        If MsgBox("Czy posiadasz licencję na Czerwony lub Zielony lub Niebieski Plus dla Insert GT",
                  MsgBoxStyle.YesNo, "Pytanie o licencje Insert GT") = MsgBoxResult.Yes Then
            Ok = True
        Else
            Ok = False
        End If

        '************** SŁOWNIK Sposoby wysyłki
        If Not CzyIstniejeSlownik("Sposób wysyłki towaru") AndAlso Not CzyIstniejePoleWlase(Myconn.SqlConn, PolaWlasneTypEnum.Slownik, "Sposób wysyłki towaru", Typy) Then
            If MsgBox("Czy założyć słownik sposobu wysyłki towaru oraz pole własne dla FS/WZ sposobu wysyłki towaru ?",
                      MsgBoxStyle.YesNo, "Pytanie pole własne/słownik: Sposób wysyłki towaru") = MsgBoxResult.Yes Then
                Dim tr As SqlClient.SqlTransaction = Nothing
                ReDim sql(-1)
                ' Fifteen slots for six types: one dictionary row, one field row per type and
                ' eight dictionary entries, i.e. Typy.Length + 9.
                ReDim Preserve sql(Typy.Length + 8)
                Try
                    ' One free column must exist on all six types, because every created field
                    ' uses the same column name.
                    Dim WolnaKolumna As String = ZnajdzWolnePoleWlasne(Myconn.SqlConn, PolaWlasneTypEnum.Slownik, Typy)
                    If WolnaKolumna.Length > 0 Then
                        tr = Myconn.SqlConn.BeginTransaction
                        ResTr = True
                        ' Ids are reserved inside the transaction: one dictionary id, one field id
                        ' per type and eight entry ids; a result of 0 or less stops this step with
                        ' an error.
                        NoweId = tbl_insIdent_max_id(Myconn.SqlConn, "sl__Slownik", 1, tr)
                        PierwszeIdPola = tbl_insIdent_max_id(Myconn.SqlConn, "pw_Pole", Typy.Length, tr)
                        PierwszeIdWpisu = tbl_insIdent_max_id(Myconn.SqlConn, "sl_Wlasny", 8, tr)
                        If NoweId > 0 AndAlso PierwszeIdPola > 0 AndAlso PierwszeIdWpisu > 0 Then
                            ord = 0
                            sql(ord) = "INSERT INTO dbo.sl__Slownik (sl_Id,sl_Nazwa,sl_Opis,sl_Programy) VALUES (" & NoweId.ToString & ",'Sposób wysyłki towaru','Słownik zawiera możliwe sposoby wysyłki towaru odbiór własny/transport własny/kurierzy',4097)"
                            ord += 1
                            For Each TypObiektu In Typy
                                ' Field ids run PierwszeIdPola + ord - 1, with ord starting at 1.
                                ' With PierwszeIdPola = 120 the six fields get 120 to 125, matching
                                ' the Typy.Length ids reserved above.
                                sql(ord) = "INSERT INTO dbo.pw_Pole (pwp_Id,pwp_TypObiektu,pwp_Pole,pwp_Typ,pwp_Format,pwp_Nazwa,pwp_RodzajSlownika,pwp_Wymagane,pwp_IdSlownika,pwp_Select,pwp_SortSelect) VALUES (" &
                                    (PierwszeIdPola + ord - 1).ToString & "," & TypObiektu.ToString & "," & str2sqlQuot(WolnaKolumna, False) & ",5,0,'Sposób wysyłki towaru',0,0," & NoweId.ToString & ",'SELECT sw_Id, sw_Nazwa FROM sl_Wlasny WHERE sw_SlownikId = " & NoweId.ToString & "',0)"
                                If Myconn.GTWersja >= 4400 Then 'od wersji 4.401 dla kazdego pola własnego należy utworzyć dostępność na każdym typie dokumentu
                                    sql(ord) += Environment.NewLine + "INSERT INTO dbo.pw_RelacjaDokDef (pwr_IdPwp,pwr_IdDokDef,pwr_Dostepne) VALUES (" & (PierwszeIdPola + ord - 1).ToString & ",0,1)"
                                End If
                                ord += 1
                            Next
                            sql(ord) = "INSERT INTO dbo.sl_Wlasny (sw_Id,sw_SlownikId,sw_Nazwa) VALUES (" & PierwszeIdWpisu.ToString & "," & NoweId.ToString & ",'Odbiór własny')"
                            ord += 1
                            sql(ord) = "INSERT INTO dbo.sl_Wlasny (sw_Id,sw_SlownikId,sw_Nazwa) VALUES (" & (PierwszeIdWpisu + 1).ToString & "," & NoweId.ToString & ",'Transport własny')"
                            ord += 1
                            sql(ord) = "INSERT INTO dbo.sl_Wlasny (sw_Id,sw_SlownikId,sw_Nazwa) VALUES (" & (PierwszeIdWpisu + 2).ToString & "," & NoweId.ToString & ",'DHL')"
                            ord += 1
                            sql(ord) = "INSERT INTO dbo.sl_Wlasny (sw_Id,sw_SlownikId,sw_Nazwa) VALUES (" & (PierwszeIdWpisu + 3).ToString & "," & NoweId.ToString & ",'UPS')"
                            ord += 1
                            sql(ord) = "INSERT INTO dbo.sl_Wlasny (sw_Id,sw_SlownikId,sw_Nazwa) VALUES (" & (PierwszeIdWpisu + 4).ToString & "," & NoweId.ToString & ",'GLS')"
                            ord += 1
                            sql(ord) = "INSERT INTO dbo.sl_Wlasny (sw_Id,sw_SlownikId,sw_Nazwa) VALUES (" & (PierwszeIdWpisu + 5).ToString & "," & NoweId.ToString & ",'Schenker')"

                            ord += 1
                            sql(ord) = "INSERT INTO dbo.sl_Wlasny (sw_Id,sw_SlownikId,sw_Nazwa) VALUES (" & (PierwszeIdWpisu + 6).ToString & "," & NoweId.ToString & ",'Siódemka')"
                            ord += 1
                            sql(ord) = "INSERT INTO dbo.sl_Wlasny (sw_Id,sw_SlownikId,sw_Nazwa) VALUES (" & (PierwszeIdWpisu + 7).ToString & "," & NoweId.ToString & ",'Poczta Polska')"
                            ord += 1
                            ResTr = sql_Exec(Myconn.SqlConn, ResTr, sql, "Błąd dodania słownia wysyłki", tr)
                            If ResTr Then
                                tr.Commit()
                                ' VInt5 gets the first field id, the one for Typy(0) = -2, which
                                ' is the copy PodajNazwePola finds in FSPolaWlasne.
                                konf.VInt5 = PierwszeIdPola '- konf.VInt5 przechowuje Id pola własnego "Sposób wysyłki"
                                konf.WriteConfig()
                            Else
                                tr.Rollback()
                            End If
                        Else
                            blad("Błąd tabeli identyfikatorów")
                            ResTr = False
                        End If
                    Else
                        blad("Nie udało się znaleźć wolnego pola własnego dla wszystkich typów dokumentów")
                        ResTr = False
                    End If
                Catch ex As Exception
                    blad("Błąd dodania słownika wysyłki", ex)
                    Try
                        If Not tr Is Nothing Then tr.Rollback()
                    Catch ex1 As Exception
                    End Try
                End Try
            End If
        Else
            blad("Pole własne/słownik: Sposób wysyłki towaru istnieje, więc nie zakładam")
        End If
        ' The catalogues are reloaded after each step so the arrays list the new field before the
        ' next step and before the program uses it.
        Call Init_Form()
        '***************** NUMER LISTU WYSYŁKOWEGO **************************************
        If ResTr Then
            ' The waybill field is created on the same six types; its id is stored only when
            ' positive.
            NoweId = ZalozPoleWlasne(Myconn.SqlConn, PolaWlasneTypEnum.Tekst, "Numer Listu Przewozowego", "FS/WZ", Typy, False, False, True, 0, -1, "", Nothing)
            If NoweId > 0 Then
                konf.VInt6 = NoweId
                konf.WriteConfig()
            End If
        End If
        Call Init_Form()
        '******************************* Status wysyłki powiadomienia ZKtki ********************
        If ResTr Then
            ' The list of this field is read from ralsaza_OpisStatusuWysylki, which Form1_Start
            ' creates before this method runs.
            NoweId = ZalozPoleWlasne(Myconn.SqlConn, PolaWlasneTypEnum.SQL, "Status Wysyłki Powiadomienia", "ZK", New Integer() {-8}, False, False, False, 0, -1, "SELECT sle_Id, sle_Opis FROM dbo.ralsaza_OpisStatusuWysylki ORDER BY sle_Id", 2)
            If NoweId > 0 Then
                konf.VInt3 = NoweId
                konf.WriteConfig()
            End If
        End If
        Call Init_Form()
        '****************** Email maila WYsylanego emaila
        If ResTr Then
            NoweId = ZalozPoleWlasne(Myconn.SqlConn, PolaWlasneTypEnum.Tekst, "Adres E-mail Powiadomienia ZK", "ZK", New Integer() {-8}, False, False, True, 0, -1, "", Nothing)
            If NoweId > 0 Then
                konf.VInt4 = NoweId
                konf.WriteConfig()
            End If
        End If
        Call Init_Form()
        '****************** Email klienta Emaila WYsylanego email
        If ResTr Then
            If Ok Then
                NoweId = ZalozPoleWlasne(Myconn.SqlConn, PolaWlasneTypEnum.Tekst, "Adres E-mail Powiadomienia", "Kontrahenta", New Integer() {-12}, False, False, True, 0, -1, "", Nothing)
                If NoweId > 0 Then
                    konf.VInt2 = NoweId
                    konf.WriteConfig()
                End If
            Else
                ' A built-in contractor field is used instead; the returned number is matched
                ' against kh_Pole plus that number in the reloaded KhPolaWlasne, so 3 gives
                ' kh_Pole3 and VInt2 becomes its id -3.
                NoweId = ZalozPoleWlasne(Myconn.SqlConn, PolaWlasneTypEnum.StandardoweKontrahenci, "Adres E-mail", "Kontrahenta", New Integer() {-12}, False, False, True, 0, -1, "", Nothing)
                If NoweId > 0 AndAlso Init_Form() Then
                    For Each Pw As PolaWlasne In KhPolaWlasne
                        If Pw.PoleSQL = "kh_Pole" + NoweId.ToString Then
                            konf.VInt2 = Pw.IDPola
                            konf.WriteConfig()
                            Exit For
                        End If
                    Next
                End If
            End If
        End If
        konf.VBool3 = True
        konf.WriteConfig()
    End Sub
    ''' <summary>
    ''' True only when the query succeeds and finds a dictionary with exactly this trimmed name; a
    ''' failed query counts as not found.
    ''' </summary>
    Private Function CzyIstniejeSlownik(ByVal NazwaSlownika As String) As Boolean
        Dim Wynik As Boolean = False
        Dim Dt As New DataTable
        If sql_Select(Myconn.SqlConn, True, Dt, "SELECT * FROM dbo.sl__Slownik WHERE sl_Nazwa=" & str2sqlQuot(NazwaSlownika.Trim, False), "Błąd sprawdzania obecności Słownika") AndAlso Dt.Rows.Count > 0 Then
            Wynik = True
        Else
            Wynik = False
        End If
        Return Wynik
    End Function
    ''' <summary>
    ''' Returns the start date parsed from konf2.VStr4, or the fixed fallback date when it is empty
    ''' or does not parse.
    ''' </summary>
    Private Function PodajDateZamowienStart() As DateTime
        Dim _Wartosc As DateTime = New DateTime(1980, 1, 1)
        If Not String.IsNullOrEmpty(konf2.VStr4) AndAlso konf2.VStr4.Length > 0 AndAlso IsDate(konf2.VStr4) AndAlso DateTime.TryParse(konf2.VStr4, _Wartosc) Then
        Else
            _Wartosc = New DateTime(1980, 1, 1)
        End If
        PodajDateZamowienStart = _Wartosc
    End Function
#End Region


    ''' <summary>
    ''' Praca z przyciskiem Wysyłka powiadomien przyjęcia zamówienia
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub bt_ZamPotw_Click(sender As Object, e As EventArgs) Handles bt_ZamPotw.Click
        ' Configuration and copy count are checked first; a failing check shows a message and
        ' sends nothing.
        If Not CzyKonfiguracjaOK() Then
            blad("Program nie został skonfigurowany. Wysyłka maili nie jest możliwa. Bez poprawnej konfiguracji nie może działać prawidłowo.")
            Exit Sub
        End If
        If IloscProcesowProgramu() > 1 Then
            blad("Pracuje więcej kopii programu na tym stanowisku. Wysyłka nie jest możliwa.")
            Exit Sub
        End If
        ' The checkbox is inverted into CzyAutomat: checked shows a message box for each failed
        ' order, unchecked gathers the errors and mails them to the error recipient. The grids are
        ' refreshed afterwards so sent orders leave the list.
        WysylkaPowiadomien(2, Not ch_blady.Checked)
        Call lb_odswiez_LinkClicked(Nothing, Nothing)
    End Sub
    Private Sub bt_ZamReal_Click(sender As Object, e As EventArgs) Handles bt_ZamReal.Click
        ' The stage-3 and stage-4 buttons also refuse when their stage is switched off, the same
        ' switches that make WysylkaPotwierdzenia skip that status.
        If Not konf.VBool1 Then
            blad("Wysyłka potwierdzeń realizacji jest wyłączona w konfiguracji programu")
            Exit Sub
        End If
        If Not CzyKonfiguracjaOK() Then
            blad("Program nie został skonfigurowany. Wysyłka maili nie jest możliwa. Bez poprawnej konfiguracji nie może działać prawidłowo.")
            Exit Sub
        End If
        If IloscProcesowProgramu() > 1 Then
            blad("Pracuje więcej kopii programu na tym stanowisku. Wysyłka nie jest możliwa.")
            Exit Sub
        End If
        WysylkaPowiadomien(3, Not ch_blady.Checked)
        Call lb_odswiez_LinkClicked(Nothing, Nothing)
    End Sub
    Private Sub bt_zamFS_Click(sender As Object, e As EventArgs) Handles bt_zamFS.Click
        If Not konf.VBool2 Then
            blad("Wysyłka potwierdzeń o wydaniu towaru jest wyłączona w konfiguracji programu")
            Exit Sub
        End If
        If Not CzyKonfiguracjaOK() Then
            blad("Program nie został skonfigurowany. Wysyłka maili nie jest możliwa. Bez poprawnej konfiguracji nie może działać prawidłowo.")
            Exit Sub
        End If
        If IloscProcesowProgramu() > 1 Then
            blad("Pracuje więcej kopii programu na tym stanowisku. Wysyłka nie jest możliwa.")
            Exit Sub
        End If
        WysylkaPowiadomien(4, Not ch_blady.Checked)
        Call lb_odswiez_LinkClicked(Nothing, Nothing)
    End Sub


#Region "Załadowanie i wypełnianie danych do kontrolek"
    ''' <summary>
    ''' Runs only after start-up and only with a complete configuration; reloads the log and then
    ''' the order list.
    ''' </summary>
    Private Sub lb_odswiez_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lb_odswiez.LinkClicked
        If Not PrgInit Then Exit Sub
        If CzyKonfiguracjaOK() = False Then
            blad("Program nie jest skonfigurowany. Nie jest możliwe załadowanie listy dokumentów")
            Exit Sub
        End If
        reload_log() 'Zawsze odświeża dane log
        reload_ZK() 'Przeładowuje dane zamówień

    End Sub
    ''' <summary>
    ''' Fills the log grid for the chosen range. The end is widened to 23:59:59 so the last day
    ''' counts in full. Status combo index 0 shows all rows and index n filters eml_Status = n - 1,
    ''' so index 1 gives status 0 and index 2 status 1. Kind and status are turned into text in SQL.
    ''' </summary>
    Private Sub reload_log()
        Dim SQL As String
        Dim Col As DataColumn
        Dim KoniecOkresu = New DateTime(WybranyOkres.DataDo.Year, WybranyOkres.DataDo.Month, WybranyOkres.DataDo.Day, 23, 59, 59)
        If Not PrgInit Then Exit Sub
        SQL = "SELECT eml_DateTime, eml_dokNrPelny, adrh_Nazwa, CASE WHEN eml_Status=1 THEN 'OK' ELSE 'BŁĄD' END as Status, " & vbNewLine
        SQL += "CASE eml_Rodzaj WHEN 1 THEN 'Nie wysyłać' WHEN 2 THEN 'Przyjęcie' WHEN 3 THEN 'Zatwierdzenie' WHEN 4 THEN 'Realizacji' WHEN 5 THEN 'Wysłano kompet' END as Rodzaj, " & vbNewLine
        SQL += "eml_Info " & vbNewLine
        SQL += "FROM dbo.ralsaza_LogWysylkiEmail L LEFT JOIN dbo.ralsaza_OpisStatusuWysylki O ON L.eml_Rodzaj=sle_Id LEFT JOIN dbo.adr_Historia A ON L.eml_dokPlatnikAdreshId=A.adrh_id " & vbNewLine
        SQL += "WHERE eml_DateTime BETWEEN " & dt2str(WybranyOkres.DataOd, Daty2StrEnum.Dt2StrSQL) & " AND " & dt2str(KoniecOkresu, Daty2StrEnum.Dt2StrSQLCzas) &
            If(cmb_log_Status.SelectedIndex > 0, " AND eml_Status=" + (cmb_log_Status.SelectedIndex - 1).ToString, "") & " " & vbNewLine
        SQL += "ORDER BY eml_DateTime DESC"
        If sql_Select(Myconn.SqlConn, True, DTLog, SQL, "Błąd odczytu LOGu wysyłki") Then
            dg_log.DataSource = DTLog
            ' Every column is hidden and read-only first; only the six listed are then shown,
            ' sharing the width by their fill weights.
            For Each Col In DTLog.Columns
                dg_log.Columns(Col.ColumnName).Visible = False
                dg_log.Columns(Col.ColumnName).ReadOnly = True
            Next
            dg_log.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            dg_log.Columns("eml_DateTime").Visible = True
            dg_log.Columns("eml_DateTime").HeaderText = "Data wyst."
            dg_log.Columns("eml_DateTime").DisplayIndex = 0
            dg_log.Columns("eml_DateTime").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            dg_log.Columns("eml_DateTime").Resizable = DataGridViewTriState.NotSet
            dg_log.Columns("eml_DateTime").Width = 110
            dg_log.Columns("eml_DateTime").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            dg_log.Columns("eml_dokNrPelny").Visible = True
            dg_log.Columns("eml_dokNrPelny").HeaderText = "Numer ZK"
            dg_log.Columns("eml_dokNrPelny").FillWeight = 120
            dg_log.Columns("eml_dokNrPelny").DisplayIndex = 1
            dg_log.Columns("eml_dokNrPelny").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            dg_log.Columns("adrh_Nazwa").Visible = True
            dg_log.Columns("adrh_Nazwa").HeaderText = "Firma"
            dg_log.Columns("adrh_Nazwa").FillWeight = 200
            dg_log.Columns("adrh_Nazwa").DisplayIndex = 2

            dg_log.Columns("Rodzaj").Visible = True
            dg_log.Columns("Rodzaj").HeaderText = "Rodzaj"
            dg_log.Columns("Rodzaj").FillWeight = 90
            dg_log.Columns("Rodzaj").DisplayIndex = 3
            dg_log.Columns("Rodzaj").DefaultCellStyle.Format = "###,###,###,##0.00"
            dg_log.Columns("Rodzaj").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            dg_log.Columns("Status").Visible = True
            dg_log.Columns("Status").HeaderText = "Status"
            dg_log.Columns("Status").FillWeight = 65
            dg_log.Columns("Status").DisplayIndex = 4
            dg_log.Columns("Status").DefaultCellStyle.Format = "###,###,###,##0.00"
            dg_log.Columns("Status").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            dg_log.Columns("eml_Info").Visible = True
            dg_log.Columns("eml_Info").HeaderText = "Uwagi"
            dg_log.Columns("eml_Info").FillWeight = 380
            dg_log.Columns("eml_Info").DisplayIndex = 5
            dg_log.Columns("eml_Info").DefaultCellStyle.Format = "###,###,###,##0.00"
            dg_log.Columns("eml_Info").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        Else
            DTLog.Rows.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Fills the order grid with orders waiting for the stage chosen in cmb_ZamowieniaCzekajace
    ''' (index + 1, so index 0 is every stage). With CzyAutomat False, SQL_CoDoWysylki adds the
    ''' display columns used here; an empty query string, for example from an unparsable start date,
    ''' leaves the grid emptied.
    ''' </summary>
    Private Sub reload_ZK()
        Dim SQL As String
        Dim Col As DataColumn
        SQL = SQL_CoDoWysylki(cmb_ZamowieniaCzekajace.SelectedIndex + 1, False)
        If Not String.IsNullOrEmpty(SQL) AndAlso
        sql_Select(Myconn.SqlConn, True, DTZam, SQL, "Błąd odczytu danych o zamówieniach") Then

            dg_zam.DataSource = DTZam
            For Each Col In DTZam.Columns
                dg_zam.Columns(Col.ColumnName).Visible = False
                dg_zam.Columns(Col.ColumnName).ReadOnly = True
            Next
            dg_zam.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            dg_zam.Columns("dok_DataWyst").Visible = True
            dg_zam.Columns("dok_DataWyst").HeaderText = "Data wyst."
            dg_zam.Columns("dok_DataWyst").DisplayIndex = 0
            dg_zam.Columns("dok_DataWyst").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            dg_zam.Columns("dok_DataWyst").Resizable = DataGridViewTriState.NotSet
            dg_zam.Columns("dok_DataWyst").Width = 80
            dg_zam.Columns("dok_DataWyst").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            dg_zam.Columns("dok_NrPelny").Visible = True
            dg_zam.Columns("dok_NrPelny").HeaderText = "Numer ZK"
            dg_zam.Columns("dok_NrPelny").FillWeight = 140
            dg_zam.Columns("dok_NrPelny").DisplayIndex = 1
            dg_zam.Columns("dok_NrPelny").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            dg_zam.Columns("dok_NrPelnyOryg").Visible = True
            dg_zam.Columns("dok_NrPelnyOryg").HeaderText = "Numer Klienta"
            dg_zam.Columns("dok_NrPelnyOryg").FillWeight = 150
            dg_zam.Columns("dok_NrPelnyOryg").DisplayIndex = 2
            dg_zam.Columns("adrh_Nazwa").Visible = True
            dg_zam.Columns("adrh_Nazwa").HeaderText = "Firma"
            dg_zam.Columns("adrh_Nazwa").FillWeight = 150
            dg_zam.Columns("adrh_Nazwa").DisplayIndex = 3
            dg_zam.Columns("dok_WartBrutto").Visible = True
            dg_zam.Columns("dok_WartBrutto").HeaderText = "Wart.brutto"
            dg_zam.Columns("dok_WartBrutto").DisplayIndex = 4
            dg_zam.Columns("dok_WartBrutto").DefaultCellStyle.Format = "###,###,###,##0.00"
            dg_zam.Columns("dok_WartBrutto").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            dg_zam.Columns("dok_WartBrutto").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            dg_zam.Columns("dok_WartBrutto").Resizable = DataGridViewTriState.NotSet
            dg_zam.Columns("dok_WartBrutto").Width = 100

            dg_zam.Columns("StatusWys").Visible = True
            dg_zam.Columns("StatusWys").HeaderText = "Co wysłać"
            dg_zam.Columns("StatusWys").FillWeight = 100
            dg_zam.Columns("StatusWys").DisplayIndex = 5
            dg_zam.Columns("StatusWys").DefaultCellStyle.Format = "###,###,###,##0.00"
            dg_zam.Columns("StatusWys").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            dg_zam.Columns("dok_Real").Visible = True
            dg_zam.Columns("dok_Real").HeaderText = "Realizacja dok."
            dg_zam.Columns("dok_Real").DisplayIndex = 6
            dg_zam.Columns("dok_Real").DefaultCellStyle.Format = "###,###,###,##0.00"
            dg_zam.Columns("dok_Real").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            dg_zam.Columns("dok_Real").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            dg_zam.Columns("dok_Real").Width = 140
            dg_zam.Columns("ZKEmail").Visible = True
            dg_zam.Columns("ZKEmail").HeaderText = "E-mail"
            dg_zam.Columns("ZKEmail").FillWeight = 120
            dg_zam.Columns("ZKEmail").DisplayIndex = 7
            dg_zam.Columns("ZKEmail").DefaultCellStyle.Format = "###,###,###,##0.00"
            dg_zam.Columns("ZKEmail").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        Else
            DTZam.Rows.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Builds the list of orders due for a notice of the given kind: 1 any stage, 2 acceptance, 3
    ''' readiness, 4 goods issued. Every kind requires type 16 documents issued on or after the
    ''' start date in konf2.VStr4, within the chosen warehouses, with at least one usable e-mail.
    ''' Display columns are added only when CzyAutomat is False. An empty string comes back for a
    ''' bad kind or start date.
    ''' </summary>
    Private Function SQL_CoDoWysylki(ByVal rodzaj As Byte, ByVal CzyAutomat As Boolean) As String
        Dim SQLQry As String = ""
        If rodzaj < 1 Or rodzaj > 4 Then
            If Not CzyAutomat Then blad("Błąd wersji wysyłki")
            zapisz_log("Błąd wersji wysyłki", False)
            Return ""
        End If
        Dim _dt As DateTime
        If Not DateTime.TryParse(konf2.VStr4, _dt) Then
            If Not CzyAutomat Then blad("Błąd ustawienia daty startowej wysyłki potwierdzeń zamówień")
            zapisz_log("Błąd ustawienia daty startowej wysyłki potwierdzeń zamówieńe", False)
            Return ""
        End If

        SQLQry = "SELECT D.dok_Id, D.dok_NrPelny, "
        If Not CzyAutomat Then
            SQLQry += "D.dok_DataWyst, ISNULL (D.dok_NrPelnyOryg,'') as dok_NrPelnyOryg, D.dok_WartNetto, D.dok_WartBrutto, D.dok_Status, D.dok_StatusEx, ISNULL (A.adrh_Nazwa,'') as adrh_Nazwa, " & vbNewLine
            SQLQry += "ISNULL (DF.dok_NrPelny,ISNULL (DW.dok_NrPelny,'')) as dok_Real, " & vbNewLine
            SQLQry += "CASE ISNULL (PW." & PodajNazwePola(IdPolaEnum.ZamowienieStatus).PoleSQL & ",-1) " &
                      "WHEN 1 THEN 'Nie wysyłać' WHEN 2 THEN 'O zgłoszeniu' WHEN 3 THEN 'O zatwierdzeniu' WHEN 4 THEN 'O realizacji' WHEN 5 THEN 'Wysłano kompet' END as StatusWys, " & vbNewLine
        End If
        ' ZKEmail follows the same order as WysylkaPotwierdzenia: the order's e-mail field, then
        ' the contractor field, then kh_EMail only when VBool4 is on.
        SQLQry += "CASE WHEN LEN (ISNULL (PW." & PodajNazwePola(IdPolaEnum.ZamowienieEmail).PoleSQL & ",''))>0 THEN ISNULL (PW." & PodajNazwePola(IdPolaEnum.ZamowienieEmail).PoleSQL & ",'') ELSE " & vbNewLine
        If konf.VBool4 Then
            SQLQry += "CASE WHEN LEN (ISNULL (PK." & PodajNazwePola(IdPolaEnum.KontrahentEmail).PoleSQL & ",''))>0 THEN ISNULL (PK." & PodajNazwePola(IdPolaEnum.KontrahentEmail).PoleSQL & ",'') ELSE " & vbNewLine
            SQLQry += "ISNULL (KH.kh_EMail,'') END "
        Else
            SQLQry += "ISNULL (PK." & PodajNazwePola(IdPolaEnum.KontrahentEmail).PoleSQL & ",'') "
        End If
        SQLQry += " END as ZKEmail, ISNULL (PW." & PodajNazwePola(IdPolaEnum.ZamowienieStatus).PoleSQL & ",-1) as StatusWysId " & vbNewLine
        SQLQry += "FROM dbo.dok__Dokument D LEFT JOIN dbo.dok__Dokument DW ON (DW.dok_id=D.dok_DoDokId AND DW.dok_Typ=11) LEFT JOIN dbo.dok__Dokument DF ON (D.dok_id=DF.dok_DoDokId AND DF.dok_typ IN (2,4,21))" & vbNewLine
        SQLQry += "LEFT JOIN dbo.pw_Dane PW ON PW.pwd_IdObiektu=D.dok_id AND PW.pwd_TypObiektu=-8 " & vbNewLine
        SQLQry += "LEFT JOIN fl_Wartosc AS FL ON D.dok_Id=FL.flw_IdObiektu AND FL.flw_IdGrupyFlag = 8 " & vbNewLine
        If Not CzyAutomat Then
            SQLQry += "LEFT JOIN dbo.adr_Historia A ON D.dok_PlatnikAdreshId=A.adrh_id "
        End If
        SQLQry += "LEFT JOIN dbo.kh__Kontrahent KH ON KH.kh_id=D.dok_PlatnikId " & vbNewLine
        If PodajNazwePola(IdPolaEnum.KontrahentEmail).IDPola < 0 Then
            SQLQry += "LEFT JOIN dbo.kh__Kontrahent PK ON PK.kh_id=D.dok_PlatnikId"
        Else
            SQLQry += "LEFT JOIN dbo.pw_Dane PK ON PK.pwd_IdObiektu=D.dok_PlatnikId AND PK.pwd_TypObiektu=-12"
        End If
        SQLQry += " " & vbNewLine
        ' The warehouse list "-1" means no warehouse filter; any other value is turned by
        ' Wybor_Opcji.Str2IdSQL into an IN list of dok_MagID.
        SQLQry += "WHERE (D.dok_Typ=16 AND D.dok_DataWyst>=" & dt2str(_dt, Daty2StrEnum.Dt2StrSQL) &
            If(konf2.VStrL8 = "-1", "", " AND D.dok_MagID IN (" + Wybor_Opcji.Str2IdSQL(konf2.VStrL8) + ")") & ")" &
            " AND (LEN (ISNULL (PK." & PodajNazwePola(IdPolaEnum.KontrahentEmail).PoleSQL & ",''))>0 OR LEN (ISNULL (PW." & PodajNazwePola(IdPolaEnum.ZamowienieEmail).PoleSQL & ",''))>0" _
            + If(konf.VBool4, " OR LEN (ISNULL (KH.kh_EMail,''))>0", "") + ") AND "
        Dim IdFlagiZamow = -1
        Dim IdKategoriaZam = -1
        ' Stage-3 candidates: dok_Status 6, 7 or 8 with notice status 3, narrowed below by the
        ' flag or category.
        Dim FilterZkSql As String = "d.dok_Status IN (6,7,8) AND ISNULL (PW." & PodajNazwePola(IdPolaEnum.ZamowienieStatus).PoleSQL & ",-1)=3"
        Dim SQLZesp As String = ""
        ' A configured flag or category is used only if it is found in the lists loaded by
        ' Init_Form. With both found, an order passes if it has either one; with none found, none.
        If konf.VInt7 > 0 Then 'Sprawdzam filtrowanie po fladze
            For i = 0 To DTFlagiZam.Rows.Count - 1
                If DTFlagiZam.Rows(i)("flg_id") = konf.VInt7 Then
                    IdFlagiZamow = DTFlagiZam.Rows(i)("flg_id")
                    Exit For
                End If
            Next
            If IdFlagiZamow > 0 Then SQLZesp = "ISNULL (FL.flw_IdFlagi,-1)=" & IdFlagiZamow.ToString
        End If
        If konf.VInt8 > 0 Then
            For i = 0 To DtKategorie.Rows.Count - 1
                If DtKategorie.Rows(i)("kat_id") = konf.VInt8 Then
                    IdKategoriaZam = DtKategorie.Rows(i)("kat_id")
                    Exit For
                End If
            Next
            If IdKategoriaZam > 0 Then SQLZesp = If(IdFlagiZamow > 0, "(" & SQLZesp + " OR ", "") & "ISNULL (D.dok_KatId,-1)=" & IdKategoriaZam.ToString & If(IdFlagiZamow > 0, ")", "")
        End If
        ' Example: flag 12 and category 7 both found give ' AND (ISNULL (FL.flw_IdFlagi,-1)=12 OR
        ' ISNULL (D.dok_KatId,-1)=7)'; flag 12 not found with category 0 gives ' AND 1=0', which
        ' selects nothing; both 0 add no condition.
        FilterZkSql += If(konf.VInt7 > 0 Or konf.VInt8 > 0, " AND " & If(SQLZesp.Length > 0, SQLZesp, "1=0"), "")
        ' Kind 2 takes notice status 2. Kind 4 takes dok_Status 8 with notice status 3 or 4 and a
        ' linked FS or WZ, so an order still waiting for its readiness notice can also get the
        ' goods-issued notice. Kind 1 joins all three with OR.
        Select Case rodzaj
            Case 1 '--- Wszystkie zamówienia oczekujące na dowolne powiadomienie
                SQLQry += " d.dok_Status IN (6,7,8) AND (ISNULL (PW." & PodajNazwePola(IdPolaEnum.ZamowienieStatus).PoleSQL & ",-1)=2 " & vbNewLine
                SQLQry += "OR (" + FilterZkSql + ")"
                SQLQry += "OR (d.dok_Status=8 AND ISNULL (PW." & PodajNazwePola(IdPolaEnum.ZamowienieStatus).PoleSQL & ",-1) IN (3,4) AND (NOT DF.dok_Id IS NULL OR NOT DW.dok_Id IS NULL)) ) " & vbNewLine
            Case 2 '-- Potwierdzanie przyjęcia zamówienia
                SQLQry += " d.dok_Status IN (6,7,8) AND ISNULL (PW." & PodajNazwePola(IdPolaEnum.ZamowienieStatus).PoleSQL & ",-1)=2"
            Case 3 ' Potwierdzanie gotowości do realizacji
                SQLQry += " " + FilterZkSql
            Case 4
                SQLQry += " d.dok_Status=8 AND ISNULL (PW." & PodajNazwePola(IdPolaEnum.ZamowienieStatus).PoleSQL & ",-1) IN (3,4) AND (NOT DF.dok_Id IS NULL OR NOT DW.dok_Id IS NULL)"
            Case Else
                SQLQry = ""
        End Select
        ' Oldest orders first, then by warehouse and number, so sending follows issue order.
        SQLQry += " " & vbNewLine & " ORDER BY D.dok_DataWyst, D.dok_MagId, D.dok_Nr"
        Return SQLQry
    End Function
#End Region
#Region "Reakcja na wybory kombo"
    Private Sub cmb_ZamowieniaCzekajace_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cmb_ZamowieniaCzekajace.SelectedIndexChanged
        ' Ignored during start-up, when Form1_Start sets SelectedIndex before the settings are
        ' loaded.
        If Not PrgInit Then Exit Sub
        reload_ZK()
    End Sub
    Private Sub cmb_log_Status_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_log_Status.SelectedIndexChanged
        If Not PrgInit Then Exit Sub
        reload_log()
    End Sub
#End Region
    ''' <summary>
    ''' Wykonje wysyłkę powiadomień Email
    ''' </summary>
    ''' <param name="Rodzaj">Rodzaj wysyłki: 2 -Przyjęcie zamówienia, 3- Przechodzi do realizacji, 4- Zamówienie wydane</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function WysylkaPowiadomien(ByVal Rodzaj As Byte, ByVal CzyAutomat As Boolean) As Boolean
        ' Sends one kind of notice to each order SQL_CoDoWysylki returns, calling
        ' WysylkaPotwierdzenia with defaults so templates and SMTP data come from the settings.
        ' Rows with an empty ZKEmail are skipped. Each result is logged without a date; errors are
        ' shown per order when CzyAutomat is False, or gathered and mailed once when it is True.
        ' In window mode a progress bar and an abort button are shown while it runs.
        Dim ok As Boolean = True
        Dim dtDok As New DataTable
        Dim SQL As String
        Dim emailDo As String
        Dim dok_id As Integer
        Dim tytul As String = ""
        Dim BladWysylki As String
        Dim komunikat As String
        Dim BledyTresc As String = ""
        If Not (SynchAutomatZK Or SynchAutomatALL) Then
            pg1.Value = 0
            pg1.Visible = True
            bt_przerwij_wysylke.Visible = True
            Application.DoEvents()
        End If
        ' The title appears only in log lines and the error mail, not in the customer's message.
        Select Case Rodzaj
            Case 2 : tytul = "Potwierdzenie złożenia zamówienia"
            Case 3 : tytul = "Potwierdzenie gotowości realizacji"
            Case 4 : tytul = "Potwierdzenie wysyłki towaru"
            Case Else : tytul = "Jakaś dziwna wersja wysyłki"
        End Select
        SQL = SQL_CoDoWysylki(Rodzaj, CzyAutomat)
        If sql_Select(Myconn.SqlConn, True, dtDok, SQL) Then
            Dim row As DataRow
            Dim i As Integer = 1
            Dim poz As Integer = dtDok.Rows.Count
            PrzerwijWysylke = False
            For Each row In dtDok.Rows
                dok_id = row("dok_id")
                emailDo = ""
                ' The address logged here is the query's ZKEmail; WysylkaPotwierdzenia picks its
                ' recipient again from the order by the same rules.
                If Not IsDBNull(row("ZKEmail")) AndAlso Not String.IsNullOrEmpty(row("ZKEmail").ToString.Trim) Then
                    emailDo = row("ZKEmail").ToString.Trim
                    komunikat = row("dok_NrPelny").ToString
                    BladWysylki = WysylkaPotwierdzenia(dok_id, Rodzaj)
                    If BladWysylki.Length > 0 Then
                        zapisz_log("BŁĄD: Zamówienie: " + komunikat + " " & tytul & "  Email: " + emailDo + vbNewLine & "   " & BladWysylki, False)
                        ok = False
                        BledyTresc = BledyTresc + "BŁĄD: Zamówienie: " + komunikat + " " & tytul & "  Email: " + emailDo + vbNewLine & "     " & BladWysylki
                        If Not CzyAutomat Then blad("BŁĄD: Zamówienie: " + komunikat + " " & tytul & "  Email: " + emailDo + vbNewLine & BladWysylki)
                    Else
                        zapisz_log("Zamówienie: " + komunikat + " " & tytul & "  Email: " + emailDo, False)
                    End If
                End If
                If Not (SynchAutomatZK Or SynchAutomatALL) Then
                    ' Progress counts every row, skipped ones too: row 3 of 8 gives Int(37.5) =
                    ' 37. DoEvents lets the abort button set PrzerwijWysylke, which ends the loop
                    ' after the current order.
                    pg1.Value = If(Int(i / poz * 100) > 100, 100, Int(i / poz * 100))
                    Application.DoEvents()
                    If PrzerwijWysylke Then Exit For
                End If
                i += 1
            Next
            ' Gathered errors are mailed through WyslijInfoEmail and the result is reset to True,
            ' so a caller sees False only when the order list could not be read.
            If Not ok AndAlso CzyAutomat Then
                WyslijInfoEmail("Błąd wysyłki: " + tytul, BledyTresc)
                ok = True
            End If
        Else
            ' A failed list query is reported, logged, and when unattended the day's log is mailed
            ' at once.
            If Not CzyAutomat Then blad("Błąd odczytu danych o zamówieniach do wysyłki powiadomień. Tryb: " + Rodzaj.ToString)
            zapisz_log("Błąd odczytu danych o zamówieniach do wysyłki powiadomień. Tryb: " + Rodzaj.ToString, False)
            If SynchAutomatZK Or SynchAutomatALL Then WyslijLogEmail()
            ok = False
        End If
        If Not (SynchAutomatZK Or SynchAutomatALL) Then
            pg1.Value = 100
            Application.DoEvents()
            pg1.Visible = False
            bt_przerwij_wysylke.Visible = False
        End If
        Return ok
    End Function

    Private Sub bt_przerwij_wysylke_Click(sender As Object, e As EventArgs) Handles bt_przerwij_wysylke.Click
        PrzerwijWysylke = True
    End Sub

    ''' <summary>
    ''' Closes the connection and clears the pools before ending the process; errors while closing
    ''' are ignored.
    ''' </summary>
    Private Sub bt_koniec_Click(sender As Object, e As EventArgs) Handles bt_koniec.Click
        Try
            Myconn.SqlConn.Close()
            SqlClient.SqlConnection.ClearAllPools()
        Catch ex As Exception

        End Try
        End
    End Sub
End Class
