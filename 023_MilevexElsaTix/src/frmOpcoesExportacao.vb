' Lets the user set the injunction export options held in the shared OpcoesExportacao structure,
' and keep named sets of those options as templates in an XML file under _RemotePath.
' Iniciar_FrmOpcoesImportacao loads defaults, copies them to the controls through Memory2Ecra,
' fills the template combo and shows the form modally. OK copies the controls back and returns
' True; the cancel button clears every option and returns False. Templates are read, saved and
' deleted by position: combo index 0 is a blank entry and index N matches the Nth TEMPLATE
' element. Each template operation reloads the file from disk, so no XML document is kept between
' calls.
Option Explicit On

#Region "imports"

Imports System
Imports System.Xml
Imports System.Data.SqlClient
Imports System.IO

#End Region

Public Class frmOpcoesExportacao

    ''' <summary>
    ''' Result returned by Iniciar_FrmOpcoesImportacao after the modal dialog closes; only
    ''' butOk_Click sets it to True.
    ''' </summary>
    Private FrmResult As Boolean

#Region "opcoesexportacao - templates"


#Region "Rotinas Privadas"

#Region "Busca e Escrita de Ficheiros Templates"

    ''' <summary>
    ''' Rebuilds the template combo from the DESCRICAO of each TEMPLATE in the file, after a leading
    ''' blank item, so that combo index N lines up with XPath TEMPLATE[N]. Returns True only when
    ''' the file exists; a missing file leaves just the blank entry.
    ''' </summary>
    Private Function Read_OpcoesExportacaoListaTemplates() As Boolean

        Dim xmlDocClass As New XmlDocument
        Dim PathTemplates As String

        Try

            '-----------------------------------------------------
            'Limpa campos
            '-----------------------------------------------------
            Read_OpcoesExportacaoListaTemplates = False
            cmbListTemplates.Items.Clear()
            ' The blank item at index 0 means no template is chosen, and it keeps the combo
            ' indexes one-based like the XPath positions.
            cmbListTemplates.Items.Add("")
            '-----------------------------------------------------

            PathTemplates = _RemotePath & "MODELOS\INJUNCOES\TemplatesOpcoesExportacao.xml"
            If File.Exists(PathTemplates) Then

                ' With no resolver, the loader does not fetch external DTDs or entities referenced
                ' by the file.
                xmlDocClass.XmlResolver = Nothing
                xmlDocClass.Load(PathTemplates)
                ' ChildNodes.Count is taken as the number of TEMPLATE elements, so the root must
                ' hold only TEMPLATE children; a comment or any other node would make a
                ' TEMPLATE[n] lookup return Nothing and throw.
                For lp As Integer = 1 To xmlDocClass.SelectSingleNode("TEMPLATEOPCOESEXPORTACAO").ChildNodes.Count
                    cmbListTemplates.Items.Add(xmlDocClass.SelectSingleNode("TEMPLATEOPCOESEXPORTACAO/TEMPLATE[" & lp & "]/DESCRICAO").InnerText)
                Next
                Read_OpcoesExportacaoListaTemplates = True

            End If

            ' Through the combo's change handlers, selecting the blank item disables Read, Save
            ' and Delete.
            cmbListTemplates.SelectedIndex = 0

        Catch ex As Exception
            Call ProcessError("Read_OpcoesExportacaoListaTemplates", ex.ToString)
        Finally
            xmlDocClass = Nothing
        End Try

    End Function

#End Region

#Region "Memory2Ecra"

    ''' <summary>
    ''' Copies OpcoesExportacao into the controls. Each group is a checkbox with two radio buttons:
    ''' the checkbox is ticked when either flag is True. All controls are cleared first, so no stale
    ''' selection survives from a previous template.
    ''' </summary>
    Private Function Memory2Ecra() As Boolean

        Try

            Memory2Ecra = False
            '-----------------------------------------------------------------------------
            'Opções para taxas de justiça
            '-----------------------------------------------------------------------------
            'Calcular Taxa de Justiça
            ckbCalcTxJustica.Checked = False
            rbCalcTxJustTodas.Checked = False
            rbCalcTxJustValNFill.Checked = False
            ' Changing the checkbox here raises its CheckedChanged handler, which keeps the radios
            ' enabled only while the box is ticked.
            If OpcoesExportacao.CalcularTaxaJustica_Todas = True Or OpcoesExportacao.CalcularTaxaJustica_ValoresNPreenchidos = True Then

                ckbCalcTxJustica.Checked = True
                ' Example: if Todas and ValoresNPreenchidos are both True, the ElseIf is never
                ' reached, so only the first radio is checked. The second flag is then lost on the
                ' next Ecra2Memory or OK.
                If OpcoesExportacao.CalcularTaxaJustica_Todas = True Then
                    rbCalcTxJustTodas.Checked = True
                ElseIf OpcoesExportacao.CalcularTaxaJustica_ValoresNPreenchidos = True Then
                    rbCalcTxJustValNFill.Checked = True
                End If

            End If

            'Validar Taxa de Justiça
            ckbValTxJustica.Checked = False
            If OpcoesExportacao.ValidarTaxaJustica = True Then
                ckbValTxJustica.Checked = True
            End If
            '-----------------------------------------------------------------------------

            '-----------------------------------------------------------------------------
            'Opção para excluir campos opcionais
            '-----------------------------------------------------------------------------
            ckbExcludCamposOpt.Checked = False
            rbExcludeOptFieldsFull.Checked = False
            rbExcludeOptFieldsInvalidInfo.Checked = False
            If OpcoesExportacao.ExcluirCamposOpcionais_Todos = True Or OpcoesExportacao.ExcluirCamposOpcionais_ValoresInvalidos = True Then

                ckbExcludCamposOpt.Checked = True
                If OpcoesExportacao.ExcluirCamposOpcionais_Todos = True Then
                    rbExcludeOptFieldsFull.Checked = True
                ElseIf OpcoesExportacao.ExcluirCamposOpcionais_ValoresInvalidos = True Then
                    rbExcludeOptFieldsInvalidInfo.Checked = True
                End If

            End If
            '-----------------------------------------------------------------------------

            Memory2Ecra = True

        Catch ex As Exception
            Call ProcessError("Memory2Ecra", ex.ToString)
        End Try

    End Function

