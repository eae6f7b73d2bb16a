Imports Util.o.SQLT

''' <summary>
''' The application-wide reads of 010's clsApplication_BLL: the activation code (COD_ACT, as
''' clsDefGerais_DAL reads it), the time entries written, and the servers and programs connected
''' (DYNAMIC_LOGINS, counted as clsUsers_DAL counts the users). A failed read gives -1.
''' </summary>
Public Class clsApplication
    Inherits clsDefGerais_DAL

    ''' <summary>The time entries (DET rows) written.</summary>
    Public Function Read_GravacoesEfectuadas() As Long
        Return Read_Count("SELECT COUNT(*) AS CTR FROM DET (NOLOCK)")
    End Function

    ''' <summary>The server sessions in DYNAMIC_LOGINS.</summary>
    Public Function Read_JGServersConnected() As Long
        Return Read_Count("SELECT COUNT(*) AS CTR FROM DYNAMIC_LOGINS (NOLOCK) WHERE ISSERVER=1")
    End Function

    ''' <summary>The program sessions in DYNAMIC_LOGINS.</summary>
    Public Function Read_MilevexsConnectedCtr() As Int32
        Return New clsUsers_DAL With {.SQLConnectionString = SQLConnectionString, .logPath = logPath}.Read_CtrRegUserConnected()
    End Function

    Private Function Read_Count(ByVal MSQL As String) As Long
        Dim SQLT As New clsSQLT
        Read_Count = -1
        Try
            If SQLT.Go_SqlOpenConnection(SQLConnectionString) AndAlso SQLT.Go_SqlCreateCommand(False) Then
                Using dbReader As SqlClient.SqlDataReader = SQLT.Go_ExecuteCommand(MSQL)
                    If dbReader IsNot Nothing AndAlso dbReader.Read() Then Read_Count = dbReader("CTR")
                End Using
            End If
            If SQLT.ErrorNumber <> 0 Then WriteLog(logPath, SQLT.ErrorNumber & " - " & SQLT.ErrorDescription)
        Catch ex As Exception
            WriteLog(logPath, ex.ToString)
        Finally
            SQLT.Go_SqlCloseCommand(False)
            SQLT.Go_SqlCloseConnection()
        End Try
    End Function

End Class
