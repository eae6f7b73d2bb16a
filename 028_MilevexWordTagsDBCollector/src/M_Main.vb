''' <summary>
''' Gathers the folders, file names and SQL Server connection settings that the program reads from
''' the shared record PP. Fill_ProgramProperties must run first. It sets AppPath, then calls
''' Read_Get_Prop_From_File, so GET_PROP_FROM_FILE chooses where Get_MileVexProperty looks, and then
''' builds every other path from RemotePath. Get_MileVexProperty reads a named setting either
''' through MileVex.JPM property files or from the local machine registry. Errors are logged through
''' WriteLog and never rethrown, so callers see False or an empty string instead.
''' </summary>
Public Module M_Main

    ''' <summary>
    ''' Holds default values until Fill_ProgramProperties fills it.
    ''' </summary>
    Public PP As ProgramProperties
    Public DBInfo As sDBInfo
    ''' <summary>
    ''' True selects the JPM property files and False selects the registry; Read_Get_Prop_From_File
    ''' sets it.
    ''' </summary>
    Public GET_PROP_FROM_FILE As Boolean
    ''---------------------------------------------------------------------------------------------------------------------
    ''---------------------------------------------------------------------------------------------------------------------
    ''---------------------------------------------------------------------------------------------------------------------
    Public AbortReplacer As Boolean
    ''---------------------------------------------------------------------------------------------------------------------
    Public Function Fill_ProgramProperties() As Boolean


        ' The function returns False if any step throws, but fields assigned before the failure
        ' stay in PP.
        Try
            Fill_ProgramProperties = False

            ' The trailing backslash lets every later path be built by plain concatenation.
            PP.AppPath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\"
            ' This must come before the first Get_MileVexProperty call, or the flag keeps its
            ' previous value and the wrong source is read.
            Read_Get_Prop_From_File()

            PP.RemotePath = Get_MileVexProperty("RemotePath", True)
            ' With no RemotePath setting, all data folders fall back to the executable's own
            ' folder.
            If PP.RemotePath = "" Then PP.RemotePath = PP.AppPath

            PP.LogPath = PP.RemotePath & "LOG\"
            PP.DocPath = Get_DocumentsFolder(PP.RemotePath)

            PP.TmpWordTagsExport = PP.RemotePath & "TMPWORDTAGSEXPORTED\"

            PP.XMLPath = PP.RemotePath & "MODELOS\WORDTAGSREPLACER\"
            PP.XMLModelo = "WORDTAGS.XML"

            PP.FileName_UserDefinedTags_DB = "UserDefinedTags_DB.wtr"
            PP.FileName_UserConfig = "UserConfig.wtr"
            PP.FileName_UserDefinedTags_User = "UserDefinedTags_User.wtr"

            '-----------------------------------------------------------------------
            '-----------------------------------------------------------------------
            Dim A As Long
            Dim Pattern As String
            Dim CnnProp As String

            ' These defaults remain for any key that the stored connection string does not
            ' contain.
            PP.Database = "Milevex"
            PP.DataSource = "dbserver.example\SQLINSTANCE"
            PP.UserName = ""
            PP.Password = ""

            CnnProp = Get_MileVexProperty("ConnectionString", True)
            If CnnProp <> "" Then
                ' Appending ";" gives the last key a terminator. For example, "Data
                ' Source=S1;Initial Catalog=DB1" becomes "...DB1;". The 16-character pattern is
                ' found at position 16, so the value starts at 32, the ";" sits 4 characters into
                ' the remainder, and Mid takes 3 characters to give "DB1".
                CnnProp = CnnProp & ";"
                Pattern = "INITIAL CATALOG="
                ' Keys are matched case-insensitively but values keep their original case. A key
                ' written with spaces around "=" is not matched.
                A = InStr(UCase$(CnnProp), Pattern)
                If A > 0 Then PP.Database = Mid$(CnnProp, A + Len(Pattern), InStr(Mid$(CnnProp, A + Len(Pattern)), ";") - 1)

                Pattern = "DATA SOURCE="
                A = InStr(UCase$(CnnProp), Pattern)
                If A > 0 Then PP.DataSource = Mid$(CnnProp, A + Len(Pattern), InStr(Mid$(CnnProp, A + Len(Pattern)), ";") - 1)

                Pattern = "USER ID="
                A = InStr(UCase$(CnnProp), Pattern)
                If A > 0 Then PP.UserName = Mid$(CnnProp, A + Len(Pattern), InStr(Mid$(CnnProp, A + Len(Pattern)), ";") - 1)

                Pattern = "PASSWORD="
                A = InStr(UCase$(CnnProp), Pattern)
                If A > 0 Then PP.Password = Mid$(CnnProp, A + Len(Pattern), InStr(Mid$(CnnProp, A + Len(Pattern)), ";") - 1)
            End If

            ' This line is reached only when nothing above threw.
            Fill_ProgramProperties = True

        Catch ex As Exception
            WriteLog("", ex.ToString, Util.o.Log.clsMain.eLogtype.Warning, True)
        End Try

    End Function
    '----------------------------------------------------------------------------------
    '----------------------------------------------------------------------------------
    '----------------------------------------------------------------------------------
    Public Function Get_MileVexProperty(PropName As String, IsCnnProp As Boolean) As String

        Dim JPM As MileVex.JPM.clsMain
        Dim BrowserReg As Util.o.GenericLib.Registry

        ' Callers receive "" when a setting is missing or reading it fails.
        Get_MileVexProperty = ""

        Try

            If GET_PROP_FROM_FILE = True Then
                JPM = New MileVex.JPM.clsMain

                If JPM Is Nothing = False Then
                    JPM.FilePropPath = PP.AppPath & "\"
                    JPM.FileCnnPropName = "JCP.JCF"
                    JPM.FileGenericPropName = "JGP.JCF"
                    JPM.Id_utiliza = 0
                    JPM.LogPath = PP.LogPath

                    ' IsCnnProp chooses Get_CnnProp over Get_GenericProp.
                    If IsCnnProp = True Then
                        Get_MileVexProperty = JPM.Get_CnnProp(PropName)

                        ' A connection property not found under AppPath is retried from
                        ' RemotePath. RemotePath itself is excluded because it is the value being
                        ' resolved and is not yet known.
                        If UCase$(PropName) <> "REMOTEPATH" And Get_MileVexProperty = "" Then
                            JPM.FilePropPath = PP.RemotePath
                            Get_MileVexProperty = JPM.Get_CnnProp(PropName)
                        End If

                    Else
                        Get_MileVexProperty = JPM.Get_GenericProp(PropName)
                    End If
                Else
                    WriteLog("", "Modulo não disponivel «MileVex.JPM»", Util.o.Log.clsMain.eLogtype.Warning, True)
                End If
            Else
                BrowserReg = New Util.o.GenericLib.Registry
                ' The plain key is tried first and the wow6432node key only when the first gives
                ' "".
                Get_MileVexProperty = BrowserReg.Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\SELNEFEN\MILEVEX", PropName)
                If Get_MileVexProperty = "" Then Get_MileVexProperty = BrowserReg.Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\wow6432node\SELNEFEN\MILEVEX", PropName)
            End If

            ' Trimming makes a value that is only whitespace compare equal to "" in callers'
            ' checks.
            Get_MileVexProperty = Trim$(Get_MileVexProperty)

        Catch ex As Exception
            WriteLog("", "Get_MileVexProperty  - JalvoRa", Util.o.Log.clsMain.eLogtype.Warning, True)
        Finally
            JPM = Nothing
            BrowserReg = Nothing
        End Try

    End Function

    Public Sub Read_Get_Prop_From_File()

        Try
            ' Only the presence of a file named Get_Prop_From_File beside the executable matters;
            ' its contents are never read.
            GET_PROP_FROM_FILE = System.IO.File.Exists(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\Get_Prop_From_File")
        Catch ex As Exception
            WriteLog("", "Read_Get_Prop_From_File - Milevex.WordTagsDBCollector", Util.o.Log.clsMain.eLogtype.Warning, True)
        End Try

    End Sub
    '----------------------------------------------------------------------------------
    '----------------------------------------------------------------------------------
    '----------------------------------------------------------------------------------
    Structure ProgramProperties
        Dim AppPath As String
        Dim RemotePath As String
        Dim LogPath As String
        Dim DocPath As String
        Dim XMLPath As String
        Dim XMLModelo As String
        Dim Database As String
        Dim DataSource As String
        Dim UserName As String
        Dim Password As String
        Dim TmpWordTagsExport As String
        Dim FileName_UserDefinedTags_DB As String
        Dim FileName_UserDefinedTags_User As String
        Dim FileName_UserConfig As String
        Dim INTEGRATEDSECURITY As Boolean
    End Structure
    '----------------------------------------------------------------------------------
    '----------------------------------------------------------------------------------
    '----------------------------------------------------------------------------------
    Structure sDBInfo
        Dim FilePath As String
        Dim IdPasPro As String
        Dim IdDet As String

    End Structure

End Module
