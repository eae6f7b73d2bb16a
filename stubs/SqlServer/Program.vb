' Stand-in for SQL Server (not SQL Server): listens on 127.0.0.1 and speaks the part of the TDS
' protocol that Mono's System.Data.SqlClient uses, keeping the data in a SQLite file.
'
' SqlServer --port 14330 --db data/milevex.db --user milevex --password milevex
'           --schema db/schema.sql [--data db/data.sql] [--reset] [--winuser DOMAIN\user --winpassword pw]
' --winuser/--winpassword: the Windows account that integrated-security logins (NTLM) may use.
' --reset deletes the database file and creates it anew from the schema and data files.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Module Program

    Public Options As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"port", "14330"}, {"db", "milevex.db"}, {"user", "milevex"}, {"password", "milevex"},
        {"schema", ""}, {"data", ""}, {"database", "MILEVEX"}}

    Function Main(args As String()) As Integer
        Dim reset As Boolean = False
        Dim i As Integer = 0
        While i < args.Length
            Dim a As String = args(i).TrimStart("-"c)
            If a.Equals("reset", StringComparison.OrdinalIgnoreCase) Then
                reset = True
            ElseIf i + 1 < args.Length Then
                Options(a) = args(i + 1)
                i += 1
            End If
            i += 1
        End While

        If Options("schema") <> "" Then
            Dim schema As String = IO.File.ReadAllText(Options("schema"))
            TSql.LoadTextColumns(schema) : TSql.LoadProcedures(schema)
        End If
        If reset Then
            Database.Create(Options("db"), Options("schema"), Options("data"))
        End If

        Dim listener As New TcpListener(IPAddress.Loopback, CInt(Options("port")))
        listener.Start()
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" & Options("port") & " (" & Options("db") & ")")
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim t As New Thread(Sub() Call New TdsSession(client).Run()) With {.IsBackground = True}
            t.Start()
        Loop
    End Function

End Module
