' Builds the main entity-browsing form, shows it modally and returns the string left in fResult
' when it closes, with a three-step splash screen showing progress during setup. The public
' properties only store values in fields such as _RemotePath and _PAIS, which
' Go_SelnefenMilevexEntidades then reads, so they must be set before it is called. Setup records
' the user and machine details and creates frmMain. For PORTUGAL it adds a root node holding one
' child per folder under the CONTACTOS directory, each with one grandchild per entry in that
' folder's Mapa.XML. It then fills the other type nodes, preselects the requested type and entity,
' and shows the form.
Imports Util.ProgressSplash
Imports System.Xml
Imports System.IO
Imports System.Reflection
Imports System.Drawing

Public Class ClsSelnefenMilevexEntidades
    ''' <summary>
    ''' The value is joined directly to "Modelos\XMLDB\..." with no separator added, so it must end
    ''' with a backslash.
    ''' </summary>
    Public Property RemotePath() As String
        Get
            RemotePath = _RemotePath
        End Get
        Set(value As String)
            _RemotePath = value
        End Set
    End Property

    ''' <summary>
    ''' The value is compared exactly with "PORTUGAL", so other spellings or letter cases skip the
    ''' judicial-map nodes and the greying of "Tribunais".
    ''' </summary>
    Public Property Pais() As String
        Get
            Pais = _PAIS
        End Get
        Set(value As String)
            _PAIS = value
        End Set
    End Property

    Public Property ConnectionString() As String
        Get
            ConnectionString = _ConnectionString
        End Get
        Set(value As String)
            _ConnectionString = value
        End Set
    End Property
    Public Property LogFilePath() As String
        Get
            LogFilePath = pv_LogFilePath
        End Get
        Set(value As String)
            pv_LogFilePath = value
        End Set
    End Property
   
    Public Property IdUser() As Long
        Get
            IdUser = pv_IdUser
        End Get
        Set(value As Long)
            pv_IdUser = value
        End Set
    End Property

    Public Property UserName() As String
        Get
            UserName = pv_UserName
        End Get
        Set(value As String)
            pv_UserName = value
        End Set
    End Property

    ''' <summary>
    ''' A zero DefaultIdTEnt or DefaultIdEnt skips that preselection. If any exception occurs, it is
    ''' logged and an empty string is returned instead of fResult.
    ''' </summary>
    Public Function Go_SelnefenMilevexEntidades(ByVal IdUtiliza As Long, ByVal DefaultIdTEnt As Long, ByVal DefaultIdEnt As Long) As String

        Dim clsSP As clsProgressSplash = New clsProgressSplash
        Dim mResult As String = ""
        Dim AppMain As frmMain
        Try
            ' IsStarting stays True through the whole setup, and the Finally block resets it even
            ' when setup fails.
            IsStarting = True

            ' fResult is seeded with "0|", so a form that closes without changing it returns that
            ' value.
            fResult = "0|"
          
            With clsSP
                ' The three steps are details loaded (1), form created (2) and tree filled (3).
                .ProgBar_Maximum = 3
                .PGBar.Value = 0
                .SubTitle.Text = Assembly.GetExecutingAssembly.GetName.Name & " v" & Assembly.GetExecutingAssembly.GetName.Version.Major & "." & Assembly.GetExecutingAssembly.GetName.Version.Minor & "." & Assembly.GetExecutingAssembly.GetName.Version.Build

                .Wait.text = "A carregar informação... Aguarde..."
                .Go_DoEvents()
                .PGBar.Value = 1

                IdUtilizador = IdUtiliza
                _IpAddress = GetIPAddress()
                _ComputerName = GetComputerName()
                _AppVersion = Assembly.GetExecutingAssembly.GetName.Version.Major & "." & Assembly.GetExecutingAssembly.GetName.Version.Minor & "." & Assembly.GetExecutingAssembly.GetName.Version.Build
               
                .Go_DoEvents()
                .PGBar.Value = 2
                AppMain = New frmMain
                AppMain.Text = Assembly.GetExecutingAssembly.GetName.Name & " v" & Assembly.GetExecutingAssembly.GetName.Version.Major & "." & Assembly.GetExecutingAssembly.GetName.Version.Minor & "." & Assembly.GetExecutingAssembly.GetName.Version.Build

                ' GetDirectories throws if this folder is missing, and the Catch block below then
                ' logs the error and returns an empty result.
                Dim DATAbaseEntidade As DirectoryInfo = New DirectoryInfo(_RemotePath & "Modelos\XMLDB\CONTACTOS")
                Dim dataEntidade As DirectoryInfo() = DATAbaseEntidade.GetDirectories()

                Dim i As Integer = 0

                ' i is the number of nodes already present, which is the index the new root node
                ' will take.
                i = AppMain.TreeViewTEnt.Nodes.Count

                AppMain.TreeViewTEnt.BeginUpdate()
                If _PAIS = "PORTUGAL" Then
                    AppMain.TreeViewTEnt.Nodes.Add(i, "Mapa Judiciário")
                    AppMain.TreeViewTEnt.SelectedNode = AppMain.TreeViewTEnt.Nodes.Item(i)

                    Dim iFirstLevel As Integer = 0
                    Dim iSecondLevel As Integer = 0

                    ' This resets myMapa to one slot at index 0. Each map entry below then grows
                    ' the array with ReDim Preserve.
                    ReDim AppMain.myMapa(iSecondLevel)

                    ' Each subfolder becomes a child of the root node, and it must contain a
                    ' Mapa.XML file or Load throws.
                    For Each Data As DirectoryInfo In dataEntidade

                        AppMain.TreeViewTEnt.BeginUpdate()
                        AppMain.TreeViewTEnt.Nodes(i).Nodes.Add(Data.Name)
                        Dim xdoc As New XmlDocument
                        xdoc.Load(_RemotePath & "MODELOS\XMLDB\CONTACTOS\" & Data.Name & "\Mapa.XML")
                        '-------------------------------------------------
                        'carrega mapa à Array para impressao do mapa
                        'NomeMapa, ficheiro, distrito
                        For Each xp As XmlNode In xdoc.GetElementsByTagName("Mapa")
                            ' Every child element of a Mapa element becomes one myMapa entry and
                            ' one grandchild node: its element name gives the text and myName, its
                            ' inner text gives myFileName, and the folder gives myParent. For
                            ' example, folders holding 3 and 2 entries give myMapa indexes 0 to 2
                            ' under folder node 0 and 3 to 4 under folder node 1.
                            For j = 0 To xp.ChildNodes.Count - 1
                                Dim xList As String = xp.ChildNodes.Item(j).Name
                                ReDim Preserve AppMain.myMapa(iSecondLevel)
                                AppMain.myMapa(iSecondLevel).myParent = Data.Name
                                AppMain.myMapa(iSecondLevel).myName = xp.ChildNodes.Item(j).Name
                                AppMain.myMapa(iSecondLevel).myFileName = xp.ChildNodes.Item(j).InnerText
                                AppMain.TreeViewTEnt.Nodes(i).Nodes(iFirstLevel).Nodes.Add(AppMain.myMapa(iSecondLevel).myName)
                                iSecondLevel = iSecondLevel + 1
                            Next
                            ' iFirstLevel indexes folder nodes but advances once per Mapa element,
                            ' so each Mapa.XML is expected to hold exactly one Mapa element.
                            iFirstLevel = iFirstLevel + 1
                        Next
                        ' This closes the per-folder BeginUpdate. The outer BeginUpdate at the
                        ' start of the tree work stays open until after Fill_TreeTEnt.
                        AppMain.TreeViewTEnt.EndUpdate()
                    Next
                    AppMain.TreeViewTEnt.SelectedNode = AppMain.TreeViewTEnt.Nodes.Item(i)
                End If
                ' Fill_TreeTEnt runs after the Portugal root is added, so that root keeps index i
                ' ahead of the nodes it adds.
                Fill_TreeTEnt(AppMain.TreeViewTEnt, 0, Nothing)
                AppMain.TreeViewTEnt.EndUpdate()

                If DefaultIdTEnt <> 0 Then
                    For j = 0 To AppMain.TreeViewTEnt.Nodes.Count - 1
                        ' Only top-level nodes are searched and the first Tag match wins.
                        ' Call_Fill_TreeEnt runs even when no node matched.
                        If AppMain.TreeViewTEnt.Nodes(j).Tag = DefaultIdTEnt Then
                            AppMain.TreeViewTEnt.SelectedNode = AppMain.TreeViewTEnt.Nodes(j)
                            Exit For
                        End If
                    Next
                    AppMain.Call_Fill_TreeEnt()
                End If

                ' The entity tree is searched after Call_Fill_TreeEnt has had the chance to fill
                ' it. Only its top-level nodes are checked.
                If DefaultIdEnt <> 0 Then
                    For j = 0 To AppMain.TreeViewEnt.Nodes.Count - 1
                        If AppMain.TreeViewEnt.Nodes(j).Tag = DefaultIdEnt Then
                            AppMain.TreeViewEnt.SelectedNode = AppMain.TreeViewEnt.Nodes(j)
                            Exit For
                        End If
                    Next
                End If
                ' Gray is the highlight for whichever entity node ended up selected.
                If AppMain.TreeViewEnt.SelectedNode IsNot Nothing Then
                    AppMain.TreeViewEnt.SelectedNode.BackColor = Color.Gray
                End If

                For j = 0 To AppMain.TreeViewTEnt.Nodes.Count - 1
                    If AppMain.TreeViewTEnt.Nodes(j).Text = "Tribunais" And _PAIS = "PORTUGAL" Then
                        AppMain.TreeViewTEnt.Nodes(j).ForeColor = Color.Gray
                        Exit For
                    End If
                Next

                .Go_DoEvents()
                .PGBar.Value = 3

                ' The splash is closed and released before ShowDialog, so the Finally block's
                ' Close only acts if setup failed first.
                .Close()

                clsSP = Nothing
            End With
            ' IsStarting is cleared before ShowDialog, so code running while the dialog is open
            ' sees it as False.
            IsStarting = False
            AppMain.ShowDialog()
            mResult = fResult
        Catch ex As Exception
            ' After logging, mResult is still empty, and that is what the function returns.
            Writelog(ex.ToString, eLogType.ErrorApp, True, "")
        Finally
            AppMain = Nothing
            If clsSP IsNot Nothing Then clsSP.Close()
            clsSP = Nothing
            IsStarting = False
        End Try
        Go_SelnefenMilevexEntidades = mResult
    End Function

End Class
