Imports System.Data.SqlClient
Imports MileVex.ValdeRiaLog

Partial Public Module Principal

    ''' <summary>The date key of an e-mail (yyyyMMddHHmmss), as EMAILS.TDATA keeps it, from a date's text.</summary>
    Public Function Formata_myDataEmail(ByVal myDataStr As String) As String
        Return CDate(myDataStr).ToString("yyyyMMddHHmmss")
    End Function

    ''' <summary>
    ''' Reads the mail the add-in works on: its subject (mySubject), its date key from SentOn
    ''' (myDataEmail) and its To, Cc and Bcc addresses (myArrayTo, myArrayCc, myArrayBcc, from index 1).
    ''' </summary>
    Public Sub IdentificaEmail(ByVal myObj As Object)
        mySubject = Trim(myObj.Subject)
        myDataEmail = Formata_myDataEmail(myObj.SentOn.ToString)
        ReDim myArrayTo(0) : ReDim myArrayCc(0) : ReDim myArrayBcc(0)
        For i As Integer = 1 To myObj.Recipients.Count
            Select Case myObj.Recipients.Item(i).Type
                Case 1
                    ReDim Preserve myArrayTo(UBound(myArrayTo) + 1) : myArrayTo(UBound(myArrayTo)) = myObj.Recipients.Item(i).Address
                Case 2
                    ReDim Preserve myArrayCc(UBound(myArrayCc) + 1) : myArrayCc(UBound(myArrayCc)) = myObj.Recipients.Item(i).Address
                Case 3
                    ReDim Preserve myArrayBcc(UBound(myArrayBcc) + 1) : myArrayBcc(UBound(myArrayBcc)) = myObj.Recipients.Item(i).Address
            End Select
        Next
    End Sub

    ''' <summary>The text of one column of the row whose key column holds myID ("" when there is none).</summary>
    Public Function JGetDescFromID(ByVal myTable As String, ByVal myColumn As String, ByVal myKeyColumn As String, ByVal myID As Long) As String
        Dim mySqlData As New cSQL
        Try
            mySqlData.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            mySqlData.SQLOpenConnectionBefore()
            Using cmd As New SqlCommand("SELECT " & myColumn & " FROM " & myTable & " WHERE " & myKeyColumn & "=@ID", mySqlData.JdbConnection)
                cmd.Parameters.AddWithValue("@ID", myID)
                Return Trim(If(cmd.ExecuteScalar(), "").ToString)
            End Using
        Catch ex As Exception
            ProcessError("JGetDescFromID", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
            Return ""
        Finally
            mySqlData.SqlCloseConnection()
        End Try
    End Function

    ''' <summary>
    ''' Files an e-mail under a task or act (ID_DET): one EMAILS row with the current user, the date
    ''' key, the sender, the subject, the body (ciphered as the add-in keeps it) and 1 in ENVIADO for
    ''' sent mail. Returns the new ID_EMAIL, or 0 when the row could not be written.
    ''' </summary>
    Public Function InsereEmail(ByVal myDataEmail As String, ByVal myFromName As String, ByVal mySubject As String, ByVal myFromAdress As String, ByVal myBody As String, ByVal myIdDet As Long, ByVal myEnviado As Integer) As Long
        Dim mySqlData As New cSQL
        Dim myIdEmail As Long = JGetNextValue("EMAILS", "ID_EMAIL")
        Try
            mySqlData.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            mySqlData.SQLOpenConnectionBefore()
            Using cmd As New SqlCommand("INSERT INTO EMAILS(ID_EMAIL,ID_DET,ID_UTILIZA,TDATA,DE,PARA,CC,BCC,ASSUNTO,MENSAGEM,LIDO,ENVIADO,TEMCERTIFICADO,MDDE,DE_ENDERECO,REPLY,FULLPATH_MSG,TDATACLASSIFICA)" &
                                        " VALUES (@ID,@DET,@USER,@TDATA,@DE,'','','',@ASSUNTO,@MENSAGEM,0,@ENVIADO,0,0,@ENDERECO,0,'',@CLASSIFICA)", mySqlData.JdbConnection)
                cmd.Parameters.AddWithValue("@ID", myIdEmail)
                cmd.Parameters.AddWithValue("@DET", myIdDet)
                cmd.Parameters.AddWithValue("@USER", ID_UTILIZADOR_CORRENTE)
                cmd.Parameters.AddWithValue("@TDATA", myDataEmail)
                cmd.Parameters.AddWithValue("@DE", Trim(myFromName))
                cmd.Parameters.AddWithValue("@ASSUNTO", Trim(mySubject))
                cmd.Parameters.AddWithValue("@MENSAGEM", Trim(M_Cifrar.Cifrar(Trim(myBody), False)))
                cmd.Parameters.AddWithValue("@ENVIADO", myEnviado)
                cmd.Parameters.AddWithValue("@ENDERECO", Trim(myFromAdress))
                cmd.Parameters.AddWithValue("@CLASSIFICA", Date.Now.ToString("yyyyMMddHHmmss"))
                cmd.ExecuteNonQuery()
            End Using
            Return myIdEmail
        Catch ex As Exception
            ProcessError("InsereEmail", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
            Return 0
        Finally
            mySqlData.SqlCloseConnection()
        End Try
    End Function

    ''' <summary>
    ''' Keeps the attachment named myFileName of the mail: its file under DocPath\yyyy\MM (of
    ''' myData, a date or a date key) named by its new ID_DOC, its DOC row under the task or act
    ''' and its R_DEMAIL link to the e-mail.
    ''' </summary>
    Public Sub InsereEmail_Attachs(ByVal myIdEmail As Long, ByVal myIdDet As Long, ByVal myObj As Object, ByVal myData As String, ByVal myFileName As String)
        Dim mySqlData As New cSQL
        Try
            For i As Integer = 1 To myObj.Attachments.Count
                If myObj.Attachments.Item(i).FileName.ToString = myFileName Then
                    Dim myDate As Date = If(myData Like "##############", Date.ParseExact(myData, "yyyyMMddHHmmss", Nothing), CDate(myData))
                    Dim ext As String = Get_FileExtension(myFileName)
                    Dim myIdDoc As Long = JGetNextValue("DOC", "ID_DOC")
                    Dim myPath As String = Format(myDate.Year, "0000") & "\" & Format(myDate.Month, "00")
                    If Dir$(PP.DocPath & myPath, vbDirectory) = "" Then MkDir(PP.DocPath & myPath)
                    myPath = myPath & "\" & Format(myIdDoc, "00000000") & "." & ext
                    myObj.Attachments.Item(i).SaveAsFile(PP.DocPath & myPath)

                    mySqlData.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                    mySqlData.SQLOpenConnectionBefore()
                    Using cmd As New SqlCommand("SELECT ID_VISUAL FROM VISUAL WHERE EXTENSAO=@EXT", mySqlData.JdbConnection)
                        cmd.Parameters.AddWithValue("@EXT", ext)
                        Dim idVisual As Object = cmd.ExecuteScalar()
                        cmd.CommandText = "INSERT INTO DOC(ID_DOC,ID_DET,fullPath,ID_VISUAL,DES,DATA,PADRAO,TRACKING,ID_DOC_FINAL,AUTO_TAGS,AUTO_OPENXML,KEYWORDS,ID_T_DOC)" &
                                          " VALUES (@DOC,@DET,@PATH,@VISUAL,@DES,@DATA,0,0,0,0,0,'',0)"
                        cmd.Parameters.AddWithValue("@DOC", myIdDoc)
                        cmd.Parameters.AddWithValue("@DET", myIdDet)
                        cmd.Parameters.AddWithValue("@PATH", myPath)
                        cmd.Parameters.AddWithValue("@VISUAL", If(idVisual, 0))
                        cmd.Parameters.AddWithValue("@DES", Trim(myFileName))
                        cmd.Parameters.AddWithValue("@DATA", myDate.ToString("yyyy-MM-dd"))
                        cmd.ExecuteNonQuery()
                        cmd.CommandText = "INSERT INTO R_DEMAIL(ID_EMAIL,ID_DOC) VALUES (@EMAIL,@DOC)"
                        cmd.Parameters.AddWithValue("@EMAIL", myIdEmail)
                        cmd.ExecuteNonQuery()
                    End Using
                    Exit For
                End If
            Next
        Catch ex As Exception
            ProcessError("InsereEmail_Attachs", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        Finally
            mySqlData.SqlCloseConnection()
        End Try
    End Sub

End Module
