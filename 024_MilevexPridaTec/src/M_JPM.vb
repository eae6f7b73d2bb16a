' Reads and writes named application properties in one of two stores, chosen by the
' GET_PROP_FROM_FILE flag: JCF property files handled by MileVex.JPM.clsMain, or values under the
' LocalMachine registry. Read_Get_Prop_From_File sets that flag from whether a marker file exists
' beside the running assembly, so it has to run before the getter and setter. Until then the flag
' is False and the registry is used. Errors in either store are logged and give an empty string or
' False.
Option Compare Text
Module M_JPM
    ''' <summary>
    ''' Shared by both property routines: True selects the JCF property files, and False selects the
    ''' registry.
    ''' </summary>
    Public GET_PROP_FROM_FILE As Boolean

    Public Function Get_MileVexProperty(ByVal PropName As String, ByVal IsCnnProp As Boolean) As String
        Dim WSJP As MileVex.JPM.clsMain
        Dim Retorno As String = ""
        Dim RegJ As Util.o.GenericLib.Registry
        Try
            If GET_PROP_FROM_FILE Then
                WSJP = New MileVex.JPM.clsMain
                If Not WSJP Is Nothing Then
                    WSJP.FilePropPath = PP.AppPath & "\"
                    WSJP.FileCnnPropName = "JCP.JCF"
                    WSJP.FileGenericPropName = "JGP.JCF"
                    WSJP.Id_utiliza = 0
                    WSJP.LogPath = PP.LogPath
                    If IsCnnProp Then
                        Retorno = WSJP.Get_CnnProp(PropName)
                        ' Connection properties missing from the files under PP.AppPath are looked
                        ' up again under PP.RemotePath. REMOTEPATH itself is excluded, because
                        ' that fallback location depends on it.
                        If UCase(PropName) <> "REMOTEPATH" And Retorno = "" Then
                            WSJP.FilePropPath = PP.RemotePath
                            Retorno = WSJP.Get_CnnProp(PropName)
                        End If
                    Else
                        Retorno = WSJP.Get_GenericProp(PropName)
                    End If
                Else
                    WriteLog("Modulo não disponivel «MileVex.JPM»", Util.o.Log.clsMain.eLogtype.Report, False)
                End If
            Else
                RegJ = New Util.o.GenericLib.Registry
                Retorno = RegJ.Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\SELNEFEN\MILEVEX", PropName)
                ' If the main key lacks the value, the Wow6432Node view of the same key is tried.
                If Retorno = "" Then Retorno = RegJ.Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\wow6432node\SELNEFEN\MILEVEX", PropName)
            End If
            Retorno = Trim(Retorno)
        Catch EXT As Exception
            WriteLog(EXT.ToString, Util.o.Log.clsMain.eLogtype.Report, False)
        Finally
            WSJP = Nothing
            RegJ = Nothing
        End Try
        Return Retorno
    End Function
    Public Function Set_MileVexProperty(ByVal PropName As String, ByVal IsCnnProp As Boolean, ByVal Info As String) As Boolean
        Dim WSJP As MileVex.JPM.clsMain
        Dim Retorno As Boolean = False
        Dim RegJ As Util.o.GenericLib.Registry
        Try
            RegJ = New Util.o.GenericLib.Registry
            If GET_PROP_FROM_FILE Then
                WSJP = New MileVex.JPM.clsMain
                If Not WSJP Is Nothing Then
                    WSJP.FilePropPath = PP.AppPath & "\"
                    WSJP.FileCnnPropName = "JCP.JCF"
                    WSJP.FileGenericPropName = "JGP.JCF"
                    WSJP.Id_utiliza = 0
                    WSJP.LogPath = PP.LogPath
                    If IsCnnProp Then
                        Retorno = WSJP.Set_CnnProp(PropName, Info, True)
                    Else
                        Retorno = WSJP.Set_GenericProp(PropName, Info, True)
                    End If
                Else
                    WriteLog("Modulo não disponivel «MileVex.JPM»", Util.o.Log.clsMain.eLogtype.Report, False)
                End If
            Else
                ' Registry writes go only to the main key, not to the Wow6432Node key that the
                ' getter also reads.
                Retorno = RegJ.Set_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\SELNEFEN\MILEVEX", PropName, Info)
            End If
            Retorno = Trim(Retorno)
        Catch EXT As Exception
            WriteLog(EXT.ToString, Util.o.Log.clsMain.eLogtype.Report, False)
        Finally
            WSJP = Nothing
            RegJ = Nothing
        End Try
        Return Retorno
    End Function
    Public Sub Read_Get_Prop_From_File()
        Try
            ' The marker file's contents are ignored; only its existence next to the executing
            ' assembly turns on file-based properties.
            GET_PROP_FROM_FILE = IO.File.Exists(IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location) & "\Get_Prop_From_File")
        Catch EXT As Exception
            WriteLog("Genéric Error", Util.o.Log.clsMain.eLogtype.Report, False)
        End Try
    End Sub
End Module