#End Region

#Region "Ecra2Memory"

    ''' <summary>
    ''' Inverse of Memory2Ecra: it rebuilds the five flags from the controls, so at most one flag
    ''' per group ends up True. A ticked checkbox with neither radio checked leaves both flags of
    ''' that group False, the same as an unticked box.
    ''' </summary>
    Private Function Ecra2Memory() As Boolean

        Try

            Ecra2Memory = False

            '-----------------------------------------------------------------------------
            'Opções para taxas de justiça
            '-----------------------------------------------------------------------------
            'Calcular Taxa de Justiça
            OpcoesExportacao.CalcularTaxaJustica_Todas = False
            OpcoesExportacao.CalcularTaxaJustica_ValoresNPreenchidos = False
            If ckbCalcTxJustica.Checked = True Then

                If rbCalcTxJustTodas.Checked = True Then
                    OpcoesExportacao.CalcularTaxaJustica_Todas = True
                ElseIf rbCalcTxJustValNFill.Checked = True Then
                    OpcoesExportacao.CalcularTaxaJustica_ValoresNPreenchidos = True
                End If

            End If

            'Validar Taxa de Justiça
            OpcoesExportacao.ValidarTaxaJustica = False
            If ckbValTxJustica.Checked = True Then
                OpcoesExportacao.ValidarTaxaJustica = True
            End If
            '-----------------------------------------------------------------------------

            '-----------------------------------------------------------------------------
            'Opção para excluir campos opcionais
            '-----------------------------------------------------------------------------
            OpcoesExportacao.ExcluirCamposOpcionais_Todos = False
            OpcoesExportacao.ExcluirCamposOpcionais_ValoresInvalidos = False
            If ckbExcludCamposOpt.Checked = True Then

                If rbExcludeOptFieldsFull.Checked = True Then
                    OpcoesExportacao.ExcluirCamposOpcionais_Todos = True
                ElseIf rbExcludeOptFieldsInvalidInfo.Checked = True Then
                    OpcoesExportacao.ExcluirCamposOpcionais_ValoresInvalidos = True
                End If

            End If
            '-----------------------------------------------------------------------------

            Ecra2Memory = True

        Catch ex As Exception
            Call ProcessError("Ecra2Memory", ex.ToString)
        End Try

    End Function

#End Region

#Region "Funções de leitura/gravação xml do template"

    ''' <summary>
    ''' Loads one template into OpcoesExportacao and the controls. IdxTemplate is the combo index,
    ''' used directly as the one-based XPath position. If the description there differs from the
    ''' combo text, nothing is applied, yet True is still returned because the file was found.
    ''' </summary>
    Private Function Read_OpcoesExportacaoTemplate(ByVal IdxTemplate As Integer) As Boolean

        Dim xmlDocClass As New XmlDocument
        Dim PathTemplates As String

        Try

            Read_OpcoesExportacaoTemplate = False

            'Caminho do template
            PathTemplates = _RemotePath & "MODELOS\INJUNCOES\TemplatesOpcoesExportacao.xml"
            If File.Exists(PathTemplates) Then

                xmlDocClass.XmlResolver = Nothing
                xmlDocClass.Load(PathTemplates)
                ' The description at this position must equal the combo text exactly, which guards
                ' against a combo that no longer lines up with the file.
                If xmlDocClass.SelectSingleNode("TEMPLATEOPCOESEXPORTACAO/TEMPLATE[" & IdxTemplate & "]/DESCRICAO").InnerText = cmbListTemplates.Text Then

                    ' All flags are reset before reading. If a node is missing, or holds text
                    ' CBool cannot convert, the exception leaves the remaining flags False rather
                    ' than mixed with the previous template's values.
                    OpcoesExportacao.CalcularTaxaJustica_Todas = False
                    OpcoesExportacao.CalcularTaxaJustica_ValoresNPreenchidos = False
                    OpcoesExportacao.ValidarTaxaJustica = False
                    OpcoesExportacao.ExcluirCamposOpcionais_Todos = False
                    OpcoesExportacao.ExcluirCamposOpcionais_ValoresInvalidos = False
                    ' Values are written as CInt of a Boolean, so "-1" reads back as True and "0"
                    ' as False.
                    OpcoesExportacao.CalcularTaxaJustica_Todas = CBool(xmlDocClass.SelectSingleNode("TEMPLATEOPCOESEXPORTACAO/TEMPLATE[" & IdxTemplate & "]/OPCOESEXPORTACAO/CALCTAXAJUSTICA/TODAS").InnerText)
                    OpcoesExportacao.CalcularTaxaJustica_ValoresNPreenchidos = CBool(xmlDocClass.SelectSingleNode("TEMPLATEOPCOESEXPORTACAO/TEMPLATE[" & IdxTemplate & "]/OPCOESEXPORTACAO/CALCTAXAJUSTICA/VALORESNPREENCHIDOS").InnerText)
                    OpcoesExportacao.ValidarTaxaJustica = CBool(xmlDocClass.SelectSingleNode("TEMPLATEOPCOESEXPORTACAO/TEMPLATE[" & IdxTemplate & "]/OPCOESEXPORTACAO/VALIDARTAXAJUSTICA").InnerText)
                    OpcoesExportacao.ExcluirCamposOpcionais_Todos = CBool(xmlDocClass.SelectSingleNode("TEMPLATEOPCOESEXPORTACAO/TEMPLATE[" & IdxTemplate & "]/OPCOESEXPORTACAO/EXCLUIRCAMPOSOPCIONAIS/TODOS").InnerText)
                    OpcoesExportacao.ExcluirCamposOpcionais_ValoresInvalidos = CBool(xmlDocClass.SelectSingleNode("TEMPLATEOPCOESEXPORTACAO/TEMPLATE[" & IdxTemplate & "]/OPCOESEXPORTACAO/EXCLUIRCAMPOSOPCIONAIS/COMINFOINVALIDA").InnerText)
                    ' Pushes the loaded flags onto the screen. Without this step the controls
                    ' would keep the old options, and OK would overwrite the loaded values with
                    ' them.
                    Call Memory2Ecra()

                End If

                Read_OpcoesExportacaoTemplate = True

            Else
                MsgBox("Não foi detectado o ficheiro de templates!", vbCritical, "Atenção")
            End If

        Catch ex As Exception
            Call ProcessError("Get_OpcoesExportacaoListaTemplates", ex.ToString)
        Finally
            xmlDocClass = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Removes the template at combo index IdxTemplate by taking ChildNodes.Item(IdxTemplate - 1),
    ''' the zero-based equivalent of TEMPLATE[IdxTemplate], and writes the file back at once.
    ''' Example: combo index 3 removes the third child of the root. The caller reloads the combo
    ''' afterwards so that later indexes shift down to match.
    ''' </summary>
    Private Function Delete_OpcoesExportacaoTemplate(ByVal IdxTemplate As Integer) As Boolean

        Dim xmlDocClass As New XmlDocument
        Dim PathTemplates As String

        Try

            Delete_OpcoesExportacaoTemplate = False
            PathTemplates = _RemotePath & "MODELOS\INJUNCOES\TemplatesOpcoesExportacao.xml"

            If File.Exists(PathTemplates) Then

                xmlDocClass.XmlResolver = Nothing
                xmlDocClass.Load(PathTemplates)
                xmlDocClass.SelectSingleNode("TEMPLATEOPCOESEXPORTACAO").RemoveChild(xmlDocClass.SelectSingleNode("TEMPLATEOPCOESEXPORTACAO").ChildNodes.Item(IdxTemplate - 1))
                xmlDocClass.Save(PathTemplates)
                Delete_OpcoesExportacaoTemplate = True

            Else
                MsgBox("Não foi detectado o ficheiro de templates!", vbCritical, "Atenção")
            End If

        Catch ex As Exception
            Call ProcessError("Delete_OpcoesExportacaoTemplate", ex.ToString)
        Finally
            xmlDocClass = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Counts how many templates already carry DescTemplate, comparing trimmed, upper-cased text,
    ''' so " Modelo A" and "modelo a" count as the same. Returns 0 when nothing matches, when the
    ''' file is missing (after a message) or on error.
    ''' </summary>
    Private Function Go_VerifyDescTemplateExists(ByVal DescTemplate As String) As Long

        Dim xmlDocClass As New XmlDocument
        Dim PathTemplates As String

        Try

            Go_VerifyDescTemplateExists = 0
            PathTemplates = _RemotePath & "MODELOS\INJUNCOES\TemplatesOpcoesExportacao.xml"

            If File.Exists(PathTemplates) Then

                xmlDocClass.XmlResolver = Nothing
                xmlDocClass.Load(PathTemplates)
                For lp As Integer = 1 To xmlDocClass.SelectSingleNode("TEMPLATEOPCOESEXPORTACAO").ChildNodes.Count
                    If UCase(Trim(xmlDocClass.SelectSingleNode("TEMPLATEOPCOESEXPORTACAO/TEMPLATE[" & lp & "]/DESCRICAO").InnerText)) = UCase(Trim(DescTemplate)) Then
                        Go_VerifyDescTemplateExists = Go_VerifyDescTemplateExists + 1
                    End If
                Next

            Else
                MsgBox("Não foi detectado o ficheiro de templates!", vbCritical, "Atenção")
            End If

        Catch ex As Exception
            Call ProcessError("Delete_OpcoesExportacaoTemplate", ex.ToString)
        Finally
            xmlDocClass = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Saves the current screen options either as a new TEMPLATE or over the existing template at
    ''' that one-based position. IdxTemplate = -1 is the combo's SelectedIndex when the typed text
    ''' matches no listed item. The file is written only after the in-memory document has been
    ''' changed.
    ''' </summary>
    Private Function Save_OpcoesExportacaoTemplate(ByVal IdxTemplate As Long, ByVal DescTemplate As String) As Boolean

        Dim xmlDocClass As New XmlDocument
        Dim PathTemplates As String

        Try

            Save_OpcoesExportacaoTemplate = False
            PathTemplates = _RemotePath & "MODELOS\INJUNCOES\TemplatesOpcoesExportacao.xml"
            If Not File.Exists(PathTemplates) Then
                ' Creates the file with only the empty root, so that Load below succeeds and a new
                ' TEMPLATE can be appended to TEMPLATEOPCOESEXPORTACAO.
                WriteFile(PathTemplates, "<?xml version=""1.0"" encoding=""ISO-8859-1""?> <TEMPLATEOPCOESEXPORTACAO/>", False)
            End If

            If File.Exists(PathTemplates) Then

                ' Screen values must reach OpcoesExportacao before any node is written, because
                ' every element below is filled from those flags.
                Call Ecra2Memory()

                xmlDocClass.XmlResolver = Nothing
                xmlDocClass.Load(PathTemplates)

                If IdxTemplate = -1 Then

                    ' Duplicate descriptions are allowed, but only after the user confirms; the
                    ' prompt shows how many matches exist.
                    Dim Flag_CreateAppendTemplate As Long = Go_VerifyDescTemplateExists(DescTemplate)
                    Dim Flag_Resp As Long = 0
                    If Flag_CreateAppendTemplate = 0 Then
                        ' -1 is VB's True, so the If below treats Flag_Resp as a Boolean.
                        Flag_Resp = -1
                    ElseIf MsgBox("Detectou-se «" & Flag_CreateAppendTemplate & "» repetições da descrição da template que pretende gravar!" & vbNewLine & "Deseja continuar?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Atenção") = MsgBoxResult.Yes Then
                        Flag_Resp = -1
                    End If

                    If Flag_Resp Then

                        Dim root As XmlElement = xmlDocClass.DocumentElement

                        'Adiciona elemento principal
                        Dim Ised As XmlElement = xmlDocClass.CreateElement("TEMPLATE")
                        Dim IsedParent As XmlElement = root.AppendChild(Ised)

                        'Cria e acrescenta descrição do template
                        Ised = xmlDocClass.CreateElement("DESCRICAO")
                        Ised.InnerText = DescTemplate
                        IsedParent.AppendChild(Ised)

                        'Cria e acrescenta elemento "OPÇÔES DE EXPORTAÇÂO"
                        Ised = xmlDocClass.CreateElement("OPCOESEXPORTACAO")
                        Dim IsedOpcoesExportacao As XmlElement = IsedParent.AppendChild(Ised)

                        'Cria e acrescenta elemento "VALIDARTAXAJUSTICA"
                        Ised = xmlDocClass.CreateElement("VALIDARTAXAJUSTICA")
                        ' CInt(True) is -1 and CInt(False) is 0, so flags are stored as "-1" or
                        ' "0", which CBool reads back.
                        Ised.InnerText = CInt(OpcoesExportacao.ValidarTaxaJustica)
                        IsedOpcoesExportacao.AppendChild(Ised)

                        'Cria e acrescenta elemento "CALCTAXAJUSTICA"
                        Ised = xmlDocClass.CreateElement("CALCTAXAJUSTICA")
                        Dim IsedCalcTaxaJustica As XmlElement = IsedOpcoesExportacao.AppendChild(Ised)

                        'Cria elemento "TODAS" e adiciona a "CALCTAXAJUSTICA"
                        Ised = xmlDocClass.CreateElement("TODAS")
                        Ised.InnerText = CInt(OpcoesExportacao.CalcularTaxaJustica_Todas)
                        IsedCalcTaxaJustica.AppendChild(Ised)

                        'Cria elemento "VALORESNPREENCHIDOS" e adiciona a "CALCTAXAJUSTICA"
                        Ised = xmlDocClass.CreateElement("VALORESNPREENCHIDOS")
                        Ised.InnerText = CInt(OpcoesExportacao.CalcularTaxaJustica_ValoresNPreenchidos)
                        IsedCalcTaxaJustica.AppendChild(Ised)

                        'Cria e acrescenta elemento "EXCLUIRCAMPOSOPCIONAIS"
                        Ised = xmlDocClass.CreateElement("EXCLUIRCAMPOSOPCIONAIS")
                        Dim IsedExcluirCamposOpcionais As XmlElement = IsedOpcoesExportacao.AppendChild(Ised)

                        'Cria elemento "TODOS" e adiciona a "EXCLUIRCAMPOSOPCIONAIS"
                        Ised = xmlDocClass.CreateElement("TODOS")
                        Ised.InnerText = CInt(OpcoesExportacao.ExcluirCamposOpcionais_Todos)
                        IsedExcluirCamposOpcionais.AppendChild(Ised)

                        'Cria elemento "COMINFOINVALIDA" e adiciona a "EXCLUIRCAMPOSOPCIONAIS"
                        Ised = xmlDocClass.CreateElement("COMINFOINVALIDA")
                        Ised.InnerText = CInt(OpcoesExportacao.ExcluirCamposOpcionais_ValoresInvalidos)
                        IsedExcluirCamposOpcionais.AppendChild(Ised)

                    Else
                        ' Declining leaves the file untouched and returns False, so the caller
                        ' shows no success message and keeps the combo as it is.
                        Exit Function
                    End If

                Else

                    'Altera o valor dos elementos
                    'Calcular Taxa de Justiça
                    xmlDocClass.SelectSingleNode("TEMPLATEOPCOESEXPORTACAO/TEMPLATE[" & IdxTemplate & "]/OPCOESEXPORTACAO/CALCTAXAJUSTICA/TODAS").InnerText = CInt(OpcoesExportacao.CalcularTaxaJustica_Todas)
                    ' The update branch only changes option values in place; DESCRICAO keeps its
                    ' text. If a node is missing, the assignment throws before Save, so the file
                    ' keeps its old content.
                    xmlDocClass.SelectSingleNode("TEMPLATEOPCOESEXPORTACAO/TEMPLATE[" & IdxTemplate & "]/OPCOESEXPORTACAO/CALCTAXAJUSTICA/VALORESNPREENCHIDOS").InnerText = CInt(OpcoesExportacao.CalcularTaxaJustica_ValoresNPreenchidos)

                    'Validar Taxa de Justiça
                    xmlDocClass.SelectSingleNode("TEMPLATEOPCOESEXPORTACAO/TEMPLATE[" & IdxTemplate & "]/OPCOESEXPORTACAO/VALIDARTAXAJUSTICA").InnerText = CInt(OpcoesExportacao.ValidarTaxaJustica)

                    'Excluir campos opcionais
                    xmlDocClass.SelectSingleNode("TEMPLATEOPCOESEXPORTACAO/TEMPLATE[" & IdxTemplate & "]/OPCOESEXPORTACAO/EXCLUIRCAMPOSOPCIONAIS/TODOS").InnerText = CInt(OpcoesExportacao.ExcluirCamposOpcionais_Todos)
                    xmlDocClass.SelectSingleNode("TEMPLATEOPCOESEXPORTACAO/TEMPLATE[" & IdxTemplate & "]/OPCOESEXPORTACAO/EXCLUIRCAMPOSOPCIONAIS/COMINFOINVALIDA").InnerText = CInt(OpcoesExportacao.ExcluirCamposOpcionais_ValoresInvalidos)

                End If

                ' Single save point for both branches, reached only after the append or update
                ' finished.
                xmlDocClass.Save(PathTemplates)
                Save_OpcoesExportacaoTemplate = True

            Else
                MsgBox("Não foi detectado o ficheiro de templates!", vbCritical, "Atenção")
            End If

        Catch ex As Exception
            Call ProcessError("Save_OpcoesExportacaoTemplate", ex.ToString)
        Finally
            xmlDocClass = Nothing
        End Try

    End Function

#End Region

#End Region

#Region "Funções Publicas"

    ''' <summary>
    ''' Entry point. It resets the options to the defaults (calculate for all, validate, exclude all
    ''' optional fields), shows them, lists the templates and blocks in ShowDialog until the form
    ''' closes. The Boolean result is widened to Long, so OK returns -1, while cancel or closing the
    ''' window returns 0.
    ''' </summary>
    Public Function Iniciar_FrmOpcoesImportacao() As Long

        Try

            FrmResult = False
            Iniciar_FrmOpcoesImportacao = FrmResult
            OpcoesExportacao.CalcularTaxaJustica_Todas = True
            OpcoesExportacao.CalcularTaxaJustica_ValoresNPreenchidos = False
            OpcoesExportacao.ExcluirCamposOpcionais_Todos = True
            OpcoesExportacao.ExcluirCamposOpcionais_ValoresInvalidos = False
            OpcoesExportacao.ValidarTaxaJustica = True

            ' Order matters: the defaults must be in OpcoesExportacao before Memory2Ecra copies
            ' them to the controls.
            Call Memory2Ecra()
            Call Read_OpcoesExportacaoListaTemplates()
            Me.ShowDialog()

            Iniciar_FrmOpcoesImportacao = FrmResult

        Catch ex As Exception
            Call ProcessError("Iniciar_FrmOpcoesImportacao", ex.ToString)
        End Try

    End Function

#End Region

#Region "Eventos"

    ''' <summary>
    ''' Repeats the Ecra2Memory mapping inline, so any change to how controls map to flags has to be
    ''' made in both places. Setting FrmResult before Close is what lets Iniciar_FrmOpcoesImportacao
    ''' return True.
    ''' </summary>
    Private Sub butOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butOk.Click

        Try

            '-----------------------------------------------------------------------------
            'Opções para taxas de justiça
            '-----------------------------------------------------------------------------
            'Calcular Taxa de Justiça
            OpcoesExportacao.CalcularTaxaJustica_Todas = False
            OpcoesExportacao.CalcularTaxaJustica_ValoresNPreenchidos = False
            If ckbCalcTxJustica.Checked = True Then

                If rbCalcTxJustTodas.Checked = True Then
                    OpcoesExportacao.CalcularTaxaJustica_Todas = True
                ElseIf rbCalcTxJustValNFill.Checked = True Then
                    OpcoesExportacao.CalcularTaxaJustica_ValoresNPreenchidos = True
                End If

            End If

            'Validar Taxa de Justiça
            OpcoesExportacao.ValidarTaxaJustica = False
            If ckbValTxJustica.Checked = True Then
                OpcoesExportacao.ValidarTaxaJustica = True
            End If
            '-----------------------------------------------------------------------------

            '-----------------------------------------------------------------------------
            'Opção para excluir campos opcionais
            '-----------------------------------------------------------------------------
            OpcoesExportacao.ExcluirCamposOpcionais_Todos = False
            OpcoesExportacao.ExcluirCamposOpcionais_ValoresInvalidos = False
            If ckbExcludCamposOpt.Checked = True Then

                If rbExcludeOptFieldsFull.Checked = True Then
                    OpcoesExportacao.ExcluirCamposOpcionais_Todos = True
                ElseIf rbExcludeOptFieldsInvalidInfo.Checked = True Then
                    OpcoesExportacao.ExcluirCamposOpcionais_ValoresInvalidos = True
                End If

            End If
            '-----------------------------------------------------------------------------

            FrmResult = True
            Me.Close()

        Catch ex As Exception
            Call ProcessError("butOk_Click", ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' After confirmation, clears every flag so the caller sees all options off and a False result.
    ''' Declining leaves the form open and the options untouched.
    ''' </summary>
    Private Sub butKo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butKo.Click
        Try
            If MsgBox("A selecção desta opção vai desactivar todas as opções." & vbNewLine & "Deseja continuar?", vbQuestion + vbYesNo, "Atenção") = vbYes Then

                OpcoesExportacao.CalcularTaxaJustica_Todas = False
                OpcoesExportacao.CalcularTaxaJustica_ValoresNPreenchidos = False
                OpcoesExportacao.ValidarTaxaJustica = False
                OpcoesExportacao.ExcluirCamposOpcionais_Todos = False
                OpcoesExportacao.ExcluirCamposOpcionais_ValoresInvalidos = False
                FrmResult = False
                Me.Close()

            End If
        Catch ex As Exception
            Call ProcessError("butKo_Click", ex.ToString)
        End Try
    End Sub

#Region "Opções de Exportação - Eventos"

    ''' <summary>
    ''' Radio buttons are usable only while their checkbox is ticked. Their Checked values are kept,
    ''' but Ecra2Memory and OK ignore them while the box is clear.
    ''' </summary>
    Private Sub ckbCalcTxJustica_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckbCalcTxJustica.CheckedChanged

        Try

            If ckbCalcTxJustica.Checked = True Then
                rbCalcTxJustTodas.Enabled = True
                rbCalcTxJustValNFill.Enabled = True
            Else
                rbCalcTxJustTodas.Enabled = False
                rbCalcTxJustValNFill.Enabled = False
            End If

        Catch ex As Exception
            Call ProcessError("ckbCalcTxJustica_CheckedChanged", ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Same enabling rule for the optional-field exclusion radios.
    ''' </summary>
    Private Sub ckbExcludCamposOpt_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckbExcludCamposOpt.CheckedChanged

        Try

            If ckbExcludCamposOpt.Checked = True Then
                rbExcludeOptFieldsFull.Enabled = True
                rbExcludeOptFieldsInvalidInfo.Enabled = True
            Else
                rbExcludeOptFieldsFull.Enabled = False
                rbExcludeOptFieldsInvalidInfo.Enabled = False
            End If

        Catch ex As Exception
            Call ProcessError("ckbExcludCamposOpt_CheckedChanged", ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Read, Save and Delete need a real template (index &gt; 0), and the blank item disables all
    ''' three. Index -1, which occurs when typed text matches no item, changes nothing here.
    ''' </summary>
    Private Sub cmbListTemplates_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbListTemplates.SelectedIndexChanged

        Try

            If cmbListTemplates.SelectedIndex > 0 Then
                ButReadTemplate.Enabled = True
                ButSaveTemplate.Enabled = True
                ButDeleteTemplate.Enabled = True
            ElseIf cmbListTemplates.SelectedIndex = 0 Then
                ButReadTemplate.Enabled = False
                ButSaveTemplate.Enabled = False
                ButDeleteTemplate.Enabled = False
            End If

        Catch ex As Exception
            Call ProcessError("cmbListTemplates_SelectedIndexChanged", ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Runs as text is typed or an item is picked. Non-empty text enables only Save, so a newly
    ''' typed name can be saved but not read or deleted. Both combo handlers set the same buttons,
    ''' so whichever runs last decides their state.
    ''' </summary>
    Private Sub cmbListTemplates_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbListTemplates.TextChanged

        Try

            If cmbListTemplates.Text <> "" Then
                ButReadTemplate.Enabled = False
                ButSaveTemplate.Enabled = True
                ButDeleteTemplate.Enabled = False
            Else
                ButReadTemplate.Enabled = False
                ButSaveTemplate.Enabled = False
                ButDeleteTemplate.Enabled = False
            End If

        Catch ex As Exception
            Call ProcessError("cmbListTemplates_SelectedIndexChanged", ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Passes the combo index as the template position. A False result covers both a missing file
    ''' and any exception reported through ProcessError.
    ''' </summary>
    Private Sub ButReadTemplate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButReadTemplate.Click

        Try

            If cmbListTemplates.SelectedIndex > 0 Then
                If Read_OpcoesExportacaoTemplate(cmbListTemplates.SelectedIndex) Then
                    MsgBox("Leitura do Modelo terminada!", vbInformation, "Atenção")
                Else
                    MsgBox("Erro na leitura dos dados do Modelo!", vbCritical, "Atenção")
                End If
            Else
                MsgBox("Não se encontra nenhum Modelo selecionado!", vbExclamation, "Atenção")
            End If

        Catch ex As Exception
            Call ProcessError("ButReadTemplate_Click", ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Sends SelectedIndex as the target: -1 for a newly typed name appends, and a positive index
    ''' overwrites that template. The list is reloaded only after a successful save, which also
    ''' resets the selection to the blank entry.
    ''' </summary>
    Private Sub ButSaveTemplate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButSaveTemplate.Click

        Try

            If cmbListTemplates.Text <> "" Then
                If Save_OpcoesExportacaoTemplate(cmbListTemplates.SelectedIndex, Trim(cmbListTemplates.Text)) Then
                    MsgBox("Modelo gravado com sucesso!", vbInformation, "Atenção")
                    Call Read_OpcoesExportacaoListaTemplates()
                End If
            Else
                MsgBox("Não é possivel gravar uma descrição vazia!", vbExclamation, "Atenção")
            End If

        Catch ex As Exception
            Call ProcessError("ButSaveTemplate_Click", ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Asks for confirmation, deletes by position, then reloads the combo so the remaining
    ''' templates get indexes that again match TEMPLATE[n].
    ''' </summary>
    Private Sub ButDeleteTemplate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButDeleteTemplate.Click

        Try

            If cmbListTemplates.SelectedIndex > 0 Then
                If MsgBox("Foi selecionada a opção para remover o Modelo " & vbNewLine & "«" & cmbListTemplates.Text & "»" & vbNewLine & "Deseja continuar com esta operação?", vbYesNo + vbQuestion, "Atenção") = vbYes Then
                    If Delete_OpcoesExportacaoTemplate(cmbListTemplates.SelectedIndex) Then
                        MsgBox("Modelo removido com sucesso!", vbInformation, "Atenção")
                        Call Read_OpcoesExportacaoListaTemplates()
                    Else
                        MsgBox("Erro remoção do Modelo!", vbCritical, "Atenção")
                    End If
                End If
            Else
                MsgBox("Não se encontra nenhum Modelo selecionado!", vbExclamation, "Atenção")
            End If

        Catch ex As Exception
            Call ProcessError("ButDeleteTemplate_Click", ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Loads the court-fee table through DB2Memory_TaxaJusticaInj and lists each entry's value with
    ''' its fee, computed as ValorUnidadeConta times the entry's ParteUC. Example: a unit value of
    ''' 102 and a ParteUC of 0.5 show as 51.
    ''' </summary>
    Private Sub ButShowTxJustica_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButShowTxJustica.Click

        Try

            '-----------------------------------------------------------------------------------------------
            'Procedimento para carregar a tabela com as taxas de justiça para memoria
            '-----------------------------------------------------------------------------------------------
            DB2Memory_TaxaJusticaInj()
            '-----------------------------------------------------------------------------------------------

            Dim strMSG As String = ""
            Dim nValorTaxaJ As Long = 0
            ' Entries are read from index 1, so slot 0 of ValoresUC is not shown. When the upper
            ' bound is 0, the message box comes up empty.
            nValorTaxaJ = UBound(lstTaxaJusticaInj.ValoresUC)

            If nValorTaxaJ > 0 Then

                strMSG = strMSG & "Taxa de justiça - Unidade de Conta (" & lstTaxaJusticaInj.ValorUnidadeConta & ")" & vbCrLf
                strMSG = strMSG & vbCrLf & " Valor   - Taxa de Justiça " & vbCrLf

                For contador As Long = 1 To nValorTaxaJ
                    ' Str always uses a dot as the decimal separator and adds a leading space for
                    ' positive numbers, which Trim removes.
                    strMSG = strMSG & vbCrLf & Trim(Str(lstTaxaJusticaInj.ValoresUC(contador).Valor)) & " - " & Trim(Str(lstTaxaJusticaInj.ValorUnidadeConta * lstTaxaJusticaInj.ValoresUC(contador).ParteUC))
                    Application.DoEvents()
                Next

            End If

            MsgBox(strMSG, vbInformation, "Informação")

            '-----------------------------------------------------------------------------------------------
        Catch ex As Exception
            Call ProcessError("ButDeleteTemplate_Click", ex.ToString)
        End Try

    End Sub

#End Region

#End Region

#End Region

End Class
