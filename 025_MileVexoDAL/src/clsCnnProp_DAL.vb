''' <summary>
''' Loads the SQL Server connection settings from the registry into the public
''' SQLConnectionProperties structure, then splits the working connection string into provider,
''' server, database, login and password parts. A separate method checks a connection string by
''' opening it through clsSQLT. Callers must run Read_SQLConnectionProperties before reading
''' CnnStrProp, because only that method fills the parts. Both methods catch every exception, log it
''' through WriteLog and report failure through their return value.
''' </summary>
Public Class clsCnnProp_DAL

    Public SQLConnectionProperties As o.VO.clsCnnProp_VO.sSQLCnnProp

    ''' <summary>
    ''' Returns the given string unchanged only when clsSQLT opens it with ErrorNumber 0, and closes
    ''' that test connection right away. On an open error or an exception it logs and returns "", so
    ''' callers test for the empty string.
    ''' </summary>
    Public Function Read_SQLCnnStrValidated(ByVal sqlCnnStr As String) As String

        Dim SQLT As Util.o.SQLT.clsSQLT = New Util.o.SQLT.clsSQLT
        Read_SQLCnnStrValidated = ""

        Try

            SQLT.Go_SqlOpenConnection(sqlCnnStr)
            If SQLT.ErrorNumber = 0 Then
                Read_SQLCnnStrValidated = sqlCnnStr
                SQLT.Go_SqlCloseConnection()
            Else
                WriteLog("", SQLT.ErrorDescription & " - " & SQLT.ErrorDescription, True, False)
            End If

        Catch ex As Exception
            WriteLog("", ex.ToString, True, False)
        Finally
            SQLT = Nothing
        End Try

    End Function

    Public Function Read_SQLConnectionProperties() As Boolean

        Dim RegistryT As clsRegistry_DAL = New clsRegistry_DAL()
        Dim SQLParameters() As String, SQLParameter() As String
        Dim pntr As Integer

        Read_SQLConnectionProperties = False

        Try

            With SQLConnectionProperties 'primeiro les todos os parametros em bruto 

                .ConnectionString = RegistryT.Get_RegValue("ConnectionString")
                .SQLProtocol = RegistryT.Get_RegValue("SQLProtocol")
                .SQLLoginEnabled = RegistryT.Get_RegValue("SQLLoginEnabled")
                .SQL2005READY = RegistryT.Get_RegValue("SQL2005READY")
                .RawCnnStrJ = RegistryT.Get_RegValue("RawCnnStrJ")
                .SQLRolesDisabled = RegistryT.Get_RegValue("SQLRolesDisabled")
                .RemoteServerName = RegistryT.Get_RegValue("RemoteServerName")

                'interpreta os parametros lidos e cria variaveis
                Dim SQLParameterInUse As String = SQLConnectionProperties.ConnectionString
                'para o caso de ser uma ligação remota 

                'substitui o servidor local por um remoto
                If Not .RemoteServerName = "" Then
                    ' Only the working copy changes; .ConnectionString keeps the registry text.
                    ' Case is ignored, so "Data Source=(local)" with RemoteServerName SRV2 becomes
                    ' "Data Source=SRV2".
                    SQLParameterInUse = Replace(SQLParameterInUse, "(LOCAL)", .RemoteServerName, , , vbTextCompare)
                End If

                ' Cleared first so that a key missing from the string leaves its part empty
                ' instead of keeping a value from an earlier call.
                .CnnStrProp.Provider = ""
                .CnnStrProp.Server = ""
                .CnnStrProp.Database = ""
                .CnnStrProp.Login = ""
                .CnnStrProp.Password = ""
                SQLParameters = Split(Trim(SQLParameterInUse), ";")
                For pntr = 0 To SQLParameters.Length - 1
                    ' Keys are compared in upper case but are not trimmed, so each must follow its
                    ' semicolon directly, and only the text between the first and second "=" is
                    ' kept. For "Provider=SQLOLEDB;Data Source=SRV1;Initial Catalog=DB1" the parts
                    ' become SQLOLEDB, SRV1 and DB1, with Login and Password empty. A listed key
                    ' with no "=" makes SQLParameter(1) throw, and the Catch turns that into a
                    ' False result.
                    SQLParameter = Split(SQLParameters(pntr), "=")
                    Select Case UCase(SQLParameter(0))
                        Case "PROVIDER" : .CnnStrProp.Provider = CStr(SQLParameter(1))
                        Case "DATA SOURCE" : .CnnStrProp.Server = CStr(SQLParameter(1))
                        Case "INITIAL CATALOG" : .CnnStrProp.Database = CStr(SQLParameter(1))
                        Case "USER ID" : .CnnStrProp.Login = CStr(SQLParameter(1))
                        Case "PASSWORD" : .CnnStrProp.Password = CStr(SQLParameter(1))
                    End Select
                Next
            End With

            Read_SQLConnectionProperties = True

        Catch ex As Exception
            WriteLog("", ex.ToString, True, False)
        Finally
            RegistryT = Nothing
        End Try

    End Function

End Class
