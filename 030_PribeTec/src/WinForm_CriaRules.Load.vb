' Sets up the rule-creation form when it loads, but only once a user is logged in. It shows a
' caption with the assembly version and login, and hides the template-insert controls. It loads
' folders under a wait cursor, clears the tag counters and flags, and fills the direction,
' classification and ordering combos with value/description pairs. It then preselects the current
' user in the lawyer combo when CheckUserIsAdv finds a match. Any exception is logged through
' M_Log.ProcessError and the cursor is restored.
Option Strict Off
Option Explicit On

Imports MileVex.ValdeRia
Imports MileVex.ValdeRiaLog

Partial Public Class WinForm_CriaRules
    Inherits System.Windows.Forms.Form

    Private Sub WinForm_CriaRules_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' An ID of 0 means no logged-in user, so the message is shown and all setup below is
        ' skipped, leaving the combos empty.
        If ID_UTILIZADOR_CORRENTE = 0 Then
            MsgBox("Por favor, efectue o Login ", MsgBoxStyle.Information)
            Exit Sub
        End If

        Try
            myVersion = " v" & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Major & "." & _
                        System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Minor & "." & _
                        System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Build
            ' With version 2.3.15 the caption reads "MileVex Emails v2.3.15- Login [name]", with
            ' no space before the dash.
            lblWho.Text = "MileVex Emails" & myVersion & "- Login [" & Trim(GetLoginUtilizador) & "]"
            ' Refresh repaints the caption now, before the folder loading below keeps the UI
            ' thread busy.
            lblWho.Refresh()

            'Esconde os controlos do Insert template
            txtAddPalavra.Visible = False
            cmdAddWord.Visible = False
            Label1.Visible = False
            cmbTagAssunto.Visible = False

            ' If GetAllFolders throws, the Catch block puts the cursor back to Default.
            System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
            GetAllFolders()                                           'Preenche dados da Pasta
            System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
            'myTagAssunto
            ReDim myTagAssunto(0)
            counter = 0
            myTAG_NPROC = 0
            myTAG_PROCTRIB = 0
            myTAG_PROCNCONTRATO = 0
            myTAG_NPASTA = 0
            myTAG_PASTANINTERNO = 0
            myTAG_PASTACONTRATO = 0
            myTAG_MSG = 0
            eTagProcesso = False
            eTagPasta = False
            eNProcesso = False
            eProcTribunal = False
            eProcNContrato = False
            eNPasta = False
            eNPastaInterno = False
            ePastaNContrato = False

            ' This flag is raised before the SelectedIndex changes below and is not cleared in
            ' this method.
            isFormLoading = True

            cmbRecipienteType.Items.Clear()
            cmbRecipienteType.Items.Add(New ValueDescriptionPair(CInt((1)), "De"))
            cmbRecipienteType.Items.Add(New ValueDescriptionPair(CInt((2)), "Para"))
            cmbRecipienteType.Items.Add(New ValueDescriptionPair(CInt((3)), "Cc"))
            ' Index -1 leaves no recipient type chosen until the user picks one.
            cmbRecipienteType.SelectedIndex = -1

            'classifica Rule
            cmbClassifica.Items.Clear()
            cmbClassifica.Items.Add(New ValueDescriptionPair(CInt((1)), "Recebido"))
            cmbClassifica.Items.Add(New ValueDescriptionPair(CInt((2)), "Enviado"))
            ' Classification starts on "Recebido", value 1.
            cmbClassifica.SelectedIndex = 0


            'Ordenacao
            cmbOrderCliRule.Items.Clear()
            ' All four ordering combos get the same two items and start with nothing selected.
            cmbOrderCliRule.Items.Add(New ValueDescriptionPair(CInt((1)), "Por Nome"))
            cmbOrderCliRule.Items.Add(New ValueDescriptionPair(CInt((2)), "Por Número"))
            cmbOrderCliRule.SelectedIndex = -1

            cmbOrderPCsRule.Items.Clear()
            cmbOrderPCsRule.Items.Add(New ValueDescriptionPair(CInt((1)), "Por Nome"))
            cmbOrderPCsRule.Items.Add(New ValueDescriptionPair(CInt((2)), "Por Número"))
            cmbOrderPCsRule.SelectedIndex = -1

            cmbOrderPasRule.Items.Clear()
            cmbOrderPasRule.Items.Add(New ValueDescriptionPair(CInt((1)), "Por Nome"))
            cmbOrderPasRule.Items.Add(New ValueDescriptionPair(CInt((2)), "Por Número"))
            cmbOrderPasRule.SelectedIndex = -1

            cmbOrderProRule.Items.Clear()
            cmbOrderProRule.Items.Add(New ValueDescriptionPair(CInt((1)), "Por Nome"))
            cmbOrderProRule.Items.Add(New ValueDescriptionPair(CInt((2)), "Por Número"))
            cmbOrderProRule.SelectedIndex = -1

            eIncluiHistoricRule = False
            eIncluiHistoricRule = IncluiHistoric(ID_UTILIZADOR_CORRENTE)

            'ADVOGADOS
            Fill_CmbADV(CMBADV)

            Dim tmpUserIsAdv As Long = 0
            ' A result above zero is taken as the user's lawyer value in CMBADV.
            tmpUserIsAdv = CheckUserIsAdv(ID_UTILIZADOR_CORRENTE)

            If tmpUserIsAdv > 0 Then
                CMBQuem.SelectedIndex = 1
                ' The scan selects the item whose value equals tmpUserIsAdv. If none matches,
                ' CMBADV keeps whatever selection Fill_CmbADV left. The late-bound .value call
                ' works because Option Strict is Off.
                For z As Integer = 0 To CMBADV.Items.Count - 1
                    If CMBADV.Items(z).value = tmpUserIsAdv Then
                        CMBADV.SelectedIndex = z
                        Exit For
                    End If
                Next
            Else
                ' Both branches set CMBQuem to index 1. A non-lawyer user gets the first lawyer
                ' entry.
                CMBQuem.SelectedIndex = 1
                CMBADV.SelectedIndex = 0
            End If


        Catch ex As Exception
            ' The error is logged with the method name, code 0 and the current login.
            M_Log.ProcessError("WinForm_CriaRules_Load", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
            System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
        End Try

    End Sub

#Region "CONTROLOS IU"

#End Region


End Class
