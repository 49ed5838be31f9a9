' Stand-in for Microsoft SQL Server, not the real server: a small TDS 7.4 server for Mono's
' SqlClient that keeps each database in one SQLite file (Mono.Data.Sqlite) and rewrites the T-SQL
' that this project sends into SQLite. It listens on 127.0.0.1 only.
'   SqlServerStub.exe PORT LOGIN PASSWORD DATADIR     serve DATADIR\NAME.sqlite as database NAME
'   SqlServerStub.exe --create NAME DATADIR           create database NAME from gt.sql if missing
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Mono.Data.Sqlite

Module Program
    Public DataDir As String
    Public Login As String
    Public Haslo As String

    Function Main(args As String()) As Integer
        If args.Length = 3 AndAlso args(0) = "--create" Then
            UtworzBaze(args(1), args(2))
            Return 0
        End If
        If args.Length <> 4 Then
            Console.Error.WriteLine("SqlServerStub.exe PORT LOGIN PASSWORD DATADIR | --create NAME DATADIR")
            Return 2
        End If
        Login = args(1)
        Haslo = args(2)
        DataDir = args(3)
        Directory.CreateDirectory(DataDir)
        Dim listener As New TcpListener(IPAddress.Loopback, Integer.Parse(args(0)))
        listener.Start()
        Console.WriteLine("SqlServerStub listening on 127.0.0.1," & args(0))
        Do
            Dim sesja As New Sesja(listener.AcceptTcpClient())
            Dim watek As New Threading.Thread(AddressOf sesja.Obsluz) With {.IsBackground = True}
            watek.Start()
        Loop
    End Function

    ''' <summary>The databases are the .sqlite files of the data folder.</summary>
    Function Bazy() As String()
        Return Directory.GetFiles(DataDir, "*.sqlite").Select(Function(f) Path.GetFileNameWithoutExtension(f)).OrderBy(Function(n) n).ToArray()
    End Function

    Sub UtworzBaze(nazwa As String, katalog As String)
        Directory.CreateDirectory(katalog)
        Dim plik = Path.Combine(katalog, nazwa & ".sqlite")
        If File.Exists(plik) Then Return
        Using conn As New SqliteConnection("Data Source=" & plik)
            conn.Open()
            Using cmd = conn.CreateCommand()
                cmd.CommandText = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "gt.sql"))
                cmd.ExecuteNonQuery()
            End Using
        End Using
        Console.WriteLine("Created " & plik)
    End Sub
End Module
