' Wraps RSA around keys kept as XML strings: Encrypt and Decrypt turn text into Base64 ciphertext
' and back, HashAndSign and VerifyHashAndSign make and check Base64 SHA-1 signatures, and
' ExportXMLKeys writes a certificate's keys out as XML. Each of the four text methods builds a
' fresh provider from one of the two key fields, so changing a field before a call changes the key
' that call uses. Exceptions in those methods are caught, passed to WriteFile with a log path in
' the application folder, and turned into an empty string or False.
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates

Public Class ClsRSA_LexJuris

    ''' <summary>
    ''' Shared scratch state that every Encrypt or Decrypt call overwrites.
    ''' </summary>
    Private textbytes As Byte()
    Private encryptedtextbytes As Byte()
    Private textkey As Byte()
    Private TextToDecrypt As String
    Private TextToEncrypt As String
    Private decrypted As String
    Private encrypted As String
    Private encoder As New System.Text.UTF8Encoding
    Private rsa As RSACryptoServiceProvider
    ''' <summary>
    ''' Loaded by Encrypt, Decrypt and HashAndSign; the private XML also carries the modulus and
    ''' exponent, so this one string serves both encryption and decryption.
    ''' </summary>
    Public RSA_privateKeyXML As String = "<RSAKeyValue>RSA_PRIVATE_KEY_XML_PLACEHOLDER</RSAKeyValue>"
    ''' <summary>
    ''' Read only by VerifyHashAndSign, so signatures from HashAndSign verify only if this is the
    ''' public half of RSA_privateKeyXML.
    ''' </summary>
    Public RSA_publicKeyXML As String = "<RSAKeyValue><Modulus>xyNXfgkp79eaJA02pia5s1ILZbqbGO9koq9mEyd8JPwhK9+VvqX60SUDttPd0EPN30o5RdVuiNCrQ2VA3zgzNW1yYQZa2VDjYFQBQ4l+UfZZBioUExazjs0+bYRpZc1IesiWag4JufqIIF9KLQHuACdANkZ4GFdev8IjDY9PZ/k=</Modulus><Exponent>AQAB</Exponent></RSAKeyValue>"

    Public Sub ExportXMLKeys()
        rsa = New RSACryptoServiceProvider
        ' Exportable lets ToXmlString(True) below write out the private parameters.
        Dim objCert As New X509Certificate2("C:\Openssl-win32\bin\Selnefen2010.pfx", "CERTIFICATE_PASSWORD_PLACEHOLDER", X509KeyStorageFlags.Exportable) ' Tive de importar o certificado para o ImmediateStore por que só assim (as duas linhas seguintes) é que obtinha o XML das keys
        WriteFile("C:\Openssl-win32\bin\Selnefen2010pvkxml.xml", objCert.PrivateKey.ToXmlString(True), False)
        WriteFile("C:\Openssl-win32\bin\Selnefen2010pubxml.xml", objCert.PrivateKey.ToXmlString(False), False)
    End Sub

    Public Function Encrypt(ByVal TextToEncrypt As String) As String
        Dim strResult As String = ""
        Try
            rsa = New RSACryptoServiceProvider
            rsa.FromXmlString(RSA_privateKeyXML)
            ' Left counts characters, not bytes, and a non-ASCII character takes several UTF-8
            ' bytes, so such text can still overflow and make Encrypt return an empty string;
            ' longer text is cut, so Decrypt gives back only the first 117 characters.
            textbytes = encoder.GetBytes(Left(TextToEncrypt, 117)) ' O valor maximo em bytes que o algoritmo RSA pode encriptar é 117
            encryptedtextbytes = rsa.Encrypt(textbytes, False)
            encrypted = Convert.ToBase64String(encryptedtextbytes)
            strResult = encrypted
        Catch ex As Exception
            WriteFile(My.Application.Info.DirectoryPath + "\CERTIFICATES.LOG", "ClsRSA: Encrypt - " & ex.Message, False)
        End Try
        Return strResult
    End Function

    Public Function Decrypt(ByVal TextToDecrypt As String) As String
        Dim strResult As String = ""
        Try
            rsa = New RSACryptoServiceProvider
            rsa.FromXmlString(RSA_privateKeyXML)
            ' Invalid Base64, or ciphertext made with another key, throws here and ends as an
            ' empty result.
            encryptedtextbytes = Convert.FromBase64String(TextToDecrypt)
            textbytes = rsa.Decrypt(encryptedtextbytes, False)
            decrypted = encoder.GetString(textbytes)
            strResult = decrypted
        Catch ex As Exception
            WriteFile(My.Application.Info.DirectoryPath + "\CERTIFICATES.LOG", "ClsRSA: Decrypt - " & ex.Message, False)
        End Try
        Return strResult
    End Function

    Public Function HashAndSign(ByVal sourceText As String) As String
        Dim strResult As String = ""
        Try
            rsa = New RSACryptoServiceProvider
            rsa.FromXmlString(RSA_privateKeyXML)
            Dim shaM As New SHA1Managed()
            Dim dataToHash As Byte() = System.Text.Encoding.UTF8.GetBytes(sourceText)
            strResult = Convert.ToBase64String(rsa.SignData(dataToHash, shaM))
        Catch ex As Exception
            WriteFile(My.Application.Info.DirectoryPath + "\CERTIFICATES.LOG", "ClsRSA: Encrypt - " & ex.Message, False)
        End Try
        Return strResult
    End Function

    Public Function VerifyHashAndSign(ByVal sourceText As String, ByVal signedData As String) As Boolean
        Dim boolResult As Boolean = False
        Try
            rsa = New RSACryptoServiceProvider
            rsa.FromXmlString(RSA_publicKeyXML)
            Dim shaM As New SHA1Managed()
            Dim dataToHash As Byte() = System.Text.Encoding.UTF8.GetBytes(sourceText)
            Dim signedLinhas As Byte() = Convert.FromBase64String(signedData)
            Dim foundLinhas As Byte()
            ' Hashing here and passing the SHA-1 OID to VerifyHash checks the same digest that
            ' SignData made in HashAndSign, so sourceText must match the signed text exactly after
            ' UTF-8 encoding.
            foundLinhas = shaM.ComputeHash(dataToHash)
            If (rsa.VerifyHash(foundLinhas, CryptoConfig.MapNameToOID("SHA1"), signedLinhas) = True) Then
                boolResult = True
            End If
        Catch ex As Exception
            WriteFile(My.Application.Info.DirectoryPath + "\CERTIFICATES.LOG", "ClsRSA: Decrypt - " & ex.Message, False)
        End Try
        Return boolResult
    End Function

End Class
