' Stand-in for the office's SMTP server (not a mail server): accepts mail on 127.0.0.1 and keeps
' each message as an .eml file in a folder, with its envelope sender and recipients on top.
'   Smtp --port 25 --dir data/MAIL
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

''' <summary>
''' Main reads --port and --dir into the shared Folder, then gives each accepted connection to Serve
''' on its own background thread, and every session writes its messages into that one folder.
''' </summary>
Module Program

    Private Folder As String = "MAIL"

    Sub Main(args As String())
        Dim port As Integer = 25
        For i As Integer = 0 To args.Length - 2
            If args(i) = "--port" Then port = CInt(args(i + 1))
            If args(i) = "--dir" Then Folder = args(i + 1)
        Next
        Directory.CreateDirectory(Folder)
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("SMTP stand-in listening on 127.0.0.1:" & port & " (" & Folder & ")")
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Call New Thread(Sub() Serve(client)) With {.IsBackground = True}.Start()
        Loop
    End Sub

    Private Sub Serve(client As TcpClient)
        Using client
            Dim stream As NetworkStream = client.GetStream()
            Dim reader As New StreamReader(stream, Encoding.Latin1)
            Dim writer As New StreamWriter(stream, Encoding.ASCII) With {.NewLine = vbCrLf, .AutoFlush = True}
            Dim from As String = ""
            Dim rcpt As New List(Of String)
            writer.WriteLine("220 localhost SMTP stand-in")
            Try
                Do
                    Dim line As String = reader.ReadLine()
                    If line Is Nothing Then Exit Do
                    Dim cmd As String = line.ToUpperInvariant()
                    If cmd.StartsWith("EHLO") OrElse cmd.StartsWith("HELO") Then
                        writer.WriteLine("250 localhost")
                    ElseIf cmd.StartsWith("MAIL FROM:") Then
                        from = line.Substring(10).Trim() : rcpt.Clear()
                        writer.WriteLine("250 OK")
                    ElseIf cmd.StartsWith("RCPT TO:") Then
                        rcpt.Add(line.Substring(8).Trim())
                        writer.WriteLine("250 OK")
                    ElseIf cmd = "DATA" Then
                        writer.WriteLine("354 End data with <CR><LF>.<CR><LF>")
                        Dim body As New StringBuilder
                        Do
                            Dim l As String = reader.ReadLine()
                            If l Is Nothing OrElse l = "." Then Exit Do
                            body.Append(If(l.StartsWith(".."), l.Substring(1), l)).Append(vbCrLf)
                        Loop
                        Dim name As String = Path.Combine(Folder, Date.Now.ToString("yyyyMMddHHmmssfff") & "_" & Guid.NewGuid().ToString("N").Substring(0, 8) & ".eml")
                        File.WriteAllText(name, "X-Envelope-From: " & from & vbCrLf & "X-Envelope-To: " & String.Join(", ", rcpt) & vbCrLf & body.ToString(), Encoding.Latin1)
                        writer.WriteLine("250 OK queued")
                    ElseIf cmd = "QUIT" Then
                        writer.WriteLine("221 Bye")
                        Exit Do
                    ElseIf cmd = "RSET" OrElse cmd = "NOOP" Then
                        writer.WriteLine("250 OK")
                    Else
                        writer.WriteLine("502 Command not implemented")
                    End If
                Loop
            Catch ex As IOException
            End Try
        End Using
    End Sub

End Module
