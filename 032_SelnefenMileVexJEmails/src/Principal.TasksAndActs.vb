' Gathers environment details and creates task and act records. The current mail user's SMTP
' address, the host name and the IPv4 addresses are stored in shared module fields such as
' myCurrentAdress, myHostName and myIPAddress. CriarTAREFA and CriarACTO follow the same two-step
' path: GravarDET writes a detail row (type 1 or 2), then JGetNextValue supplies an id and a
' linking row is inserted into TAREFAS or ACTOS. They return that id, or 0 on any failure.
' RetornaData reformats a compact timestamp string.
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports System.Net.Sockets
Imports System.Net
Imports Selnefen.MileVex.ValdeRiaLog
Partial Public Module Principal

    Sub GetCurrentAdressEmail()

        ' Cleared first so that if the MAPI lookup throws, callers see an empty address rather
        ' than one left over from a previous call.
        myCurrentAdress = ""

        Dim myNameSpace As Object

        Try

            myNameSpace = myApp.GetNamespace("Mapi")

            ' Exchange ("EX") entries hold a directory address rather than SMTP, so the primary
            ' SMTP address is read from the Exchange user; other entry types expose a usable
            ' address directly.
            If myNameSpace.CurrentUser.AddressEntry.Type = "EX" Then

                myCurrentAdress = Trim(myNameSpace.CurrentUser.AddressEntry.GetExchangeUser.PrimarySmtpAddress)

            Else

                myCurrentAdress = Trim(myNameSpace.CurrentUser.Address)

            End If

            ' Logged through the error logger with code 0 as an informational trace, not as a
            ' failure.
            M_Log.ProcessError("GetCurrentAdressEmail", 0, "GetCurrentAdressEmail=" & myCurrentAdress, "", True)

        Catch ex As System.Exception
            M_Log.ProcessError("GetCurrentAdressEmail Principal", 0, ex.Message, ex.ToString, True)
        Finally
            myNameSpace = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Returns the local IPv4 addresses, or Nothing when the registry version compares below "6".
    ''' As a side effect it sets myHostName and myIPAddress.
    ''' </summary>
    Function GetMachineIPAddresses() As List(Of IPAddress)

        Dim ipAddrList As New List(Of IPAddress)
        Dim IPHostEntry As IPAddress()
        Dim localMachineName As String
        Dim osVersion As String
        Dim MyLoc_Registry As Global.Selnefen.JLib.Registry = New Global.Selnefen.JLib.Registry

        localMachineName = Dns.GetHostName()

        Try

            ' The first resolved address of any family seeds myIPAddress. If resolution returns an
            ' empty array, GetValue(0) throws and control moves to the Catch path.
            Dim theHostName As String = Dns.GetHostAddresses(localMachineName).GetValue(0).ToString

            myHostName = localMachineName
            myIPAddress = theHostName

            M_Log.ProcessError("GetMachineIPAddresses", 0, "myHostName=" & myHostName, "", True)
            M_Log.ProcessError("GetMachineIPAddresses", 0, "myIPAddress=" & myIPAddress, "", True)

            osVersion = Trim(MyLoc_Registry.Get_RegistryValue(RegistryHive.LocalMachine, "SOFTWARE\Microsoft\Windows NT\CurrentVersion", "CurrentVersion"))

            M_Log.ProcessError("GetMachineIPAddresses", 0, "SOFTWARE\Microsoft\Windows NT\CurrentVersion=" & osVersion, "", True)

            ' This is a string comparison, not a numeric one: "6.1" >= "6" is true, while "5.1" is
            ' false.
            If osVersion >= "6" Then

                IPHostEntry = Dns.GetHostAddresses(localMachineName)
                For Each ip As IPAddress In IPHostEntry
                    If ip.AddressFamily = AddressFamily.InterNetwork Then
                        ipAddrList.Add(ip)
                        ' Overwritten on each match, so myIPAddress ends up holding the last IPv4
                        ' address in resolution order, replacing the value set above.
                        myIPAddress = ip.ToString
                    End If
                Next

                Return ipAddrList
            Else

                MyLoc_Registry = Nothing

                Return Nothing

            End If

        Catch ex As System.Exception

            ' Fallback that applies the same IPv4 filter but leaves myIPAddress unchanged. If DNS
            ' resolution itself failed, this call can throw out of the function.
            IPHostEntry = Dns.GetHostAddresses(localMachineName)
            For Each ip As IPAddress In IPHostEntry
                If ip.AddressFamily = AddressFamily.InterNetwork Then
                    ipAddrList.Add(ip)
                End If
            Next

            Return ipAddrList

        End Try

    End Function

    '-----------------
    Function CriarTAREFA(theDES As String, selectedID_PASTA As Long, Optional XDataEmail As DateTime = #12:00:00 AM#) As Long
        '-----------------

        Dim ClsSQL As cSQL = New cSQL
        Dim strSQL As String
        Dim NEXTID As Long
        Dim NewTAREFA As Long
        Dim XAno As Integer
        Dim XMes As Integer
        Dim XDia As Integer
        Dim XHor As Integer
        Dim XMin As Integer
        Dim XSeg As Integer

        ' The return value and the shared detail id are reset so a failed call yields 0 rather
        ' than values from an earlier call.
        NewTAREFA = 0

        Det_NewTarefa = 0

        tmpRS = Nothing

        XAno = 0 : XMes = 0 : XDia = 0 : XHor = 0 : XMin = 0 : XSeg = 0

        Try

            ' The default #12:00:00 AM# means no email date was given, so the current time is used
            ' instead.
            If XDataEmail <> #12:00:00 AM# Then
                XAno = XDataEmail.Year
                XMes = XDataEmail.Month
                XDia = XDataEmail.Day
                XHor = XDataEmail.Hour
                XMin = XDataEmail.Minute
                XSeg = XDataEmail.Second
            Else
                XAno = Now.Year
                XMes = Now.Month
                XDia = Now.Day
                XHor = Now.Hour
                XMin = Now.Minute
                XSeg = Now.Second
            End If

            ' Mid starting at 1 keeps at most 250 characters; a shorter description passes through
            ' unchanged.
            theDES = Mid(theDES, 1, 250)

            ' The two GravarDET calls differ only in the fourteenth argument: 0 when
            ' CheckRule4_Data is true, otherwise the same date and time. Type code 1 marks a task.
            If CheckRule4_Data() = True Then

                Det_NewTarefa = GravarDET(0, 0, ID_PESSOA_IDUSERCORRENTE, 0, theDES,
                                          0, 1, 0, 0, 0, DateParts2DataHora(XAno, XMes, XDia, XHor, XMin, XSeg),
                                          0, DateParts2DataHora(XAno, XMes, XDia, XHor, XMin, XSeg), 0, 0)
            Else

                Det_NewTarefa = GravarDET(0, 0, ID_PESSOA_IDUSERCORRENTE, 0, theDES,
                                     0, 1, 0, 0, 0, DateParts2DataHora(XAno, XMes, XDia, XHor, XMin, XSeg),
                                     0, DateParts2DataHora(XAno, XMes, XDia, XHor, XMin, XSeg), DateParts2DataHora(XAno, XMes, XDia, XHor, XMin, XSeg), 0)
            End If

            ' Only a positive detail id leads to the TAREFAS insert; otherwise 0 is returned and
            ' no task row exists.
            If Det_NewTarefa > 0 Then

                NEXTID = JGetNextValue("TAREFAS", "ID_TAREFA")

                ' The current connection is closed and a fresh cSQL is built from the PP settings
                ' before the insert runs.
                ClsSQL?.SqlCloseConnection()

                ClsSQL = New cSQL
                ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

                strSQL =
                 "INSERT INTO TAREFAS(ID_TAREFA, ID_PASTA, ID_DET) VALUES (" & CStr(NEXTID) & "," & CStr(selectedID_PASTA) & "," & CStr _
                 (Det_NewTarefa) & ")"

                Dim tmpJ5 As Long = ClsSQL.JExecuteSQL(strSQL, True)

                If ClsSQL.ErrorDescription <> "" Then
                    M_Log.ProcessError("CriarTarefa Principal", 0, ClsSQL.ErrorDescription, strSQL, True)
                End If

                ' Only a result of 1 from JExecuteSQL counts as success. Otherwise 0 is returned
                ' even though the GravarDET row was already written.
                If tmpJ5 = 1 Then
                    NewTAREFA = NEXTID
                End If

            End If

        Catch ex As System.Exception
            M_Log.ProcessError("CriarTarefa Principal", 0, ex.Message, ex.ToString, True)
            ' The Catch ends execution and sets ClsSQL to Nothing, so the null-conditional call in
            ' Finally then skips the object.
            ClsSQL.JEndExecuteSQL(tmpRS)
            ClsSQL = Nothing
        Finally
            ClsSQL?.JEndExecuteSQL(tmpRS)
            ClsSQL = Nothing
        End Try

        Return NewTAREFA

    End Function

    '-----------------
    Function CriarACTO(theDES As String, selectedID_PROC As Long, Optional XDataEmail As DateTime = #12:00:00 AM#) As Long
        '-----------------

        Dim strSQL As String
        Dim NEXTID As Long
        Dim NewACTO As Long
        Dim XAno As Integer = 0
        Dim XMes As Integer = 0
        Dim XDia As Integer = 0
        Dim XHor As Integer = 0
        Dim XMin As Integer = 0
        Dim XSeg As Integer = 0

        ' ClsSQL is not declared in this method, so it refers to a variable shared at module level
        ' rather than a local one.
        ClsSQL = New cSQL()

        NewACTO = 0

        Det_NewActo = 0

        tmpRS = Nothing

        Try

            If XDataEmail <> #12:00:00 AM# Then
                XAno = XDataEmail.Year
                XMes = XDataEmail.Month
                XDia = XDataEmail.Day
                XHor = XDataEmail.Hour
                XMin = XDataEmail.Minute
                XSeg = XDataEmail.Second
            Else
                XAno = Now.Year
                XMes = Now.Month
                XDia = Now.Day
                XHor = Now.Hour
                XMin = Now.Minute
                XSeg = Now.Second
            End If

            theDES = Mid(theDES, 1, 250)

            If CheckRule4_Data() = True Then

                ' Same as the task path, but type code 2 marks an act.
                Det_NewActo = GravarDET(0, 0, ID_PESSOA_IDUSERCORRENTE, 0, theDES,
                                    0, 2, 0, 0, 0, DateParts2DataHora(XAno, XMes, XDia, XHor, XMin, XSeg),
                                    0, DateParts2DataHora(XAno, XMes, XDia, XHor, XMin, XSeg), 0, 0)
            Else
                Det_NewActo = GravarDET(0, 0, ID_PESSOA_IDUSERCORRENTE, 0, theDES,
                                    0, 2, 0, 0, 0, DateParts2DataHora(XAno, XMes, XDia, XHor, XMin, XSeg),
                                    0, DateParts2DataHora(XAno, XMes, XDia, XHor, XMin, XSeg), DateParts2DataHora(XAno, XMes, XDia, XHor, XMin, XSeg), 0)
            End If

            ' Without a detail id, no ACTOS row is inserted and 0 is returned.
            If Det_NewActo > 0 Then

                NEXTID = JGetNextValue("ACTOS", "ID_ACTO")

                ClsSQL?.SqlCloseConnection()

                ClsSQL = New cSQL()
                ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

                strSQL = "INSERT INTO ACTOS(ID_ACTO, ID_PROC, ID_DET) VALUES(" & CStr(NEXTID) & "," & CStr(selectedID_PROC) & "," & CStr _
                         (Det_NewActo) & ")"

                Dim tmpJ5 As Long = ClsSQL.JExecuteSQL(strSQL, True)

                If ClsSQL.ErrorDescription <> "" Then
                    M_Log.ProcessError("CriarActo Principal", 0, ClsSQL.ErrorDescription, strSQL, True)
                End If

                ' As with tasks, success depends on JExecuteSQL returning exactly 1.
                If tmpJ5 = 1 Then
                    NewACTO = NEXTID
                End If

            End If

        Catch ex As System.Exception
            M_Log.ProcessError("CriarActo Principal", 0, ex.Message, ex.ToString, True)
            ClsSQL.JEndExecuteSQL(tmpRS)
            ClsSQL = Nothing
        Finally
            ' Unlike CriarTAREFA, Finally here also closes the connection before ending the
            ' execution, and the null check skips both calls after the Catch has cleared ClsSQL.
            If ClsSQL IsNot Nothing Then
                ClsSQL.SqlCloseConnection()
                ClsSQL.JEndExecuteSQL(tmpRS)
            End If
            ClsSQL = Nothing
        End Try

        Return NewACTO

    End Function

    '-------------------------
    Function RetornaData(strData As String)
        '-------------------------

        Dim strAno As String = Left(strData, 4)
        ' Everything after the year is taken from the right end, so the input must be exactly 14
        ' characters. "YYYYMMDDhhmmss" becomes "YYYY/MM/DD hh:mm:ss". With a longer input, the
        ' year still comes from the start while the other parts come from the end.
        Dim strTmp As String = Right(strData, 10)
        Dim strMes As String = Left(strTmp, 2)
        Dim strTmp2 As String = Right(strTmp, 8)
        Dim strDia As String = Left(strTmp2, 2)
        Dim strTmp3 As String = Right(strTmp2, 6)
        Dim strHor As String = Left(strTmp3, 2)
        Dim strTmp4 As String = Right(strTmp3, 4)
        Dim strMin As String = Left(strTmp4, 2)
        Dim strSeg As String = Right(strTmp4, 2)

        ' The function declares no return type, so the caller receives an Object holding this
        ' string.
        Return strAno & "/" & strMes & "/" & strDia & " " & strHor & ":" & strMin & ":" & strSeg

    End Function
End Module
