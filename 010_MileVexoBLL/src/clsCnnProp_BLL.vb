' Builds a SQL Server connection string from connection properties read through the data layer,
' and then has the data layer validate it. Callers set SQLConnectionProperties, call
' Get_CnnProperties, and get back the completed properties, or Nothing when the read or the
' validation yields nothing.
Imports Util.o.Log.clsMain
Imports MileVex.o.VO.clsCnnProp_VO
Imports MileVex.o.VO.clsCnnString_VO
Imports MileVex.o.DAL.clsCnnProp_DAL
Imports MileVex.o.BLL.clsDefRegionais_BLL

Public Class clsCnnProp_BLL
    ''' <summary>
    ''' Input and output of Get_CnnProperties: its value is handed to the data layer before the
    ''' read, and it is replaced by the data layer's result once the read succeeds.
    ''' </summary>
    Public SQLConnectionProperties As sSQLCnnProp
    ''' <summary>
    ''' Returns the data layer's validated form of the string, or an empty string when the call
    ''' throws; the error is logged and not rethrown.
    ''' </summary>
    Private Function get_SQLCnnStrValidated(sqlCnnStr As String) As String
        Dim cDataProvider = New MileVex.o.DAL.clsCnnProp_DAL
        get_SQLCnnStrValidated = ""
        Try
            get_SQLCnnStrValidated = cDataProvider.Read_SQLCnnStrValidated(sqlCnnStr)
        Catch ex As Exception
            WriteLog("", ex.ToString, eLogtype.Error, False)
        Finally
            cDataProvider = Nothing
        End Try
    End Function

    ''' <summary>
    ''' A VB6_VBNET of 0 adds a Provider entry, and any other value leaves it out. Each key is added
    ''' only when its value is non-empty. Example: VB6_VBNET 1, Server SRV, Database DB, protocol
    ''' TCP and no login give "Server=SRV;Database=DB;Network Library=DBMSSOCN;".
    ''' </summary>
    Public Function Get_CnnProperties(VB6_VBNET As Integer) As sSQLCnnProp
        Dim cDataProvider = New MileVex.o.DAL.clsCnnProp_DAL
        Get_CnnProperties = Nothing
        Try
            cDataProvider.SQLConnectionProperties = SQLConnectionProperties
            If cDataProvider.Read_SQLConnectionProperties = True Then
                SQLConnectionProperties = cDataProvider.SQLConnectionProperties
                ' Maps the protocol to a SQL Server network library name: DBMSSOCN for TCP/IP and
                ' DBNMPNTW for named pipes. Any other value clears it, so no Network Library entry
                ' is written.
                If SQLConnectionProperties.SQLProtocol = "TCP" Then
                    SQLConnectionProperties.CnnStrProp.NetworkLib = "DBMSSOCN"
                ElseIf SQLConnectionProperties.SQLProtocol = "NP" Then
                    SQLConnectionProperties.CnnStrProp.NetworkLib = "DBNMPNTW"
                Else
                    SQLConnectionProperties.CnnStrProp.NetworkLib = ""
                End If
                Dim SQLCnnStr As String = ""
                If VB6_VBNET = 0 AndAlso SQLConnectionProperties.CnnStrProp.Provider <> "" Then SQLCnnStr += "Provider=" & SQLConnectionProperties.CnnStrProp.Provider & ";"
                If SQLConnectionProperties.CnnStrProp.Server <> "" Then SQLCnnStr += "Server=" & SQLConnectionProperties.CnnStrProp.Server & ";"
                If SQLConnectionProperties.CnnStrProp.Database <> "" Then SQLCnnStr += "Database=" & SQLConnectionProperties.CnnStrProp.Database & ";"
                If SQLConnectionProperties.CnnStrProp.Login <> "" Then SQLCnnStr += "UID=" & SQLConnectionProperties.CnnStrProp.Login & ";"
                If SQLConnectionProperties.CnnStrProp.Password <> "" Then SQLCnnStr += "PWD=" & SQLConnectionProperties.CnnStrProp.Password & ";"
                If SQLConnectionProperties.CnnStrProp.NetworkLib <> "" Then SQLCnnStr += "Network Library=" & SQLConnectionProperties.CnnStrProp.NetworkLib & ";"
                SQLConnectionProperties.ConnectionString = get_SQLCnnStrValidated(SQLCnnStr)
                If SQLConnectionProperties.ConnectionString <> "" Then
                    'testar se a connetion string está valida!!
                    Get_CnnProperties = SQLConnectionProperties
                End If
            Else
                'se retornar false não foram possivel obter registos validos
            End If
        Catch ex As Exception
            WriteLog("", ex.ToString, eLogtype.Error, False)
        Finally
            cDataProvider = Nothing
        End Try
    End Function

End Class
