' Builds and holds the program's runtime configuration, and declares the record shapes used for
' mail items, recipients, attachments, contacts, holidays and combo entries.
' Fill_ProgramProperties drives startup: it finds the install path in the Windows uninstall
' registry, then has Read_Get_Prop_From_File set GET_PROP_FROM_FILE, then reads properties through
' Get_MileVexProperty and parses the connection string into PP. Get_MileVexProperty branches on
' GET_PROP_FROM_FILE and reads PP.AppPath, PP.RemotePath and PP.LogPath, so it depends on the
' order of steps in Fill_ProgramProperties. PP and GET_PROP_FROM_FILE are shared module state that
' these routines both read and write.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Outlook
Imports System.Linq
Imports System.Windows.Forms
Imports MileVex.ValdeRiaLog
Imports MileVex.JalvoRa


Partial Public Module Principal

    ''' <summary>
    ''' Fill_ProgramProperties sets the path, Windows identity and connection-string fields; it
    ''' leaves IntegratedSecurity, ConnectionOK, SQLLoginEnabled, the _JG fields and the
    ''' DefGeraisServer flags at their defaults.
    ''' </summary>
    Public Structure ProgramProperties
        Dim AppPath As String
        Dim RemotePath As String ' Jugest.Esm Remoto
        Dim LogPath As String
        Dim DocPath As String
        Dim Database As String
        Dim DataSource As String
        Dim UserName As String
        Dim Password As String
        Dim WinUserName As String
        Dim WinUserDomain As String
        Dim ComputerName As String
        Dim IntegratedSecurity As Boolean   ' True or False
        Dim ConnectionOK As Boolean   ' True or False
        Dim SQLLoginEnabled As Boolean   ' True or False
        Dim ID_UTILIZA_JG As Long
        Dim UserName_JG As String
        Dim DefGeraisServer_46 As Boolean
        Dim DefGeraisServer_49 As Boolean
        Dim DefGeraisServer_74 As Boolean
    End Structure

    ''' <summary>
    ''' With no explicit values, the members number in declaration order, so Level_0 is 0 and
    ''' Level_9 is 9.
    ''' </summary>
    Public Enum ECompareLevel As Integer
        Level_0
        Level_1
        Level_2
        Level_3
        Level_4
        Level_5
        Level_6
        Level_7
        Level_8
        Level_9
    End Enum

#Region "CORRECAO FUNCIONAL"

    Public Structure myFoldersOutlook
        Dim folder_name As String
        Dim folder_entryID As String
        Dim folder_entryIDStore As String
        Dim n_entrada As Integer
        Dim id As Integer
    End Structure

    Public Structure myClassificaEmails
        Dim ID As Integer
        Dim des As String
        Dim des_original As String
        Dim data_ent_ As String
        Dim data_ent_proc As String
        Dim myHora1 As String
        Dim myMin1 As String
        Dim LOGIN As String
        Dim Classifica As Boolean

    End Structure

#End Region

    Public Structure myFeriados
        Dim myData As String
        Dim myTipo As String
        Dim myDes As String
    End Structure

    Public Structure TContactos
        Dim id As Long
        Dim Nome As String
        Dim Email As String
        Dim Existe As Boolean
    End Structure

    Public Structure myContactos
        Dim myFileAs As String
        Dim myFirstName As String
        Dim myLastName As String
        Dim myMorada As String
        Dim myLocalidade As String
        Dim myCPostal As String
        Dim myTelefone1 As String
        Dim myTelefone2 As String
        Dim myFax As String
        Dim myEmail As String
        Dim myEmail2 As String
        Dim myCheck As Boolean
    End Structure

    Public Structure myAttachments
        Dim myFileName As String
        Dim myPathName As String
        Dim myCheck As Boolean
        Dim myIdDoc As Long
    End Structure

''' <summary>
''' The arrays are declared without bounds, so they stay Nothing until sized with ReDim; the Count
''' fields are separate values that the structure does not keep in step with the arrays.
''' </summary>
Public Structure t_ArrayEmail
    Dim myFrom As String
    Dim mySubject As String
    Dim myDataEmail As String
    Dim Count_To As Integer
    Dim Count_CC As Integer
    Dim Count_BCC As Integer
    Dim myArrayTo() As String
    Dim myArrayCc() As String
    Dim myArrayBcc() As String
    Dim myFromName As String
    Dim myTo As String
    Dim myCC As String
    Dim myBCC As String
    Dim SenderEmailAddress As String
    Dim mySenderName As String
    Dim myGetEmail2Classificar As Boolean
    Dim myAttach_FileName() As String
    Dim myBody As String
    Dim mySentOn As String
    Dim myAttachCount As String
    Dim ReceivedTime As Date
End Structure

''' <summary>
''' As in t_ArrayEmail, para, cc, bcc and Attach are unsized until ReDim, and each lng field beside
''' them is a separate value.
''' </summary>
Public Structure tLista
    Dim id As Long
    Dim Icon_Attach As Long
    Dim Icon_Mensagem As Long

    Dim de As String
    Dim DeEndereco As String
    Dim assunto As String
    Dim Data As String
    Dim mensagem As String
    Dim FileType As String
    Dim para() As tPara
    Dim lngPara As Long
    Dim cc() As tCC
    Dim lngCC As Long
    Dim bcc() As tBCC
    Dim lngBCC As Long
    Dim Attach() As tAttach
    Dim lngAttach As Long
    Dim TemCertificado As Long '-> A PÔR A 0
    Dim temMDDE As Long '-> RETORNA IDENTIFICADOR DO DOCUMENTO QUE ORIGINOU O E-MAIL
End Structure

''' <summary>
''' A single-field wrapper gives recipient arrays a named element type; tCC and tBCC below follow
''' the same pattern.
''' </summary>
Public Structure tPara : Dim ParaRecipientes As String : End Structure

Public Structure tAttach
    Dim Filename As String
    Dim PathName As String
End Structure

Public Structure tCC : Dim CcRecipientes As String : End Structure
Public Structure tBCC : Dim BccRecipientes As String : End Structure

    Public Structure myFillCombo
        Dim myStr As String
        Dim myID As Long
    End Structure

    ''' <summary>
    ''' Returns True only if every step finishes; any exception is swallowed and the result stays
    ''' False, with PP possibly only partly filled.
    ''' </summary>
    Public Function Fill_ProgramProperties() As Boolean
        Try
            Fill_ProgramProperties = False
            PP.AppPath = GetSoftwareInstallationPath("MileVex")
            ' The search is repeated under the second display name when the first finds nothing.
            ' AppPath must be final before Read_Get_Prop_From_File runs, since it looks for its
            ' marker file there.
            If PP.AppPath = "" Then
                PP.AppPath = GetSoftwareInstallationPath("MileVex Server")
            End If

            ' Ler propriedades a partir do ficheiro
            Read_Get_Prop_From_File()

            ' RemotePath is read before PP.RemotePath has a value, which is why
            ' Get_MileVexProperty skips its RemotePath fallback for this name.
            PP.RemotePath = Get_MileVexProperty("RemotePath")
            If PP.RemotePath = "" Then
                PP.RemotePath = PP.AppPath
            End If
            ' A final backslash is ensured so the paths built from RemotePath join correctly, e.g.
            ' "\\srv\share" becomes "\\srv\share\" and LogPath becomes "\\srv\share\LOG\".
            If Right(PP.RemotePath, 1) <> "\" Then
                PP.RemotePath = PP.RemotePath & "\"
            End If

            ' LogPath is set here, so the earlier RemotePath lookup passed an unset LogPath to the
            ' property reader, while the ConnectionString lookup below gets this one.
            PP.LogPath = PP.RemotePath & "LOG\"
            MileVex.ValdeRiaLog.M_Log.LogPath = PP.LogPath
            MileVex.ValdeRiaLog.M_Log.LogFileName = "MileVexEmails"

            PP.DocPath = Get_DocumentsFolder(PP.RemotePath) ' remote ?
            PP.WinUserName = Environment.UserName
            PP.WinUserDomain = Environment.UserDomainName
            ' Host name comes from DNS and is not necessarily the NetBIOS computer name.
            PP.ComputerName = System.Net.Dns.GetHostName()

            Dim p As Long
            Dim CS_String As String
            Dim CS_Prop As String

            ' Each key is found case-insensitively, and its value runs up to the next ";". For
            ' "Data Source=SRV;Initial Catalog=DB;" this gives DataSource "SRV" and Database "DB".
            ' A ";" is appended when the string lacks a final one, so the last value is read too.
            CS_Prop = Get_MileVexProperty("ConnectionString")
            ' An empty ConnectionString leaves Database, DataSource, UserName and Password
            ' unchanged.
            If CS_Prop <> "" Then
                If Right(CS_Prop, 1) <> ";" Then CS_Prop = CS_Prop & ";"
                CS_String = "INITIAL CATALOG="
                p = InStr(UCase(CS_Prop), CS_String)
                ' Example: for "Data Source=SRV;Initial Catalog=DB;", p is 17, the value starts at
                ' 17+16=33, Mid from there is "DB;", the ";" is at offset 3, so 2 characters give
                ' "DB". Search is on the upper-cased copy, but the value is cut from CS_Prop, so
                ' its original case is kept.
                PP.Database = Mid(CS_Prop, p + Len(CS_String), InStr(Mid(CS_Prop, p + Len(CS_String)), ";") - 1)

                CS_String = "DATA SOURCE="
                p = InStr(UCase(CS_Prop), CS_String)
                PP.DataSource = Mid(CS_Prop, p + Len(CS_String), InStr(Mid(CS_Prop, p + Len(CS_String)), ";") - 1)

                CS_String = "USER ID="
                p = InStr(UCase(CS_Prop), CS_String)
                ' User ID and Password are optional: when the key is absent the field is set to
                ' "", as with "Data Source=SRV;Initial Catalog=DB;Integrated Security=True".
                If p > 0 Then PP.UserName = Mid(CS_Prop, p + Len(CS_String), InStr(Mid(CS_Prop, p + Len(CS_String)), ";") - 1) Else PP.UserName = ""

                CS_String = "PASSWORD="
                p = InStr(UCase(CS_Prop), CS_String)
                If p > 0 Then PP.Password = Mid(CS_Prop, p + Len(CS_String), InStr(Mid(CS_Prop, p + Len(CS_String)), ";") - 1) Else PP.Password = ""
            End If
            Fill_ProgramProperties = True

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Returns the InstallLocation of the first uninstall entry whose DisplayName contains
    ''' softwareName, or "" when none has one; on an error it shows a message box and returns what
    ''' installPath holds.
    ''' </summary>
    Public Function GetSoftwareInstallationPath(ByVal softwareName As String) As String
        Dim installPath As String = String.Empty
        Dim registryKey As Microsoft.Win32.RegistryKey = Nothing
        Dim rk As Microsoft.Win32.RegistryKey = Nothing
        Try

            GetSoftwareInstallationPath = ""
            ' The 64-bit view is asked for explicitly so the paths below resolve the same way
            ' whatever the bitness of the running process; on a 32-bit OS this gives the 32-bit
            ' view.
            rk = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry64)


            ' On a 64-bit OS only the WOW6432Node entries, which list 32-bit installs, are
            ' scanned; the native Uninstall key is not.
            If Environment.Is64BitOperatingSystem Then
                ' Para sistemas 64-bit, verifique o registro de 32 bits (WOW6432Node)
                registryKey = rk.OpenSubKey("SOFTWARE\WOW6432Node\Microsoft\Windows\CurrentVersion\Uninstall")
            Else
                ' Para sistemas 32-bit, verifique apenas o registro de 32 bits
                registryKey = rk.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall")
            End If

            If registryKey IsNot Nothing Then
                For Each skName As String In registryKey.GetSubKeyNames()
                    Using subKey As Microsoft.Win32.RegistryKey = registryKey.OpenSubKey(skName)
                        ' This is a case-sensitive substring match, so "MileVex" also matches
                        ' "MileVex Server". The first entry with a non-empty InstallLocation
                        ' wins, in the order GetSubKeyNames returns them.
                        If subKey IsNot Nothing AndAlso subKey.GetValue("DisplayName") IsNot Nothing AndAlso subKey.GetValue("DisplayName").ToString().Contains(softwareName) Then
                            installPath = subKey.GetValue("InstallLocation", String.Empty).ToString()
                            If Not String.IsNullOrEmpty(installPath) Then
                                GetSoftwareInstallationPath = installPath
                                ' Exit Function inside Try still runs Finally, so both keys are
                                ' closed on the early return as well.
                                Exit Function
                            End If
                        End If
                    End Using
                Next
            End If

        Catch ex As Exception
            MessageBox.Show("Erro ao buscar o caminho de instalação: " & ex.Message)
        Finally
            If registryKey IsNot Nothing Then registryKey.Close()
            If rk IsNot Nothing Then rk.Close()
        End Try
        ' After a full loop with no early exit, installPath is empty or was never assigned, so
        ' this returns "".
        GetSoftwareInstallationPath = installPath
    End Function

    ''' <summary>
    ''' With GET_PROP_FROM_FILE set, connection properties come from JCP.JCF and generic ones from
    ''' JGP.JCF in AppPath, and an empty connection value is retried in RemotePath. Otherwise two
    ''' registry paths under LocalMachine are tried and IsCnnProp is not used.
    ''' </summary>
    Public Function Get_MileVexProperty(PropName As String, Optional IsCnnProp As Boolean = True) As String
        Try

            Get_MileVexProperty = ""
            If GET_PROP_FROM_FILE Then
                Dim M_JPM As New MileVex.JPM.clsMain

                If Not M_JPM Is Nothing Then
                    M_JPM.FilePropPath = PP.AppPath & "\"
                    M_JPM.FileCnnPropName = "JCP.JCF"
                    M_JPM.FileGenericPropName = "JGP.JCF"
                    M_JPM.Id_utiliza = 0
                    M_JPM.LogPath = PP.LogPath

                    If IsCnnProp Then
                        Get_MileVexProperty = M_JPM.Get_CnnProp(PropName)
                        ' The RemotePath property is excluded from the retry because that retry
                        ' would use PP.RemotePath itself. UCase makes the exclusion
                        ' case-insensitive.
                        If (UCase(PropName) <> "REMOTEPATH") And (Get_MileVexProperty = "") Then
                            M_JPM.FilePropPath = PP.RemotePath
                            Get_MileVexProperty = M_JPM.Get_CnnProp(PropName)
                        End If
                    Else
                        Get_MileVexProperty = M_JPM.Get_GenericProp(PropName)
                    End If
                Else
                    M_Log.ProcessError(Get_MileVexProperty, -1, "Modulo não disponivel «MileVex.JPM»", "", "JalvoRa", "")
                End If

            Else
                Dim M_REG As New Util.o.GenericLib.Registry
                Get_MileVexProperty = M_REG.Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\SELNEFEN\MILEVEX", PropName)
                ' The second registry path is read only when the first yields an empty string.
                If Get_MileVexProperty = "" Then
                    Get_MileVexProperty = M_REG.Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\wow6432node\SELNEFEN\MILEVEX", PropName)
                End If
            End If
            ' Trim drops leading and trailing spaces from either source, e.g. " C:\X " gives
            ' "C:\X".
            Get_MileVexProperty = Trim(Get_MileVexProperty)

        Catch ex As Exception
            ' On an exception the error is logged and the function returns the value assigned so
            ' far, which is "" if the failure came before any read.
            M_Log.ProcessError("Get_MileVexProperty ", Err().Number, Err().Description, "", False, "")
        End Try
    End Function

    Public Sub Read_Get_Prop_From_File()
        Try

            ' Dir returns the matching file name or "" when the file is absent, and UCase makes
            ' the name check case-insensitive, so the flag is True only when a file of that name
            ' exists in AppPath.
            GET_PROP_FROM_FILE = UCase(Dir(PP.AppPath & "\Get_Prop_From_File")) = "GET_PROP_FROM_FILE"

        Catch ex As Exception
            M_Log.ProcessError("Read_Get_Prop_From_File ", -1, "Generic error", ex.ToString, "JGOutlookAddIn", "")
        End Try
    End Sub

End Module
