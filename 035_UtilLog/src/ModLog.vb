''' <summary>
''' The log call of the Util.CPostal dialog (003), as 033's modLog.Writelog_AA makes it: one record
''' of this program, in the dated file of the LOG folder beside this library.
''' </summary>
Public Module ModLog

    Public Function Writelog_AA(ByVal InfoText As String, Optional ByVal LogType As clsMain.eLogtype = clsMain.eLogtype.Indefinido, Optional ByVal ShowLogInfo As clsMain.eRegShowLogInfo = clsMain.eRegShowLogInfo.RegInFile) As Boolean
        Try
            Dim clsL As New clsMain
            Dim Caller As Reflection.AssemblyName = Reflection.Assembly.GetCallingAssembly().GetName()
            clsL._AppName = Caller.Name
            clsL._AppVersion = Caller.Version.Major & "." & Caller.Version.Minor & "." & Caller.Version.Build
            clsL._FilePath = IO.Path.GetDirectoryName(GetType(clsMain).Assembly.Location) & "\LOG\"
            clsL._HostName = Net.Dns.GetHostName()
            clsL._LoginUser = Environment.UserName
            clsL._LogType = LogType
            clsL._LogDesc = InfoText
            clsL._RegShoeLogInfo = ShowLogInfo
            Return clsL.Go_ProcessLog()
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Atenção")
            Return False
        End Try
    End Function

End Module
