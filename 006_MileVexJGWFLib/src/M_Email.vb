' Sends plain e-mail over SMTP and reads the addresses and settings it needs from SQL Server. Each
' lookup follows the same steps on the shared ClsSQL, sSQL and dbDataReader variables: create a
' cSQL, connect with the PP settings, run one query, read at most the first row, close, and clear
' the variables in Finally. Because that state is shared, concurrent calls would overwrite one
' another. Failures go to ProcessError, and the method returns an empty string instead of
' throwing. SendEmail gets its server from GetHost.
Imports System.Net
Imports System.Net.Sockets
Imports System.Net.Mail
Imports MileVex.ZaldaDex.M_Log

Public Module M_Email
    ''' <summary>
    ''' Host name and IPv4 address of this machine, set by GetMachineIPAddresses;
    ''' GetEmail_IDUtilizadorCorrente skips its login lookup if either is empty.
    ''' </summary>
    Dim myHostName As String
    Dim myIPAddress As String


    Public Sub SendEmail(myFrom As String, myTo As String, mySubject As String, myBody As String)
        Dim mail As New MailMessage()
        Dim smtp As New SmtpClient()

        ' An invalid myFrom or myTo throws here, outside the Try, so the caller receives that
        ' exception.
        mail.From = New MailAddress(myFrom)
        mail.To.Add(myTo)
        mail.Subject = mySubject
        mail.Body = myBody

        Dim myHost As String = GetHost()

        ' With no configured server, nothing is sent and no error is reported; both objects are
        ' disposed before leaving.
        If myHost = "" Then mail.Dispose() : smtp.Dispose() : Exit Sub

        smtp.Host = myHost

        ' Plain SMTP on port 25 with a 900000 ms (15 minute) timeout, authenticating as the
        ' process's Windows identity.
        smtp.Port = 25

        smtp.Timeout = 900000 'in milliseconds
        smtp.Credentials = System.Net.CredentialCache.DefaultNetworkCredentials

        smtp.DeliveryMethod = SmtpDeliveryMethod.Network

        Try
            ' A send failure is logged, not rethrown, so callers cannot tell whether the mail went
            ' out.
            smtp.Send(mail)
        Catch ex As Exception
            Call ProcessError("SendEmail", 0, ex.Message, ex.ToString, "Selnefen.MileVex.JGWFLib.M_Email")
        Finally
            mail.Dispose()
            smtp.Dispose()
        End Try


    End Sub
    ''' <summary>
    ''' Reads the SMTP host from the ESCRITOR row named MAIL_SERVER; gives an empty string when the
    ''' query fails, returns no row or throws.
    ''' </summary>
    Private Function GetHost() As String

        GetHost = ""

        ClsSQL = New cSQL
        '
        Try
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)
            '
            sSQL = "SELECT DES FROM ESCRITOR WHERE NOME ='" & "MAIL_SERVER" & "'"

            dbDataReader = ClsSQL.JExecuteSQL(sSQL, True, False)

            If ClsSQL.ErrorNumber = 0 Then
                If dbDataReader.Read() Then GetHost = Trim(dbDataReader("DES"))
            End If

            Call ClsSQL.SqlCloseConnection()
            '
        Catch ex As Exception
            Call ProcessError("GetHost", 0, ex.Message, ex.ToString, "Selnefen.MileVex.JGWFLib.M_Email")

        Finally
            ClsSQL = Nothing
            dbDataReader = Nothing

        End Try
        '
    End Function
    ''' <summary>
    ''' Returns the EMAIL1 of the ADV linked to a client. With eSub, the ADV is found through the
    ''' ADV_SUB rows for the client; otherwise it is the client's own ID_ADV. Only the first row is
    ''' read, so with several substitutes the row order decides.
    ''' </summary>
    Public Function GetAdvEmail_Cliente(ByVal myIdCliente As Long, ByVal EPContraria As Boolean, ByVal eSub As Boolean) As String

        GetAdvEmail_Cliente = ""

        ClsSQL = New cSQL
        '
        Try
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)
            'Se é substituto do advogado processual
            If eSub = True Then
                sSQL = "SELECT EMAIL1 FROM UTILIZA INNER JOIN ADV ON UTILIZA.ID_PESSOA =ADV.ID_PESSOA INNER JOIN ADV_SUB ON ADV.ID_ADV =ADV_SUB.ID_ADV WHERE (ADV_SUB.ID_CLIENTE =" & myIdCliente & ")"

            Else
                '
                sSQL = "SELECT EMAIL1 FROM CLIENTES INNER JOIN ADV ON CLIENTES.ID_ADV=ADV.ID_ADV INNER JOIN UTILIZA ON ADV.ID_PESSOA=UTILIZA.ID_PESSOA WHERE (CLIENTES.ID_CLIENTE =" & myIdCliente & ")"

            End If
            '
            dbDataReader = ClsSQL.JExecuteSQL(sSQL, True, False)
            '
            If ClsSQL.ErrorNumber = 0 Then
                If dbDataReader.Read() Then GetAdvEmail_Cliente = Trim(dbDataReader("EMAIL1"))
            End If

            Call ClsSQL.SqlCloseConnection()

        Catch ex As Exception
            Call ProcessError("GetAdvEmail_Cliente", 0, ex.Message, ex.ToString, "Selnefen.MileVex.JGWFLib.M_Email")

        Finally
            ClsSQL = Nothing
            dbDataReader = Nothing

        End Try
    End Function
    ''' <summary>
    ''' Same lookup as GetAdvEmail_Cliente, keyed by PASTAS.ID_PASTA or ADV_SUB.ID_PASTA.
    ''' </summary>
    Public Function GetAdvEmail_Pasta(ByVal myIdPasta As Long, ByVal eSub As Boolean) As String

        GetAdvEmail_Pasta = ""

        ClsSQL = New cSQL
        '
        Try
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)

            If eSub = True Then

                sSQL = "SELECT EMAIL1  FROM UTILIZA INNER JOIN ADV ON UTILIZA.ID_PESSOA =ADV.ID_PESSOA INNER JOIN ADV_SUB ON ADV.ID_ADV =ADV_SUB.ID_ADV WHERE (ADV_SUB.ID_PASTA = " & myIdPasta & ")"

            Else

                sSQL = "SELECT EMAIL1 FROM PASTAS INNER JOIN ADV ON PASTAS.ID_ADV=ADV.ID_ADV INNER JOIN UTILIZA ON ADV.ID_PESSOA=UTILIZA.ID_PESSOA WHERE (PASTAS.ID_PASTA =" & myIdPasta & ")"

            End If

            '
            dbDataReader = ClsSQL.JExecuteSQL(sSQL, True, False)
            '
            If ClsSQL.ErrorNumber = 0 Then
                If dbDataReader.Read() Then GetAdvEmail_Pasta = Trim(dbDataReader("EMAIL1"))
            End If

            Call ClsSQL.SqlCloseConnection()

        Catch ex As Exception
            Call ProcessError("GetAdvEmail_Pasta", 0, ex.Message, ex.ToString, "Selnefen.MileVex.JGWFLib.M_Email")

        Finally
            ClsSQL = Nothing
            dbDataReader = Nothing

        End Try
    End Function
    ''' <summary>
    ''' Same lookup keyed by [PROC]; the brackets are needed because PROC is a reserved word in SQL
    ''' Server.
    ''' </summary>
    Public Function GetAdvEmail_Proc(ByVal myIdProc As Long, ByVal eSub As Boolean) As String

        GetAdvEmail_Proc = ""

        ClsSQL = New cSQL
        '
        Try
            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)

            If eSub = True Then

                sSQL = "SELECT EMAIL1  FROM UTILIZA INNER JOIN ADV ON UTILIZA.ID_PESSOA =ADV.ID_PESSOA INNER JOIN ADV_SUB ON ADV.ID_ADV =ADV_SUB.ID_ADV WHERE (ADV_SUB.ID_PROC =" & myIdProc & ")"

            Else
                sSQL = "SELECT EMAIL1 FROM [PROC] INNER JOIN ADV ON [PROC].ID_ADV=ADV.ID_ADV INNER JOIN UTILIZA ON ADV.ID_PESSOA=UTILIZA.ID_PESSOA WHERE ([PROC].ID_PROC =" & myIdProc & ")"
            End If

            '
            dbDataReader = ClsSQL.JExecuteSQL(sSQL, True, False)
            '
            If ClsSQL.ErrorNumber = 0 Then
                If dbDataReader.Read() Then GetAdvEmail_Proc = Trim(dbDataReader("EMAIL1"))
            End If

            Call ClsSQL.SqlCloseConnection()

        Catch ex As Exception
            Call ProcessError("GetAdvEmail_Proc", 0, ex.Message, ex.ToString, "Selnefen.MileVex.JGWFLib.M_Email")

        Finally
            ClsSQL = Nothing
            dbDataReader = Nothing

        End Try
    End Function
    ''' <summary>
    ''' Finds the current user's EMAIL1 in two stages: first the user ID, then the UTILIZA row.
    ''' Returns an empty string unless an ID above 0 is found.
    ''' </summary>
    Public Function GetEmail_IDUtilizadorCorrente() As String
        '
        GetEmail_IDUtilizadorCorrente = ""
        '
        Dim mIDUtilizador As Long = 0

        ClsSQL = New cSQL

        Try

            mIDUtilizador = CreateObject("JGUtil.clsGenerics", "").Get_ID_UTILIZADOR

        Catch ex As Exception

            Try
                mIDUtilizador = CreateObject("JGUtil.clsGenerics", "127.0.0.1").Get_ID_UTILIZADOR

            Catch exx As Exception
                Call ProcessError("GetEmail_IDUtilizadorCorrente", 0, ex.Message, ex.ToString, "Selnefen.MileVex.JGWFLib.M_Email")
            End Try

        Finally

        End Try

        ' If COM gave no ID, the newest REPORT_LOGINS row of type 1 for this host name and IP
        ' address is used; the lookup is skipped if either value is empty.
        If mIDUtilizador = 0 Then

            Call GetMachineIPAddresses()

            If (myHostName <> "") And (myIPAddress <> "") Then
                Try
                    ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)

                    ' Host name and IP are trimmed and have single quotes doubled before going
                    ' into the SQL text; the descending order makes the first row read the newest
                    ' login.
                    sSQL = "SELECT ID_UTILIZA " _
                                & " FROM REPORT_LOGINS " _
                                & "WHERE  (HOSTNAME='" & Replace(Trim(myHostName), "'", "''") & "') " _
                                & "AND (IPADDRESS='" & Replace(Trim(myIPAddress), "'", "''") & "') " _
                                & "AND (ID_T_REPORT=1) " _
                                & " ORDER BY ID_REPORT_LOGIN DESC"

                    dbDataReader = ClsSQL.JExecuteSQL(sSQL, True, False)

                    If ClsSQL.ErrorNumber = 0 Then
                        If dbDataReader.HasRows() Then
                            dbDataReader.Read()
                            ' The trimmed text is converted to Long implicitly; a non-numeric
                            ' value throws, and the Catch logs it.
                            mIDUtilizador = Trim(dbDataReader("ID_UTILIZA"))
                        End If
                    End If

                    Call ClsSQL.SqlCloseConnection()

                Catch ex As Exception
                    Call ProcessError("GetEmail_IDUtilizadorCorrente", 0, ex.Message, ex.ToString, "Selnefen.MileVex.JGWFLib.M_Email")
                Finally
                    ClsSQL = Nothing
                    dbDataReader = Nothing
                End Try
            End If

        End If

        If mIDUtilizador > 0 Then

            ' A fresh cSQL is needed because the fallback's Finally may have set ClsSQL to
            ' Nothing.
            ClsSQL = New cSQL

            Try

                ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)

                '
                sSQL = "SELECT EMAIL1 FROM UTILIZA WHERE ID_UTILIZA =" & mIDUtilizador

                dbDataReader = ClsSQL.JExecuteSQL(sSQL, True, False)

                If ClsSQL.ErrorNumber = 0 Then
                    If dbDataReader.HasRows() Then
                        dbDataReader.Read()
                        GetEmail_IDUtilizadorCorrente = Trim(dbDataReader("EMAIL1"))
                    End If
                End If

                Call ClsSQL.SqlCloseConnection()

            Catch ex As Exception
                Call ProcessError("GetEmail_IDUtilizadorCorrente", 0, ex.Message, ex.ToString, "Selnefen.MileVex.JGWFLib.M_Email")
            Finally
                ClsSQL = Nothing
                dbDataReader = Nothing
            End Try
        End If

    End Function
    ''' <summary>
    ''' Resolves this machine's name and addresses and stores them in myHostName and myIPAddress as
    ''' a side effect. GetEmail_IDUtilizadorCorrente uses only those fields and ignores the returned
    ''' list.
    ''' </summary>
    Public Function GetMachineIPAddresses() As List(Of IPAddress)
        Dim strHostName As String
        Dim adrList As New List(Of IPAddress)
        Dim ipAddr As IPAddress
        Dim strIPAddress As String
        Dim ClsReg As New Util.o.GenericLib.Registry
        '
        strHostName = System.Net.Dns.GetHostName()

        myHostName = ""
        myIPAddress = ""

        Try
            ' The first address DNS returns, of any family, is stored first; if this call throws,
            ' both fields stay empty.
            strIPAddress = System.Net.Dns.GetHostAddresses(strHostName).GetValue(0).ToString

            myHostName = strHostName
            myIPAddress = strIPAddress

            ' The registry value is compared as a string against "6". When it passes, every IPv4
            ' address is collected and myIPAddress ends as the last one; otherwise Nothing is
            ' returned while the fields keep the first address.
            If Trim(ClsReg.Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\Microsoft\Windows NT\CurrentVersion", "CurrentVersion")) >= "6" Then
                'Get all IP Addresses
                For Each ipAddr In System.Net.Dns.GetHostAddresses(strHostName)
                    If ipAddr.AddressFamily = AddressFamily.InterNetwork Then
                        adrList.Add(ipAddr)
                        myIPAddress = ipAddr.ToString
                    End If
                Next
                Return adrList
            Else
                Return Nothing
            End If

        Catch ex As Exception
            ' On any error, the IPv4 addresses are collected again and a second failure is
            ' ignored. The possibly empty list is returned, and the fields keep whatever was set
            ' before the error.
            Try
                For Each ipAddr In System.Net.Dns.GetHostAddresses(strHostName)
                    If ipAddr.AddressFamily = AddressFamily.InterNetwork Then
                        adrList.Add(ipAddr)
                    End If
                Next
            Catch
            End Try
            Return adrList
        Finally
            ClsReg = Nothing
        End Try

    End Function
    ''' <summary>
    ''' Reads the DES value of the ESCRITOR row named DEFGERAIS.
    ''' </summary>
    Public Function myJGSERVER_DefGerais() As String

        myJGSERVER_DefGerais = ""

        ClsSQL = New cSQL

        Try

            ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)

            sSQL = "SELECT DES FROM ESCRITOR WHERE NOME ='" & "DEFGERAIS" & "'"

            dbDataReader = ClsSQL.JExecuteSQL(sSQL, True, False)

            If ClsSQL.ErrorNumber = 0 Then
                ' Read's result is not checked, so with no row, reading DES throws; the Catch logs
                ' it and the result stays empty.
                dbDataReader.Read()
                myJGSERVER_DefGerais = Trim(dbDataReader("DES"))
            End If

            Call ClsSQL.SqlCloseConnection()

        Catch ex As Exception
            Call ProcessError("myJGSERVER_DefGerais", 0, ex.Message, ex.ToString, "Selnefen.MileVex.JGWFLib.M_Email")

        Finally
            ClsSQL = Nothing
            dbDataReader = Nothing

        End Try

    End Function

End Module
