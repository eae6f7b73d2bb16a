' Windows (integrated) logins for the SQL Server stand-in: the NTLM exchange that a LOGIN7 with SSPI
' data starts (on Linux, Mono's SqlClient sends NTLM through GSSAPI's gss-ntlmssp mechanism). The
' server sends a CHALLENGE and accepts an NTLMv2 AUTHENTICATE from the one Windows account given
' with --winuser DOMAIN\user --winpassword password. Tokens may come wrapped in SPNEGO (GSSAPI's
' Negotiate): the NTLM message is found by its signature, and the CHALLENGE is wrapped likewise.
Imports System.Security.Cryptography
Imports System.Text

Friend Module Ntlm

    ''' <summary>The CHALLENGE answering a NEGOTIATE, for the server challenge given.</summary>
    Function Challenge(token() As Byte, serverChallenge() As Byte) As Byte()
        Dim msg() As Byte = ChallengeMessage(Unwrap(token), serverChallenge)
        If token(0) <> &H60 Then Return msg
        ' SPNEGO NegTokenResp: accept-incomplete, mechanism NTLM, the challenge as response token.
        Dim state() As Byte = {&HA0, 3, &HA, 1, 1}, ntlmOid() As Byte = {&H2B, 6, 1, 4, 1, &H82, &H37, 2, 2, &HA}
        Return Der(&HA1, Der(&H30, state.Concat(Der(&HA1, Der(6, ntlmOid))).Concat(Der(&HA2, Der(4, msg))).ToArray()))
    End Function

    Private Function Der(tag As Byte, content() As Byte) As Byte()
        Dim len() As Byte = If(content.Length < 128, New Byte() {CByte(content.Length)}, New Byte() {&H82, CByte(content.Length >> 8), CByte(content.Length And &HFF)})
        Return {tag}.Concat(len).Concat(content).ToArray()
    End Function

    Private Function Unwrap(token() As Byte) As Byte()
        For k As Integer = 0 To token.Length - 8
            If Encoding.ASCII.GetString(token, k, 8) = "NTLMSSP" & vbNullChar Then Return token.Skip(k).ToArray()
        Next
        Return token
    End Function

    Private Function ChallengeMessage(negotiate() As Byte, serverChallenge() As Byte) As Byte()
        Dim domain As String = Split(Program.Options("winuser"), "\")(0)
        Dim info As New IO.MemoryStream
        For Each av In {New KeyValuePair(Of Integer, String)(2, domain), New KeyValuePair(Of Integer, String)(1, "MILEVEX")}
            Dim v() As Byte = Encoding.Unicode.GetBytes(av.Value)
            info.Write(BitConverter.GetBytes(CUShort(av.Key)), 0, 2)
            info.Write(BitConverter.GetBytes(CUShort(v.Length)), 0, 2)
            info.Write(v, 0, v.Length)
        Next
        info.Write(New Byte(3) {}, 0, 4)
        Dim target() As Byte = Encoding.Unicode.GetBytes(domain)
        ' The client's flags, answered in Unicode with a domain target and target information.
        Dim flags As UInteger = (BitConverter.ToUInt32(negotiate, 12) And Not 2UI) Or &H1UI Or &H10000UI Or &H800000UI
        Dim m As New IO.MemoryStream
        m.Write(Encoding.ASCII.GetBytes("NTLMSSP" & vbNullChar), 0, 8)
        m.Write(BitConverter.GetBytes(2UI), 0, 4)
        WriteField(m, target.Length, 56)
        m.Write(BitConverter.GetBytes(flags), 0, 4)
        m.Write(serverChallenge, 0, 8)
        m.Write(New Byte(7) {}, 0, 8)
        WriteField(m, CInt(info.Length), 56 + target.Length)
        m.Write({6, 1, 0, 0, 0, 0, 0, 15}, 0, 8)
        m.Write(target, 0, target.Length)
        info.WriteTo(m)
        Return m.ToArray()
    End Function

    ''' <summary>The account (DOMAIN\user) whose NTLMv2 response to the challenge is right, else Nothing.</summary>
    Function Authenticate(token() As Byte, serverChallenge() As Byte) As String
        Dim auth() As Byte = Unwrap(token)
        Dim parts() As String = Split(Program.Options("winuser"), "\")
        Dim response() As Byte = Field(auth, 20), domain As String = Encoding.Unicode.GetString(Field(auth, 28))
        Dim user As String = Encoding.Unicode.GetString(Field(auth, 36))
        If response.Length <= 24 OrElse Not user.Equals(parts(1), StringComparison.OrdinalIgnoreCase) OrElse
           Not domain.Equals(parts(0), StringComparison.OrdinalIgnoreCase) Then Return Nothing
        Dim ntHash() As Byte = Md4(Encoding.Unicode.GetBytes(Program.Options("winpassword")))
        Dim key() As Byte = New HMACMD5(ntHash).ComputeHash(Encoding.Unicode.GetBytes(user.ToUpperInvariant() & domain))
        Dim blob() As Byte = serverChallenge.Concat(response.Skip(16)).ToArray()
        Dim proof() As Byte = New HMACMD5(key).ComputeHash(blob)
        Return If(proof.SequenceEqual(response.Take(16)), domain & "\" & user, Nothing)
    End Function

    Private Sub WriteField(m As IO.MemoryStream, length As Integer, offset As Integer)
        m.Write(BitConverter.GetBytes(CUShort(length)), 0, 2)
        m.Write(BitConverter.GetBytes(CUShort(length)), 0, 2)
        m.Write(BitConverter.GetBytes(CUInt(offset)), 0, 4)
    End Sub

    Private Function Field(msg() As Byte, at As Integer) As Byte()
        Return msg.Skip(CInt(BitConverter.ToUInt32(msg, at + 4))).Take(BitConverter.ToUInt16(msg, at)).ToArray()
    End Function

    ''' <summary>MD4 (RFC 1320), which NTLM hashes the password with and .NET does not offer.</summary>
    Private Function Md4(data() As Byte) As Byte()
        Dim bitLength As ULong = CULng(data.Length) * 8UL
        Dim padded As New List(Of Byte)(data) From {&H80}
        While padded.Count Mod 64 <> 56 : padded.Add(0) : End While
        padded.AddRange(BitConverter.GetBytes(bitLength))
        Dim h() As UInteger = {&H67452301UI, &HEFCDAB89UI, &H98BADCFEUI, &H10325476UI}
        Dim rot = Function(x As UInteger, s As Integer) (x << s) Or (x >> (32 - s))
        For blk As Integer = 0 To padded.Count - 1 Step 64
            Dim x(15) As UInteger
            For k As Integer = 0 To 15 : x(k) = BitConverter.ToUInt32(padded.ToArray(), blk + k * 4) : Next
            Dim a As UInteger = h(0), b As UInteger = h(1), c As UInteger = h(2), d As UInteger = h(3)
            For r As Integer = 0 To 2
                For k As Integer = 0 To 15
                    Dim idx As Integer = {k, (k Mod 4) * 4 + k \ 4, {0, 8, 4, 12, 2, 10, 6, 14, 1, 9, 5, 13, 3, 11, 7, 15}(k)}(r)
                    Dim s As Integer = {New Integer() {3, 7, 11, 19}, New Integer() {3, 5, 9, 13}, New Integer() {3, 9, 11, 15}}(r)(k Mod 4)
                    Dim f As UInteger = If(r = 0, (b And c) Or (Not b And d), If(r = 1, (b And c) Or (b And d) Or (c And d), b Xor c Xor d))
                    Dim t As UInteger = CUInt((CULng(a) + f + x(idx) + {0UI, &H5A827999UI, &H6ED9EBA1UI}(r)) And &HFFFFFFFFUL)
                    a = d : d = c : c = b : b = rot(t, s)
                Next
            Next
            h(0) = CUInt((CULng(h(0)) + a) And &HFFFFFFFFUL) : h(1) = CUInt((CULng(h(1)) + b) And &HFFFFFFFFUL)
            h(2) = CUInt((CULng(h(2)) + c) And &HFFFFFFFFUL) : h(3) = CUInt((CULng(h(3)) + d) And &HFFFFFFFFUL)
        Next
        Return h.SelectMany(Function(v) BitConverter.GetBytes(v)).ToArray()
    End Function

End Module
