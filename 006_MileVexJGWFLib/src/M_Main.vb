' Keeps the program's shared settings in PP and fills them from properties that come either from
' the JCP.JCF and JGP.JCF files through clsMain or from the LocalMachine registry. The source is
' chosen by GET_PROP_FROM_FILE. Read_Get_Prop_From_File sets that flag when a marker file sits
' beside the assembly. Fill_ProgramProperties sets the flag first, then resolves RemotePath and
' the folders built on it. Last, it parses ConnectionString into PP.Database, DataSource, UserName
' and Password, which other modules pass to SetSQLServer.
Imports MileVex.ZaldaDex
Imports MileVex.JPM
Imports Util.o.GenericLib.Registry
Imports Util.o.GenericLib
Public Module M_Main

  Public LastProcessed As Integer

  Public Structure ProgramProperties
    Dim AppPath As String
    Dim RemotePath As String
    Dim LogPath As String
    Dim XMLPath As String
    Dim XMLModelo As String

    Dim Database As String
    Dim DataSource As String
    Dim UserName As String
    Dim Password As String

    Dim Paths As sPaths
  End Structure
  ''' <summary>
  ''' Shared by every module and filled only by Fill_ProgramProperties, so database calls made
  ''' before it has run see empty fields.
  ''' </summary>
  Public PP As ProgramProperties

  Public Structure sDBInfo
    Dim FilePath As String
    Dim IdPasPro As String
  End Structure
  Public DBInfo As sDBInfo

  Public Structure sPaths
    Dim DocPendentes As String
    Dim DocPreClassificados As String
    Dim Doc As String
  End Structure

  ''' <summary>
  ''' Stays False until Read_Get_Prop_From_File runs, so earlier lookups go to the registry.
  ''' </summary>
  Public GET_PROP_FROM_FILE As Boolean

  Function Fill_ProgramProperties() As Boolean

    Dim ret As Boolean
    Try
      ret = False
      Go_Log("Fill_ProgramProperties", "START", "JalvoRa_TESTE")
      PP.AppPath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\"
      ' Must run before the first Get_MileVexProperty call, because that call chooses between the
      ' files and the registry by GET_PROP_FROM_FILE.
      Read_Get_Prop_From_File()
      ' PP.LogPath and PP.RemotePath are still empty at this point, so a file-mode lookup gets no
      ' log path. RemotePath is also excluded from the remote-folder retry.
      PP.RemotePath = Get_MileVexProperty("RemotePath", True)
      If PP.RemotePath = "" Then PP.RemotePath = PP.AppPath
      ' Adds a trailing backslash so the folder names appended below join correctly. Example:
      ' "\\srv\share" becomes "\\srv\share\", which gives a LogPath of "\\srv\share\LOG\".
      If Right(PP.RemotePath, 1) <> "\" Then PP.RemotePath = PP.RemotePath & "\"
      PP.LogPath = PP.RemotePath & "LOG\"
      PP.Paths.Doc = Get_DocumentsFolder(PP.RemotePath)
      Go_Log("Fill_ProgramProperties", "Get Pendentes", "JalvoRa_TESTE")
      PP.Paths.DocPendentes = Get_DocumentsFolder_Pendentes(PP.RemotePath)
      Go_Log("Fill_ProgramProperties", "End Get Pendentes : " & PP.Paths.DocPendentes, "JalvoRa_TESTE")

      Go_Log("Fill_ProgramProperties", "Get PreClassificados", "JalvoRa_TESTE")
      PP.Paths.DocPreClassificados = Get_DocumentsFolder_PreClassificados(PP.RemotePath)
      Go_Log("Fill_ProgramProperties", "End Get PreClassificados : " & PP.Paths.DocPreClassificados, "JalvoRa_TESTE")

      PP.XMLPath = PP.RemotePath & "MODELOS\WORDTAGSREPLACER\"
      PP.XMLModelo = "WORDTAGS.XML"
      ' These defaults hold when ConnectionString is empty. An empty user name and password pair
      ' with integrated security in Get_IntegratedSecurity.
      PP.Database = "Milevex"
      PP.DataSource = "DBSERVER.example\SELNEFEN"
      PP.UserName = ""
      PP.Password = ""
      Dim Sub_Str As String
      Dim IPos As Long
      Dim ConnectionString As String
      ConnectionString = Get_MileVexProperty("ConnectionString", True)
      If ConnectionString <> "" Then
        If Right(ConnectionString, 1) <> ";" Then ConnectionString = ConnectionString & ";"
        Sub_Str = "INITIAL CATALOG="
        IPos = InStr(UCase(ConnectionString), Sub_Str)
        ' The value runs from after the key up to the next ";", which is appended above when the
        ' string lacks a final one. Initial Catalog and Data Source must be present. Example:
        ' "Data Source=S1;Initial Catalog=Db1;" gives Database "Db1". The key match ignores case,
        ' but the value keeps its case.
        PP.Database = Mid(ConnectionString, IPos + Len(Sub_Str), InStr(Mid(ConnectionString, IPos + Len(Sub_Str)), ";") - 1)

        Sub_Str = "DATA SOURCE="
        IPos = InStr(UCase(ConnectionString), Sub_Str)
        PP.DataSource = Mid(ConnectionString, IPos + Len(Sub_Str), InStr(Mid(ConnectionString, IPos + Len(Sub_Str)), ";") - 1)

        Sub_Str = "USER ID="
        IPos = InStr(UCase(ConnectionString), Sub_Str)
        ' User ID and Password are optional. When either key is missing, its field keeps the empty
        ' default.
        If IPos > 0 Then PP.UserName = Mid(ConnectionString, IPos + Len(Sub_Str), InStr(Mid(ConnectionString, IPos + Len(Sub_Str)), ";") - 1)

        Sub_Str = "PASSWORD="
        IPos = InStr(UCase(ConnectionString), Sub_Str)
        If IPos > 0 Then PP.Password = Mid(ConnectionString, IPos + Len(Sub_Str), InStr(Mid(ConnectionString, IPos + Len(Sub_Str)), ";") - 1)
      End If
      ' Reached only when no exception was raised. The Finally block logs END in either case.
      ret = True
    Catch ex As Exception
      Go_Log("Fill_ProgramProperties", "END - ERRO : " & ex.ToString, "JalvoRa_TESTE")
    Finally
      Go_Log("Fill_ProgramProperties", "END", "JalvoRa_TESTE")
    End Try
    Return ret
  End Function

  ''' <summary>
  ''' Returns the trimmed value, or an empty string when the property is not found or an exception
  ''' is caught.
  ''' </summary>
  Function Get_MileVexProperty(ByVal PropName As String, ByVal IsCnnProp As Boolean) As String

    'Function to read a property from MileVex Registry (HKEY_LOCAL_MACHINE\SOFTWARE\SELNEFEN\MILEVEX)

    Dim Get_Prop_From_File As clsMain
    Dim oRegistry As Util.o.GenericLib.Registry

    Get_MileVexProperty = ""

    Try

      If M_Main.GET_PROP_FROM_FILE Then
        Get_Prop_From_File = New clsMain()
        If Not Get_Prop_From_File Is Nothing Then
          ' AppPath already ends with a backslash, and another one is appended here.
          Get_Prop_From_File.FilePropPath = PP.AppPath & "\"
          Get_Prop_From_File.FileCnnPropName = "JCP.JCF"
          Get_Prop_From_File.FileGenericPropName = "JGP.JCF"
          Get_Prop_From_File.Id_utiliza = 0
          Get_Prop_From_File.LogPath = PP.LogPath

          If IsCnnProp Then
            Get_MileVexProperty = Get_Prop_From_File.Get_CnnProp(PropName)
            ' A connection property missing from the application folder is looked up again in the
            ' folder given by PP.RemotePath. RemotePath itself is skipped because it is the value
            ' that defines that folder.
            If UCase(PropName) <> "REMOTEPATH" And Get_MileVexProperty = "" Then
              Get_Prop_From_File.FilePropPath = PP.RemotePath
              Get_MileVexProperty = Get_Prop_From_File.Get_CnnProp(PropName)
            End If
          Else
            ' Generic properties are read only from the application folder and have no remote
            ' retry.
            Get_MileVexProperty = Get_Prop_From_File.Get_GenericProp(PropName)
          End If
        Else
          ProcessError(Get_MileVexProperty, -1, "Modulo não disponivel «MileVex.JPM»", "", "JalvoRa")
        End If
      Else

        oRegistry = New Util.o.GenericLib.Registry

        ' Looks first under SOFTWARE\SELNEFEN\MILEVEX. If that gives nothing, it tries the
        ' wow6432node key, where Windows places 32-bit program entries on 64-bit systems.
        Get_MileVexProperty = oRegistry.Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\SELNEFEN\MILEVEX", PropName)
        If Get_MileVexProperty = "" Then
          Get_MileVexProperty = oRegistry.Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\wow6432node\SELNEFEN\MILEVEX", PropName)
        End If
      End If

      Get_MileVexProperty = Trim(Get_MileVexProperty)

    Catch ex As Exception
      ProcessError("Get_MileVexProperty ", ClsSQL.ErrorNumber, ClsSQL.ErrorDescription, sSQL, "JGWFLib")
    Finally
      Get_Prop_From_File = Nothing
      oRegistry = Nothing
    End Try

  End Function

  ''' <summary>
  ''' Only the marker file's existence matters; its contents are never read. If the check throws,
  ''' the flag keeps its previous value.
  ''' </summary>
  Sub Read_Get_Prop_From_File()

    Try
      GET_PROP_FROM_FILE = System.IO.File.Exists(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\Get_Prop_From_File")
    Catch ex As Exception
      ProcessError("Read_Get_Prop_From_File ", "-1", "Generic error", ex.ToString, "JGWFLib")
    End Try

  End Sub

End Module
