' Holds one RSA key pair and offers decryption with its private half, plus SHA-1 signature checks
' against a key the caller supplies. The constructor turns the XML into private and public
' RSAParameters snapshots that DecryptData and PublicParameters use later, so editing the XML
' fields after construction has no effect. Errors in either method are logged through WriteFile
' and reported as False or an empty string.
Imports System.Security.Cryptography
Imports System.Text

Friend Class _Receiver
    Public _RSA_privateKeyXML As String = "<RSAKeyValue>RSA_PRIVATE_KEY_XML_PLACEHOLDER</RSAKeyValue>"
    Public _RSA_publicKeyXML As String = "<RSAKeyValue><Modulus>omI+qs/wXl7Yr0CeWshu3smSJm7Lr2ScvNKjrI4sSpSMHlQLl43AjfWBKmI0TFgnRgo/5kn4kBK1V4LPzPFbWwrY556uYGVajm/+5u01qDMObv8ItyfV05PKdLNXRglFKxmjUbhfFMW5dI6JkQqDfAgMR9ZcqmtDMo5jeB7WOIM=</Modulus><Exponent>AQAB</Exponent></RSAKeyValue>"
    ' Data members needed by other member functions.
    Private rsaPubParams As RSAParameters
    Private rsaPrivateParams As RSAParameters
    Public Sub New()
        Dim rsaObject As New RSACryptoServiceProvider
        ' Runs outside any Try, so malformed key XML makes the constructor throw.
        rsaObject.FromXmlString(_RSA_privateKeyXML)
        ' Save the private params for later use.
        rsaPrivateParams = rsaObject.ExportParameters(True)
        ' Save the public params for later use.
        rsaPubParams = rsaObject.ExportParameters(False)
    End Sub
    Public ReadOnly Property PublicParameters() As RSAParameters
        Get
            Return rsaPubParams
        End Get
    End Property
    ''' <summary>
    ''' Verifies against rsaParams rather than this instance's keys, hashing signedData with SHA-1
    ''' itself before comparing the digest with signature.
    ''' </summary>
    Public Function VerifyHash(ByVal rsaParams As RSAParameters, ByVal signedData() As Byte, ByVal signature() As Byte) As Boolean
        Dim objRSA As New System.Security.Cryptography.RSACryptoServiceProvider
        Dim objSHA As New System.Security.Cryptography.SHA1Managed
        Dim objSignature() As Byte
        Dim blnResult As Boolean = False
        Try
            objRSA.ImportParameters(rsaParams)
            objSignature = objSHA.ComputeHash(signedData)
            blnResult = objRSA.VerifyHash(objSignature, CryptoConfig.MapNameToOID("SHA1"), signature)
        Catch ex As Exception
            WriteFile(My.Application.Info.DirectoryPath + "\CERTIFICATES.LOG", "ClsRSA: Encrypt - " & ex.Message, False)
        End Try
        Return blnResult
    End Function
    Public Function DecryptData(ByVal encrypted() As Byte) As Object
        Dim ByteConverter As New System.Text.ASCIIEncoding
        Dim rsa As New RSACryptoServiceProvider
        Dim decrypted() As Byte
        Dim strMSGcript As Object = ""
        Dim strMSGdescript As String = ""
        Try
            rsa.ImportParameters(rsaPrivateParams)
            ' Para Desencriptar
            decrypted = rsa.Decrypt(encrypted, False)
            ' ASCII decoding turns bytes above 127 into '?', so only 7-bit text comes back
            ' unchanged.
            strMSGdescript = ByteConverter.GetString(decrypted)
        Catch ex As Exception
            WriteFile(My.Application.Info.DirectoryPath + "\CERTIFICATES.LOG", "ClsRSA: Encrypt - " & ex.Message, False)
        Finally
            ' Runs on success and failure alike, releasing the provider's key.
            rsa.Clear()
        End Try
        strMSGcript = strMSGdescript
        Return strMSGcript
    End Function
End Class
