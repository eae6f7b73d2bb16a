''' <summary>
''' The document folders under RemotePath: DOC\ (or the folder that DOC.lnk or a DOCPATH line of
''' FRedirect.fcfg names), and the workflow's pending and pre-classified documents in its
''' PENDENTES\ and PRECLASSIFICADOS\ subfolders. Every path ends with "\".
''' </summary>
Public Module M_Paths

  Public Function Get_DocumentsFolder(ByVal RemotePATH As String) As String
    If Right(RemotePATH, 1) <> "\" Then RemotePATH = RemotePATH & "\"
    Get_DocumentsFolder = RemotePATH & "DOC\"
    Try
      If System.IO.File.Exists(RemotePATH & "DOC.lnk") Then
        Dim myPath As String = CStr(CreateObject("WScript.Shell").CreateShortcut(RemotePATH & "DOC.lnk").targetPath)
        If Right(myPath, 1) <> "\" Then myPath = myPath & "\"
        If System.IO.Directory.Exists(myPath) Then Return myPath
      End If
    Catch ex As Exception
    End Try
    Try
      If System.IO.File.Exists(RemotePATH & "FRedirect.fcfg") Then
        For Each myLine As String In System.IO.File.ReadAllLines(RemotePATH & "FRedirect.fcfg", System.Text.Encoding.GetEncoding("iso-8859-1"))
          Dim mySplit() As String = Split(myLine, "=")
          If UBound(mySplit) = 1 AndAlso UCase(mySplit(0)) = "DOCPATH" Then
            Dim myPath As String = mySplit(1) & IIf(Right(mySplit(1), 1) <> "\", "\", "")
            If System.IO.Directory.Exists(myPath) Then Get_DocumentsFolder = myPath
          End If
        Next
      End If
    Catch ex As Exception
    End Try
  End Function

  Public Function Get_DocumentsFolder_Pendentes(ByVal RemotePATH As String) As String
    Return Get_DocumentsFolder(RemotePATH) & "PENDENTES\"
  End Function

  Public Function Get_DocumentsFolder_PreClassificados(ByVal RemotePATH As String) As String
    Return Get_DocumentsFolder(RemotePATH) & "PRECLASSIFICADOS\"
  End Function

End Module
