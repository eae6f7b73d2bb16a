Imports Util.o.Log

''' <summary>The program's settings on the server for 017's login: the DEFGERAIS flags.</summary>
Public Class clsProgProp_BLL

    Public Property SQLConnectionString As String
    Public Property LogPath As String

    ''' <summary>DEFGERAIS as flags indexed by position (1-based); Nothing when the read throws.</summary>
    Public Function Get_DefinicoesGeraisSrv() As Boolean()
        Get_DefinicoesGeraisSrv = Nothing
        Try
            Get_DefinicoesGeraisSrv = New MileVex.o.DAL.clsDefGerais_DAL With {.SQLConnectionString = SQLConnectionString, .logPath = LogPath}.Read_DefinicoesGeraisServer()
        Catch ex As Exception
            WriteLog(LogPath, ex.ToString, clsMain.eLogtype.Erro, False)
        End Try
    End Function

End Class
