' Stand-in for the office's directory server (not Active Directory): an LDAP v3 listener on
' 127.0.0.1 that answers simple binds for one configured account, and searches with a single
' entry for the object asked for, so that a login can be checked against it.
'
' Ldap --port 3890 --domain ESCRITORIO --user ana --password Segredo1
' The account binds as DOMAIN\user, user@domain or user; anything else gets invalidCredentials.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Module Program

    Private ReadOnly Options As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"port", "3890"}, {"domain", "ESCRITORIO"}, {"user", "ana"}, {"password", "Segredo1"}}

    Sub Main(args As String())
        For i As Integer = 0 To args.Length - 2 Step 2
            Options(args(i).TrimStart("-"c)) = args(i + 1)
        Next
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(Options("port")))
        listener.Start()
        Console.WriteLine("LDAP stand-in listening on 127.0.0.1:" & Options("port"))
        While True
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim t As New Thread(Sub() Serve(client)) With {.IsBackground = True}
            t.Start()
        End While
    End Sub

    Private Function Accepts(name As String, password As String) As Boolean
        Dim user As String = Options("user"), domain As String = Options("domain")
        Return password = Options("password") AndAlso (
            name.Equals(domain & "\" & user, StringComparison.OrdinalIgnoreCase) OrElse
            name.Equals(user & "@" & domain, StringComparison.OrdinalIgnoreCase) OrElse
            name.Equals(user, StringComparison.OrdinalIgnoreCase))
    End Function

    Private Sub Serve(client As TcpClient)
        Try
            Using s As NetworkStream = client.GetStream()
                While True
                    Dim msg As Ber = Ber.Read(s)
                    If msg Is Nothing Then Exit While
                    Dim id As Integer = msg.Items(0).AsInt()
                    Dim op As Ber = msg.Items(1)
                    ' Operations other than bind, search and unbind get no response at all,
                    ' whereas an LDAP server answers each request with a result.
                    Select Case op.Tag
                        Case &H60 ' BindRequest: version, name, [0] simple password
                            ' The authentication choice is not checked: the element after the name
                            ' is read as a simple password, whatever its tag.
                            Dim ok As Boolean = Accepts(op.Items(1).AsText(), op.Items(2).AsText())
                            Console.WriteLine("bind " & op.Items(1).AsText() & If(ok, " accepted", " refused"))
                            Reply(s, id, Result(&H61, If(ok, 0, 49)))
                        Case &H63 ' SearchRequest: one entry for the base object, then done
                            ' The filter, scope and requested attributes are ignored. Each search
                            ' gets this one entry, named by the base object as sent and holding
                            ' only objectClass top, where a real server would return entries only
                            ' when the filter matches.
                            Dim entry As New Ber(&H64, Ber.Text(op.Items(0).AsText()),
                                New Ber(&H30, New Ber(&H30, Ber.Text("objectClass"), New Ber(&H31, Ber.Text("top")))))
                            Reply(s, id, entry)
                            Reply(s, id, Result(&H65, 0))
                        Case &H42 ' UnbindRequest
                            Exit While
                    End Select
                End While
            End Using
        Catch ex As IOException
        End Try
    End Sub

    Private Function Result(tag As Integer, code As Integer) As Ber
        Return New Ber(tag, New Ber(&HA, New Byte() {CByte(code)}), Ber.Text(""), Ber.Text(""))
    End Function

    Private Sub Reply(s As Stream, id As Integer, op As Ber)
        Dim bytes() As Byte = New Ber(&H30, New Ber(2, New Byte() {CByte(id >> 24), CByte((id >> 16) And 255), CByte((id >> 8) And 255), CByte(id And 255)}), op).Encode()
        s.Write(bytes, 0, bytes.Length)
    End Sub

    ''' <summary>One BER element: constructed ones hold Items, primitive ones hold Value.</summary>
    Private Class Ber
        Public Tag As Integer
        Public Value As Byte() = {}
        Public Items As New List(Of Ber)

        Public Sub New(tag As Integer, value As Byte())
            Me.Tag = tag : Me.Value = value
        End Sub

        Public Sub New(tag As Integer, ParamArray items() As Ber)
            Me.Tag = tag : Me.Items.AddRange(items)
        End Sub

        Public Shared Function Text(t As String) As Ber
            Return New Ber(4, Encoding.UTF8.GetBytes(t))
        End Function

        Public Function AsText() As String
            Return Encoding.UTF8.GetString(Value)
        End Function

        Public Function AsInt() As Integer
            Dim n As Integer = 0
            For Each b As Byte In Value : n = (n << 8) Or b : Next
            Return n
        End Function

        Public Function Encode() As Byte()
            Dim body() As Byte = If((Tag And &H20) <> 0, Items.SelectMany(Function(i) i.Encode()).ToArray(), Value)
            Dim len As New List(Of Byte)
            If body.Length < 128 Then
                len.Add(CByte(body.Length))
            Else
                Dim n() As Byte = BitConverter.GetBytes(body.Length).Reverse().SkipWhile(Function(b) b = 0).ToArray()
                len.Add(CByte(&H80 Or n.Length)) : len.AddRange(n)
            End If
            Return New Byte() {CByte(Tag)}.Concat(len).Concat(body).ToArray()
        End Function

        ''' <summary>The next element of the stream, or Nothing at its end.</summary>
        Public Shared Function Read(s As Stream) As Ber
            Dim tag As Integer = s.ReadByte()
            If tag < 0 Then Return Nothing
            Dim len As Integer = s.ReadByte()
            If (len And &H80) <> 0 Then
                Dim n As Integer = len And &H7F
                len = 0
                For i As Integer = 1 To n : len = (len << 8) Or s.ReadByte() : Next
            End If
            Dim body(len - 1) As Byte
            Dim got As Integer = 0
            While got < len
                Dim r As Integer = s.Read(body, got, len - got)
                If r <= 0 Then Return Nothing
                got += r
            End While
            If (tag And &H20) = 0 Then Return New Ber(tag, body)
            Dim e As New Ber(tag, New Ber() {})
            Using m As New MemoryStream(body)
                While m.Position < m.Length
                    e.Items.Add(Read(m))
                End While
            End Using
            Return e
        End Function
    End Class

End Module
