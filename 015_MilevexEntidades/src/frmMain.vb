' Lets the user pick an entity from two linked trees: TreeViewTEnt holds the entity types, and
' TreeViewEnt lists the entities of the selected type, narrowed by txtFilter. Ordinary type nodes
' are filled through Call_Fill_TreeEnt and Fill_TreeEnt. Nodes exactly two levels below a root
' named "Mapa Judiciário" are filled differently: an XML file is located through myMapa, and its
' active courts are loaded into myAuxTribunal, which ReadMyTribunais later uses to show a
' read-only detail form. The OK and cancel buttons leave the choice in fResult as "tag|text" or
' "0|". Add, consult and delete open frmEntidade or remove the entity, then refresh the list
' whenever they report success.
Imports System.Array
Imports System.Xml
Public Class frmMain


    ''' <summary>
    ''' One court or map entry. myParent, myName and myFileName are used by myMapa entries to find
    ''' an XML file. The remaining fields are copied from a court's XML child elements 0 to 8 when
    ''' loading myAuxTribunal.
    ''' </summary>
    Public Structure myMapaJudiciario
        Dim myParent As String
        Dim myName As String
        Dim myFileName As String
        Dim myOrdem As Integer
        Dim myComarca As String
        Dim myMunicipio As String
        Dim myInstanciaSeccao As String
        Dim myMorada As String
        Dim myTelefone As String
        Dim myFax As String
        Dim myEmail As String
        Dim myActivo As Byte
        Dim myIdEnt As Long
    End Structure

    ''' <summary>
    ''' Lookup table for map nodes: an entry matches when myParent equals the selected node's parent
    ''' text and myName equals the node's text. It must be allocated before a map node is selected,
    ''' because UBound on an unallocated array throws; that error is shown by the message box at the
    ''' end of TreeViewTEnt_AfterSelect.
    ''' </summary>
    Public myMapa() As myMapaJudiciario
    ''' <summary>
    ''' Courts of the currently loaded XML file, indexed by the position of each court's element.
    ''' Positions skipped by the filter or by the active check keep default entries.
    ''' </summary>
    Public myAuxTribunal() As myMapaJudiciario

    ''' <summary>
    ''' If no entity is selected, fResult keeps its previous value and the form still closes.
    ''' </summary>
    Private Sub ToolStripGestEcraOK_Click(sender As Object, e As EventArgs) Handles ToolStripGestEcraOK.Click
        Try

            If TreeViewEnt.SelectedNode IsNot Nothing Then
                fResult = TreeViewEnt.SelectedNode.Tag & "|" & TreeViewEnt.SelectedNode.Text
            End If
            Close()

        Catch ex As Exception
            Writelog(ex.ToString, ModLog.eLogType.ErrorApp, True, "")
        End Try

    End Sub

    ''' <summary>
    ''' A first child whose text is "..." marks a node whose children are not loaded yet;
    ''' Fill_TreeTEnt loads the real children on first expansion.
    ''' </summary>
    Private Sub TreeViewTEnt_BeforeExpand(sender As Object, e As TreeViewCancelEventArgs) Handles TreeViewTEnt.BeforeExpand
        Try
            If e.Node.Nodes(0).Text = "..." Then
                Fill_TreeTEnt(TreeViewTEnt, e.Node.Tag, e.Node)
            End If
        Catch ex As Exception
            Writelog(ex.ToString, ModLog.eLogType.ErrorApp, True, "")
        End Try
    End Sub

    ''' <summary>
    ''' Enter in the type tree reloads the entity list for the selected type.
    ''' </summary>
    Private Sub TreeViewTEnt_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TreeViewTEnt.KeyPress
        Try
            If e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Return) Then
                Call_Fill_TreeEnt()
            End If
        Catch ex As Exception
            Writelog(ex.ToString, ModLog.eLogType.ErrorApp, True, "")
        End Try
    End Sub

    ''' <summary>
    ''' Decodes the selected type node's tag into a table selector and a numeric filter, then fills
    ''' TreeViewEnt through Fill_TreeEnt. Example: tag "EXT12" gives myTb 1 and myFilter 12, "DIV4"
    ''' gives 2 and 4, and "7" gives 0 and 7. Val turns non-numeric text into 0.
    ''' </summary>
    Function Call_Fill_TreeEnt() As Boolean
        Try
            ' The selected entity's tag is kept so the same entity can be reselected after the
            ' list is rebuilt.
            Dim myAux As Object = Nothing
            If TreeViewEnt.SelectedNode IsNot Nothing Then
                myAux = TreeViewEnt.SelectedNode.Tag
            End If
            Cursor = Cursors.WaitCursor

            Dim myTb As Integer = 0
            Dim myFilter As Integer
            ' With no type node selected, this line throws, and the error is logged by the Catch
            ' block below.
            If Mid(TreeViewTEnt.SelectedNode.Tag, 1, 3) = "EXT" Then
                myTb = 1
                myFilter = Val(Mid(TreeViewTEnt.SelectedNode.Tag, 4))
            ElseIf Mid(TreeViewTEnt.SelectedNode.Tag, 1, 3) = "DIV" Then
                myTb = 2
                myFilter = Val(Mid(TreeViewTEnt.SelectedNode.Tag, 4))
            Else
                myFilter = Val(TreeViewTEnt.SelectedNode.Tag)
            End If

            ' The label shows the count returned by Fill_TreeEnt followed by the type's path, for
            ' example "(5) Tribunais\Civeis".
            LabEntityType.Text = "(" & Fill_TreeEnt(TreeViewEnt, myFilter, myTb, txtFilter.Text) & ") " & TreeViewTEnt.SelectedNode.FullPath

            ' The first entity is selected by default, and the loop then moves the selection back
            ' to the remembered tag if that tag is still in the list.
            If TreeViewEnt.Nodes.Count > 0 Then
                TreeViewEnt.SelectedNode = TreeViewEnt.Nodes(0)
                ' adiconada a linha seguinte para voltar ao nó selecionado apos o refresh
                If myAux IsNot Nothing Then
                    For xCounter = 0 To TreeViewEnt.Nodes.Count - 1
                        If TreeViewEnt.Nodes(xCounter).Tag = myAux Then
                            TreeViewEnt.SelectedNode = TreeViewEnt.Nodes(xCounter)
                            Exit For
                        End If
                    Next
                End If

            End If

        Catch ex As Exception
            Writelog(ex.ToString, ModLog.eLogType.ErrorApp, True, "")
        Finally
            ' Runs on success and on error, so the wait cursor never stays on.
            Cursor = Cursors.Default
        End Try
    End Function

    Private Sub ToolStripGestEcraKO_Click(sender As Object, e As EventArgs) Handles ToolStripGestEcraKO.Click
        Try
            ' "0|" tells the caller that no entity was chosen.
            fResult = "0|"
            Close()
        Catch ex As Exception
            Writelog(ex.ToString, ModLog.eLogType.ErrorApp, True, "")
        End Try
    End Sub

    ''' <summary>
    ''' Delete is enabled for positive tags, and for negative tags only when IdUtilizador equals
    ''' MILEVEXUSER; a zero tag never enables it. The map branch checks that follow can disable both
    ''' Add and Delete again.
    ''' </summary>
    Private Sub TreeViewEnt_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeViewEnt.AfterSelect
        Try
            If (TreeViewEnt.SelectedNode.Tag > 0) Or (TreeViewEnt.SelectedNode.Tag < 0 And IdUtilizador = MILEVEXUSER) Then
                ToolStripGestEntApagar.Enabled = True
            Else
                ToolStripGestEntApagar.Enabled = False
            End If

            If TreeViewTEnt.SelectedNode.Parent IsNot Nothing Then
                If TreeViewTEnt.SelectedNode.Parent.ToString = "Mapa Judiciário" Then
                    ToolStripGestEntAdicionar.Enabled = False
                    ToolStripGestEntApagar.Enabled = False
                End If
                ' True only for a node exactly two levels below a root named "Mapa Judiciário",
                ' which is a court list. This relies on the tree's default "\" path separator.
                If TreeViewTEnt.SelectedNode.FullPath.ToString = "Mapa Judiciário\" & TreeViewTEnt.SelectedNode.Parent.Text & "\" & TreeViewTEnt.SelectedNode.Text Then
                    ToolStripGestEntAdicionar.Enabled = False
                    ToolStripGestEntApagar.Enabled = False
                End If
            Else
                ' At top level Add is enabled; Delete keeps the tag check above.
                ToolStripGestEntAdicionar.Enabled = True

            End If
            ' Consult is enabled for every selected entity, including courts.
            ToolStripGestEntConsultar.Enabled = True

        Catch ex As Exception
            Writelog(ex.ToString, ModLog.eLogType.ErrorApp, True, "")
        End Try

    End Sub

    ''' <summary>
    ''' In a court list, it shows the read-only court view matched by the node's text. Everywhere
    ''' else, it opens the entity editor for the selected entity.
    ''' </summary>
    Private Sub ToolStripGestEntConsultar_Click(sender As Object, e As EventArgs) Handles ToolStripGestEntConsultar.Click
        Try
            If TreeViewTEnt.SelectedNode.Parent IsNot Nothing Then
                If TreeViewTEnt.SelectedNode.FullPath.ToString = "Mapa Judiciário\" & TreeViewTEnt.SelectedNode.Parent.Text & "\" & TreeViewTEnt.SelectedNode.Text Then

                    If TreeViewEnt.SelectedNode IsNot Nothing Then
                        ReadMyTribunais(TreeViewEnt.SelectedNode.Text)
                    Else
                        Exit Sub
                    End If
                Else
                    Go_AbrirEntityData(False)
                End If
            Else
                Go_AbrirEntityData(False)
            End If


        Catch ex As Exception
            Writelog(ex.ToString, ModLog.eLogType.ErrorApp, True, "")
        End Try
    End Sub

    ''' <summary>
    ''' Passing 0 as the entity id opens the editor for a new entity of the type given by
    ''' Get_IdTEnt1. The list is refreshed only when the editor returns True.
    ''' </summary>
    Private Sub ToolStripGestEntAdicionar_Click(sender As Object, e As EventArgs) Handles ToolStripGestEntAdicionar.Click
        Try

            If TreeViewTEnt.SelectedNode IsNot Nothing Then
                If frmEntidade.Go_frmEntidade(0, Get_IdTEnt1()) Then
                    Call_Fill_TreeEnt()
                End If
            End If


        Catch ex As Exception
            Writelog(ex.ToString, ModLog.eLogType.ErrorApp, True, "")
        End Try
    End Sub

    ''' <summary>
    ''' Asks for confirmation, deletes by the node's tag through ApagarEntidade, and reloads the
    ''' list only when the deletion reports success.
    ''' </summary>
    Private Sub ToolStripGestEntApagar_Click(sender As Object, e As EventArgs) Handles ToolStripGestEntApagar.Click
        Try

            If TreeViewEnt.SelectedNode IsNot Nothing Then
                If MsgBox("Foi selecionada a opção para remover a entidade." & vbNewLine & TreeViewEnt.SelectedNode.Text, vbQuestion Or vbYesNo, "Atenção") = MsgBoxResult.Yes Then
                    If ApagarEntidade(TreeViewEnt.SelectedNode.Tag) Then
                        MsgBox("Entidade removida com sucesso!", vbInformation Or vbOKOnly, "Atenção")
                        Call_Fill_TreeEnt()
                    Else
                        MsgBox("Não foi possivel remover a entidade selecionada!", vbExclamation Or vbOKOnly, "Atenção")
                    End If

                End If
            End If

        Catch ex As Exception
            Writelog(ex.ToString, ModLog.eLogType.ErrorApp, True, "")
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same routing as the consult button: the court view for court lists and the entity
    ''' editor otherwise.
    ''' </summary>
    Private Sub TreeViewEnt_DoubleClick(sender As Object, e As EventArgs) Handles TreeViewEnt.DoubleClick
        Try

            If TreeViewTEnt.SelectedNode.Parent IsNot Nothing Then
                If TreeViewTEnt.SelectedNode.FullPath.ToString = "Mapa Judiciário\" & TreeViewTEnt.SelectedNode.Parent.Text & "\" & TreeViewTEnt.SelectedNode.Text Then
                    ReadMyTribunais(TreeViewEnt.SelectedNode.Text)
                Else
                    Go_AbrirEntityData(False)
                End If
            Else
                Go_AbrirEntityData(False)
            End If


        Catch ex As Exception
            Writelog(ex.ToString, ModLog.eLogType.ErrorApp, True, "")
        End Try
    End Sub

    ''' <summary>
    ''' Enter always opens the entity editor, without the court-list routing used by double-click
    ''' and consult.
    ''' </summary>
    Private Sub TreeViewEnt_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TreeViewEnt.KeyPress
        Try
            If e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Return) Then
                If TreeViewEnt.SelectedNode IsNot Nothing Then
                    Go_AbrirEntityData(False)
                End If
            End If
        Catch ex As Exception
            Writelog(ex.ToString, ModLog.eLogType.ErrorApp, True, "")
        End Try

    End Sub

    ''' <summary>
    ''' Returns the type id for the editor: the parent's tag when the selected type node has a
    ''' parent, otherwise the node's own tag. With no type node selected, the function ends without
    ''' a Return and gives the default 0.
    ''' </summary>
    Private Function Get_IdTEnt1() As Long

        Try
            If TreeViewTEnt.SelectedNode IsNot Nothing Then
                If TreeViewTEnt.SelectedNode.Parent IsNot Nothing Then
                    Return TreeViewTEnt.SelectedNode.Parent.Tag
                Else
                    Return TreeViewTEnt.SelectedNode.Tag
                End If
            End If
        Catch ex As Exception
            Writelog(ex.ToString, ModLog.eLogType.ErrorApp, True, "")
        End Try
    End Function

    ''' <summary>
    ''' IsNew True passes id 0 for a new entity. Every call in this form passes False, so the
    ''' selected entity's tag is used. The list is reloaded when the editor returns True.
    ''' </summary>
    Private Function Go_AbrirEntityData(IsNew As Boolean) As Boolean
        Try
            If TreeViewEnt.SelectedNode IsNot Nothing Then
                If frmEntidade.Go_frmEntidade(IIf(IsNew, 0, TreeViewEnt.SelectedNode.Tag), Get_IdTEnt1()) Then
                    Call_Fill_TreeEnt()
                End If
            End If
        Catch ex As Exception
            Writelog(ex.ToString, ModLog.eLogType.ErrorApp, True, "")
        End Try
    End Function

    Private Sub TreeViewEnt_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles TreeViewEnt.MouseDoubleClick

    End Sub

    ''' <summary>
    ''' Finds the first court whose display text equals the node text and shows it in a new,
    ''' read-only frmEntidade. The display text is municipio, comarca and instancia joined by " - "
    ''' and left-trimmed, built the same way as when the list was filled.
    ''' </summary>
    Private Sub ReadMyTribunais(mySelectedNode As String)
        Try
            Dim myNrLines As Integer = UBound(myAuxTribunal)
            For i = 0 To myNrLines
                If mySelectedNode = LTrim(myAuxTribunal(i).myMunicipio & " - " & myAuxTribunal(i).myComarca & " - " & myAuxTribunal(i).myInstanciaSeccao) Then

                    Dim mfrmEntidade As New frmEntidade
                    mfrmEntidade.txtNome.Text = Trim(myAuxTribunal(i).myMunicipio & " - " & myAuxTribunal(i).myComarca)
                    mfrmEntidade.txtContacto.Text = myAuxTribunal(i).myInstanciaSeccao

                    Dim myMorada As String = ""
                    Dim myPos As Integer = 0

                    ' Normalizes the address: it removes line breaks, replaces each double space
                    ' with one space (in a single pass), and turns " - " into "-". Example: "Rua A
                    ' 1000 - 001  Lisboa" becomes "Rua A 1000-001 Lisboa".
                    myMorada = LTrim(Replace(myAuxTribunal(i).myMorada, vbNewLine, ""))
                    myMorada = Replace(myMorada, "  ", " ")
                    myMorada = Replace(myMorada, " - ", "-")

                    myMorada = myMorada.Trim

                    ' An empty address leaves the street, locality and postal code fields as the
                    ' new form created them.
                    If myMorada <> "" Then
                        ' When the municipality is found (case-insensitive), the address is split
                        ' into street, postal code and locality. Otherwise, the original address,
                        ' left-trimmed but not normalized, goes into the street field and the
                        ' other two are blanked.
                        If InStr(1, myMorada, myAuxTribunal(i).myMunicipio, CompareMethod.Text) > 0 Then

                            myPos = InStr(1, myMorada, myAuxTribunal(i).myMunicipio, CompareMethod.Text)
                            ' The street is the text up to 10 characters before the municipality.
                            ' For "Rua A 1000-001 Lisboa", Lisboa starts at 16, so the street is
                            ' "Rua A " (length 6). Removing "Lisboa" leaves "Rua A 1000-001", and
                            ' Mid from 7 gives "1000-001" for the postal code. If the municipality
                            ' starts before position 10, the street is left empty.
                            mfrmEntidade.txtMorada.Text = LTrim(Strings.Left(myMorada, Math.Max(0, myPos - 10)))

                            Dim Cp As Integer = 0
                            Cp = Len(mfrmEntidade.txtMorada.Text) + 1

                            ' The removal ignores case, like the match above.
                            myMorada = Trim(Replace(myMorada, myAuxTribunal(i).myMunicipio, "", 1, -1, CompareMethod.Text))
                            ' Mid returns an empty string when Cp is past the end, so the postal
                            ' code is empty if nothing follows the street.
                            mfrmEntidade.txtCPostal.Text = Trim(Mid(myMorada, Cp))
                            mfrmEntidade.txtLocalMorada.Text = myAuxTribunal(i).myMunicipio

                        Else
                            mfrmEntidade.txtMorada.Text = LTrim(myAuxTribunal(i).myMorada)

                            mfrmEntidade.txtLocalMorada.Text = ""
                            mfrmEntidade.txtCPostal.Text = ""
                        End If
                    End If

                    ' Telephone, fax and email come from the XML. The second phone, second email,
                    ' web page and notes have no source there and are cleared.
                    mfrmEntidade.txtTelefone1.Text = Trim(myAuxTribunal(i).myTelefone)
                    mfrmEntidade.txtFax.Text = Trim(myAuxTribunal(i).myFax)
                    mfrmEntidade.txtEmail1.Text = Trim(myAuxTribunal(i).myEmail)

                    mfrmEntidade.txtTelefone2.Text = ""
                    mfrmEntidade.txtEmail2.Text = ""
                    mfrmEntidade.txtWebPage.Text = ""
                    mfrmEntidade.txtObs.Text = ""

                    ' The group box caption shows the entity id read from XML element 8.
                    mfrmEntidade.gbEntidadeData.Text = myAuxTribunal(i).myIdEnt

                    ' Every input and the edit, save and cancel buttons are disabled; only Exit
                    ' stays enabled, so the form is view-only.
                    mfrmEntidade.txtNome.Enabled = False
                    mfrmEntidade.txtContacto.Enabled = False
                    mfrmEntidade.txtMorada.Enabled = False
                    mfrmEntidade.txtLocalMorada.Enabled = False
                    mfrmEntidade.txtCPostal.Enabled = False
                    mfrmEntidade.txtLocalidade.Enabled = False
                    mfrmEntidade.txtTelefone1.Enabled = False
                    mfrmEntidade.txtTelefone2.Enabled = False
                    mfrmEntidade.txtEmail1.Enabled = False
                    mfrmEntidade.txtEmail2.Enabled = False
                    mfrmEntidade.txtFax.Enabled = False
                    mfrmEntidade.txtWebPage.Enabled = False
                    mfrmEntidade.txtObs.Enabled = False


                    mfrmEntidade.ToolStripGestEcraSair.Enabled = True
                    mfrmEntidade.ToolStripGestEcraAlterar.Enabled = False
                    mfrmEntidade.ToolStripGestEcraGravar.Enabled = False
                    mfrmEntidade.ToolStripGestEcraCancelar.Enabled = False

                    mfrmEntidade.chkDiversos.Enabled = False
                    mfrmEntidade.chkExtinto.Enabled = False
                    mfrmEntidade.cmbTipoEntidade1.Enabled = False
                    mfrmEntidade.cmbTipoEntidade2.Enabled = False

                    ' The form is shown modally and disposed afterwards, because a form shown with
                    ' ShowDialog is not disposed when it closes.
                    mfrmEntidade.ShowDialog(Me)
                    mfrmEntidade.Dispose()

                    Exit For

                End If
            Next

        Catch ex As Exception
            Writelog(ex.ToString, ModLog.eLogType.ErrorApp, True, "")
        End Try
    End Sub

    ''' <summary>
    ''' Ignored while IsStarting is set. The entity list is cleared first. The "Mapa Judiciário"
    ''' root and its direct children then show nothing, court-list nodes load their XML file, and
    ''' any other node reloads the list from Fill_TreeEnt.
    ''' </summary>
    Private Sub TreeViewTEnt_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeViewTEnt.AfterSelect
        Try
            If Not IsStarting Then


                TreeViewEnt.Nodes.Clear()
                If e.Node.Text = "Mapa Judiciário" Then
                    Exit Sub
                End If
                If e.Node.Parent IsNot Nothing Then

                    If e.Node.Parent.Text = "Mapa Judiciário" Then
                        Exit Sub
                    End If

                    If e.Node.FullPath.ToString = "Mapa Judiciário\" & e.Node.Parent.Text & "\" & e.Node.Text Then
                        ToolStripGestEntAdicionar.Enabled = False
                        ToolStripGestEntApagar.Enabled = False

                        Dim myDoc As New XmlDocument
                        Dim MyNode_N2 As XmlNode
                        Dim myNrLines As Integer
                        Dim idx As Integer

                        Dim myPath As String = ""

                        If TreeViewTEnt.SelectedNode.Parent IsNot Nothing Then
                            ' The file path is _RemotePath followed by "Modelos\XMLDB\CONTACTOS\",
                            ' the map entry's parent and its file name. A missing file makes Load
                            ' throw, and the error reaches the message box below.
                            myNrLines = UBound(myMapa)
                            For i = 0 To myNrLines
                                If myMapa(i).myParent = TreeViewTEnt.SelectedNode.Parent.Text _
                                    AndAlso myMapa(i).myName = TreeViewTEnt.SelectedNode.Text.ToString Then
                                    myPath = myMapa(i).myParent
                                    myDoc.Load(_RemotePath & "Modelos\XMLDB\CONTACTOS\" & myPath & "\" & myMapa(i).myFileName)

                                    Exit For
                                End If
                            Next
                        End If
                        ' If no map entry matched, the document stays empty, so the loop below
                        ' finds no "Tribunais" elements and the list remains empty.
                        If myDoc Is Nothing Then Exit Sub

                        ' Resets the court array to a single default entry before it is reloaded.
                        ReDim myAuxTribunal(0)
                        TreeViewEnt.Nodes.Clear()
                        Dim myCond As String = ""

                        ' Each child of a "Tribunais" element is one court, read by position: 0
                        ' comarca, 1 municipio, 2 instancia or seccao, 3 address, 4 telephone, 5
                        ' fax, 6 email, 7 active flag, 8 entity id. Changing the element order in
                        ' the XML breaks this mapping.
                        For Each MyNode_N2 In myDoc.GetElementsByTagName("Tribunais")

                            For idx = 0 To MyNode_N2.ChildNodes.Count - 1

                                myCond = ""
                                ' The filter is a case-insensitive substring test against the
                                ' trimmed display text. For example, "lisboa" matches "Lisboa -
                                ' Lisboa - Juizo Civel".
                                If txtFilter.Text <> "" Then
                                    If InStr(Trim(Trim(MyNode_N2.ChildNodes.Item(idx).ChildNodes.Item(1).InnerText) & " - " & _
                                                  Trim(MyNode_N2.ChildNodes.Item(idx).ChildNodes.Item(0).InnerText) & " - " & _
                                                  Trim(MyNode_N2.ChildNodes.Item(idx).ChildNodes.Item(2).InnerText)), txtFilter.Text, CompareMethod.Text) > 0 Then
                                        myCond = MyNode_N2.ChildNodes.Item(idx).Name
                                    End If
                                Else
                                    myCond = MyNode_N2.ChildNodes.Item(idx).Name
                                End If

                                If myCond <> "" Then
                                    ' Only courts whose element 7 equals 1 are listed and stored.
                                    If MyNode_N2.ChildNodes.Item(idx).ChildNodes.Item(7).InnerText = 1 Then
                                        ' The array grows to idx so that each court keeps the
                                        ' index of its XML element.
                                        ReDim Preserve myAuxTribunal(idx)

                                        ' All fields are reset first, so a reused slot keeps no
                                        ' values from an earlier load.
                                        myAuxTribunal(idx).myParent = ""
                                        myAuxTribunal(idx).myName = ""
                                        myAuxTribunal(idx).myFileName = ""
                                        myAuxTribunal(idx).myOrdem = 0

                                        myAuxTribunal(idx).myComarca = ""
                                        myAuxTribunal(idx).myMunicipio = ""
                                        myAuxTribunal(idx).myInstanciaSeccao = ""

                                        myAuxTribunal(idx).myMorada = ""
                                        myAuxTribunal(idx).myTelefone = ""
                                        myAuxTribunal(idx).myFax = ""
                                        myAuxTribunal(idx).myEmail = ""
                                        myAuxTribunal(idx).myActivo = 1
                                        myAuxTribunal(idx).myIdEnt = 0

                                        myAuxTribunal(idx).myComarca = MyNode_N2.ChildNodes.Item(idx).ChildNodes.Item(0).InnerText
                                        myAuxTribunal(idx).myMunicipio = MyNode_N2.ChildNodes.Item(idx).ChildNodes.Item(1).InnerText
                                        myAuxTribunal(idx).myInstanciaSeccao = MyNode_N2.ChildNodes.Item(idx).ChildNodes.Item(2).InnerText


                                        myAuxTribunal(idx).myMorada = MyNode_N2.ChildNodes.Item(idx).ChildNodes.Item(3).InnerText
                                        myAuxTribunal(idx).myTelefone = MyNode_N2.ChildNodes.Item(idx).ChildNodes.Item(4).InnerText
                                        myAuxTribunal(idx).myFax = MyNode_N2.ChildNodes.Item(idx).ChildNodes.Item(5).InnerText
                                        myAuxTribunal(idx).myEmail = MyNode_N2.ChildNodes.Item(idx).ChildNodes.Item(6).InnerText
                                        myAuxTribunal(idx).myActivo = Val(MyNode_N2.ChildNodes.Item(idx).ChildNodes.Item(7).InnerText)
                                        myAuxTribunal(idx).myIdEnt = Val(MyNode_N2.ChildNodes.Item(idx).ChildNodes.Item(8).InnerText)


                                        ' This display text must be built exactly as in
                                        ' ReadMyTribunais, since that method finds the court by
                                        ' comparing it with the node text. The node's tag is the
                                        ' entity id.
                                        Dim mycomarcatribunal As String = ""
                                        mycomarcatribunal = myAuxTribunal(idx).myMunicipio & " - " & _
                                        (myAuxTribunal(idx).myComarca) & " - " & _
                                        (myAuxTribunal(idx).myInstanciaSeccao)

                                        mycomarcatribunal = LTrim(mycomarcatribunal)
                                        TreeViewEnt.Nodes.Add(mycomarcatribunal).Tag = myAuxTribunal(idx).myIdEnt
                                    End If
                                End If
                            Next
                        Next
                        ' Leaving here keeps Call_Fill_TreeEnt below from replacing the court list
                        ' just built.
                        Exit Sub
                    End If
                End If
            End If

            ' Any other type node allows adding entities, and its list is loaded through
            ' Fill_TreeEnt.
            ToolStripGestEntAdicionar.Enabled = True

            Call_Fill_TreeEnt()


        Catch ex As Exception
            ' Errors in this handler are shown to the user together with the court array's upper
            ' bound, rather than being logged.
            MsgBox("erro:" & ex.ToString & " array :" & If(myAuxTribunal Is Nothing, "", CStr(UBound(myAuxTribunal))), MsgBoxStyle.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the list using the current filter text.
    ''' </summary>
    Private Sub BtnPesquisa_Click(sender As Object, e As EventArgs) Handles BtnPesquisa.Click
        Try
            Call_Fill_TreeEnt()
        Catch ex As Exception
            Writelog(ex.ToString, ModLog.eLogType.ErrorApp, True, "")
        End Try
    End Sub

    ''' <summary>
    ''' Enter in the filter box runs the same search as the search button.
    ''' </summary>
    Private Sub txtFilter_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtFilter.KeyPress
        Try
            If e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Return) Then
                Call_Fill_TreeEnt()
            End If
        Catch ex As Exception
            Writelog(ex.ToString, ModLog.eLogType.ErrorApp, True, "")
        End Try
    End Sub
End Class
