''' <summary>
''' Base of the helpers that log each step (FilesAndDirectories): Set_log writes the step as one
''' record of the dated log file in the Log folder beside this assembly.
''' </summary>
Public Class clsLog

    Public Enum eLogType
        elt_Info = 0
        elt_Warnings = 1
        elt_Errors = 2
    End Enum

    Public Sub Set_log(ByVal Id As Integer, ByVal Msg As String, ByVal LogType As eLogType)
        Dim objLog As New Util.o.Log.clsMain
        Try
            objLog._AppName = GetType(clsLog).Assembly.GetName().Name
            objLog._FilePath = IO.Path.GetDirectoryName(GetType(clsLog).Assembly.Location) & "\Log\"
            Select Case LogType
                Case eLogType.elt_Errors : objLog._LogType = Util.o.Log.clsMain.eLogtype.Erro
                Case eLogType.elt_Warnings : objLog._LogType = Util.o.Log.clsMain.eLogtype.Warning
                Case Else : objLog._LogType = Util.o.Log.clsMain.eLogtype.Normal
            End Select
            objLog._LogDesc = If(Id = -1, "", Id & " ") & Msg
            objLog.Go_WriteLog()
        Catch ex As Exception
        End Try
    End Sub

End Class
