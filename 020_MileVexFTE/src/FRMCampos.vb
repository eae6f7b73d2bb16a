' Collects the extra invoice fields (due date, contract number, commitment number, buyer code,
' customer email, GLN, supplier email) for the current document and stores them as name/value rows
' in R_FTE, grouped under one ID_CAMPO. On load the user picks a path: Yes fills the form from the
' shared myDataFTE record and any saved rows, while No copies the saved rows into the CampoExtra_
' variables and closes. Get_IDCAMPO_RFTE finds the group by matching the NrDocumento row against
' "Serie/NrDoc" and sets the shared IDCampo_R_FTE. The loaders and the save button depend on that
' value, so the lookup must run first.
Option Strict Off

Imports Util.g.Lib
Imports Util.o.Log

Public Class FRMCampos

    Private Sub FRMCampos_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim MsgInfo As String
        Dim MsgButtons
        Dim Answer
        Dim MsgTitle


        MsgInfo = "Precisa indicar campos específicos para acrescentar ao ficheiro CIUS-PT?"
        ' DefaultButton2 makes No the default answer, so pressing Enter skips the form.
        MsgButtons = MsgBoxStyle.Information Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2
        MsgTitle = "Detalhe do documento"

        Answer = MsgBox(MsgInfo, MsgButtons, MsgTitle)

        If Answer = MsgBoxResult.Yes Then
            Call PreencheDados()
            ' Leaving here keeps the form open for editing; only the No branch closes it.
            Exit Sub
        Else
            ' Even without showing the form, saved values still reach the CampoExtra_ variables
            ' through the infoTags loader.
            If Get_IDCAMPO_RFTE() = True Then

                Verifica_R_FTE_infoTags(IDCampo_R_FTE)

            End If

            Me.Close()

        End If

    End Sub

    Private Sub PreencheDados()

        'data de vencimento não é obrigatoria por isso tem um custom format

        DTPDataVencimento.Format = DateTimePickerFormat.Custom
        ' The picker shows year-month-day whatever the machine culture is.
        DTPDataVencimento.CustomFormat = "yyyy-MM-dd"

        ' Any type other than "FT" is shown as a credit note, together with the document it refers
        ' to, built from mySerieOri and myNrDocOri.
        If myDataFTE.FT_CERT_TIPO = "FT" Then
            GBDocumento.Text = "Fatura"
            LblFTRelacionadatxt.Visible = False
            LblFTRelacionada.Visible = False

        Else
            GBDocumento.Text = "Nota de Crédito"
            LblFTRelacionadatxt.Visible = True
            LblFTRelacionada.Visible = True

            LblFTRelacionada.Text = Trim(mySerieOri) & "/" & Trim(myNrDocOri)

        End If

        ' Trim applies to the joined string, so spaces around the slash stay: Serie "A " and NrDoc
        ' "12" give "A /12". The lookup and the save build the key with the same expression, so
        ' the stored value matches.
        LblNrDocumento.Text = Trim(myDataFTE.Serie & "/" & myDataFTE.NrDoc)
        LblDataEmissao.Text = Trim(myDataFTE.Data.ToString)

        ' This is only a default; a saved EmailFornecedor row overwrites it, because
        ' Verifica_R_FTE runs afterwards.
        TxtEmailEscritorio.Text = Trim(myDataFTE.Escritor_Email)

        ' DetalheCliente clears the GLN and sets the customer email before the saved rows load, so
        ' saved values take precedence.
        DetalheCliente()

        If Get_IDCAMPO_RFTE() = True Then

            Verifica_R_FTE(IDCampo_R_FTE)

        End If

    End Sub

    ''' <summary>
    ''' Returns True and sets IDCampo_R_FTE only when an NrDocumento row matches this document. The
    ''' reset to 0 means a miss later makes the save button create a new group. Single quotes are
    ''' doubled so that a quote in the key stays inside the literal. Only the first matching row is
    ''' read.
    ''' </summary>
    Private Function Get_IDCAMPO_RFTE() As Boolean
        Try
            Get_IDCAMPO_RFTE = False

            IDCampo_R_FTE = 0
            ClsSQL = New cSQL
            ClsSQL.SetSQLServer(Ref_myDataSource, Ref_myDataBase, Ref_myUserName, Ref_myPassword, Ref_myIntegratedSecurity)

            the_SQL = ""
            the_SQL = "SELECT * FROM R_FTE WHERE  (NOME='NrDocumento') AND (VALOR='" & Replace(Trim(myDataFTE.Serie & "/" & myDataFTE.NrDoc), "'", "''") & "')"
            tmpRS = ClsSQL.JExecuteSQL(the_SQL, True, False)
            If ClsSQL.ErrorDescription <> "" Then
                ProcessError(the_SQL & "->" & ClsSQL.ErrorDescription)
                ' On a query error the method returns False and IDCampo_R_FTE stays 0.
                Exit Function
            End If
            If Not IsNothing(tmpRS) Then
                If tmpRS.HasRows = True Then
                    tmpRS.Read()
                    Get_IDCAMPO_RFTE = True

                    IDCampo_R_FTE = tmpRS("ID_CAMPO")


                    ClsSQL.SqlCloseConnection()
                End If
            End If
        Catch ex As Exception
            Get_IDCAMPO_RFTE = False

            ClsSQL.SqlCloseConnection()

            ProcessError("Get_IDCAMPO_RFTE = False: " & ex.Message & " " & ex.ToString & " " & the_SQL)
        End Try
    End Function

    ''' <summary>
    ''' Reads every row of the group and copies each known NOME into its control. Other names, such
    ''' as Tipo and NrDocumento, match no Case and are ignored. Returns True when the group has at
    ''' least one row.
    ''' </summary>
    Private Function Verifica_R_FTE(ByVal ValorIDCampo As Long) As Boolean
        Try
            Verifica_R_FTE = False

            ClsSQL = New cSQL
            ClsSQL.SetSQLServer(Ref_myDataSource, Ref_myDataBase, Ref_myUserName, Ref_myPassword, Ref_myIntegratedSecurity)
            the_SQL = ""
            the_SQL = "SELECT * FROM R_FTE WHERE ID_CAMPO=" & ValorIDCampo
            tmpRS = ClsSQL.JExecuteSQL(the_SQL, True, False)
            If ClsSQL.ErrorDescription <> "" Then
                ProcessError(the_SQL & "->" & ClsSQL.ErrorDescription)
            ElseIf Not IsNothing(tmpRS) Then
                If tmpRS.HasRows = True Then
                    tmpRS.Read()

                    Verifica_R_FTE = True

                    IDCampo_R_FTE = tmpRS("ID_CAMPO")

                    ' The first row was already read above, so the body handles it before the next
                    ' Read. A pre-tested While loop would skip it.
                    Do

                        Select Case Trim(tmpRS("NOME"))
                            Case "DataVencimento"
                                ' Ticking the box fires CheckedChanged, which enables the picker.
                                CHKDataVencimento.Checked = True
                                ' The stored text is converted to a date implicitly, which Option
                                ' Strict Off allows.
                                DTPDataVencimento.Value = tmpRS("VALOR")
                            Case "NrContrato"
                                TxtNrContrato.Text = Trim(tmpRS("VALOR"))
                            Case "NrCompromisso"
                                TxtNrCompromisso.Text = Trim(tmpRS("VALOR"))
                            Case "CodigoComprador"
                                TxtCodigoComprador.Text = Trim(tmpRS("VALOR"))
                            Case "EmailCliente"
                                TXTEmailCliente.Text = Trim(tmpRS("VALOR"))
                            Case "GLN"
                                TxtGLN.Text = Trim(tmpRS("VALOR"))
                            Case "EmailFornecedor"
                                TxtEmailEscritorio.Text = Trim(tmpRS("VALOR"))
                        End Select

                    Loop While tmpRS.Read = True
                End If
            End If

            ClsSQL.SqlCloseConnection()

        Catch ex As Exception
            Verifica_R_FTE = False

            ClsSQL.SqlCloseConnection()

            ProcessError("Verifica_R_FTE = False: " & ex.Message & " " & ex.ToString & " " & the_SQL)
        End Try
    End Function

    ''' <summary>
    ''' Same read as Verifica_R_FTE, but it fills the CampoExtra_ variables instead of controls. All
    ''' seven are cleared first, so a field with no saved row ends up as an empty string rather than
    ''' a previous document's value.
    ''' </summary>
    Private Function Verifica_R_FTE_infoTags(ByVal ValorIDCampo As Long) As Boolean
        Try
            Verifica_R_FTE_infoTags = False

            CampoExtra_DataVencimento = ""
            CampoExtra_NrContrato = ""
            CampoExtra_NrCompromisso = ""
            CampoExtra_CodigoComprador = ""
            CampoExtra_EmailCliente = ""
            CampoExtra_GLN = ""
            CampoExtra_EmailFornecedor = ""

            ClsSQL = New cSQL
            ClsSQL.SetSQLServer(Ref_myDataSource, Ref_myDataBase, Ref_myUserName, Ref_myPassword, Ref_myIntegratedSecurity)
            the_SQL = ""
            the_SQL = "SELECT * FROM R_FTE WHERE ID_CAMPO=" & ValorIDCampo
            tmpRS = ClsSQL.JExecuteSQL(the_SQL, True, False)
            If ClsSQL.ErrorDescription <> "" Then
                ProcessError(the_SQL & "->" & ClsSQL.ErrorDescription)
            ElseIf Not IsNothing(tmpRS) Then
                If tmpRS.HasRows = True Then
                    tmpRS.Read()

                    Verifica_R_FTE_infoTags = True

                    IDCampo_R_FTE = tmpRS("ID_CAMPO")

                    Do

                        Select Case Trim(tmpRS("NOME"))
                            Case "DataVencimento"
                                ' The due date is kept as stored, without Trim, unlike the other
                                ' fields.
                                CampoExtra_DataVencimento = tmpRS("VALOR")
                            Case "NrContrato"
                                CampoExtra_NrContrato = Trim(tmpRS("VALOR"))
                            Case "NrCompromisso"
                                CampoExtra_NrCompromisso = Trim(tmpRS("VALOR"))
                            Case "CodigoComprador"
                                CampoExtra_CodigoComprador = Trim(tmpRS("VALOR"))
                            Case "EmailCliente"
                                CampoExtra_EmailCliente = Trim(tmpRS("VALOR"))
                            Case "GLN"
                                CampoExtra_GLN = Trim(tmpRS("VALOR"))
                            Case "EmailFornecedor"
                                CampoExtra_EmailFornecedor = Trim(tmpRS("VALOR"))
                        End Select

                    Loop While tmpRS.Read = True
                End If
            End If

            ClsSQL.SqlCloseConnection()

        Catch ex As Exception
            Verifica_R_FTE_infoTags = False

            ClsSQL.SqlCloseConnection()

            ProcessError("Verifica_R_FTE_infotags = False: " & ex.Message & " " & ex.ToString & " " & the_SQL)
        End Try
    End Function

    ''' <summary>
    ''' Copies the customer details into the labels. Nome is preferred, Empresa is the fallback, and
    ''' if both are empty LblNome keeps its current text.
    ''' </summary>
    Private Sub DetalheCliente()

        If myDataFTE.Nome <> "" Then
            LblNome.Text = Trim(myDataFTE.Nome)
        Else
            If myDataFTE.Empresa <> "" Then
                LblNome.Text = Trim(myDataFTE.Empresa)
            End If

        End If

        LblMorada.Text = Trim(myDataFTE.Morada)
        LblLocalidade.Text = Trim(myDataFTE.Localidade)
        LblCodigoPostal.Text = Trim(myDataFTE.CPostal)
        LblPais.Text = Trim(myDataFTE.Pais)
        LblNIF.Text = Trim(myDataFTE.NContribuinte)
        ' The GLN starts empty and is filled only by a saved GLN row.
        TxtGLN.Text = ""


        TXTEmailCliente.Text = Trim(myDataFTE.myEmail)

    End Sub

    ''' <summary>
    ''' The due-date picker is editable only while the box is ticked.
    ''' </summary>
    Private Sub CHKDataVencimento_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CHKDataVencimento.CheckedChanged

        If CHKDataVencimento.Checked = True Then
            DTPDataVencimento.Enabled = True
        Else
            DTPDataVencimento.Enabled = False

        End If

    End Sub

    ''' <summary>
    ''' Writes every field through RECORD_CRUD_FTE. When no group was found, GetMaxValue supplies
    ''' the ID and Novo is True. The same Novo goes to every call, so one save adds rows for a new
    ''' group or updates the rows of an existing one.
    ''' </summary>
    Private Sub BtnGuardar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnGuardar.Click
        Try
            CampoExtra_DataVencimento = ""
            CampoExtra_NrContrato = ""
            CampoExtra_NrCompromisso = ""
            CampoExtra_CodigoComprador = ""
            CampoExtra_EmailCliente = ""
            CampoExtra_GLN = ""

            Dim IDCAMPO As Long
            Dim Novo As Boolean = False

            If IDCampo_R_FTE = 0 Then
                IDCAMPO = GetMaxValue()
                Novo = True
            Else
                IDCAMPO = IDCampo_R_FTE
            End If

            ' Tipo and NrDocumento are written first. NrDocumento is the key Get_IDCAMPO_RFTE
            ' searches on next time.
            RECORD_CRUD_FTE(IDCAMPO, "Tipo", Trim(myDataFTE.FT_CERT_TIPO), Novo)

            RECORD_CRUD_FTE(IDCAMPO, "NrDocumento", Trim(myDataFTE.Serie & "/" & myDataFTE.NrDoc), Novo)

            'se checkbox estiver activa o valor é enviado caso contrario é removido

            If CHKDataVencimento.Checked = True Then

                ' The date is written as yyyy-MM-dd whatever the culture.
                CampoExtra_DataVencimento = DTPDataVencimento.Value.ToString("yyyy-MM-dd")

                ' The date is always saved as text, and Verifica_R_FTE converts it back when it
                ' loads it into the picker.
                RECORD_CRUD_FTE(IDCAMPO, "DataVencimento", CampoExtra_DataVencimento, Novo)
            ElseIf CHKDataVencimento.Checked = False Then
                RECORD_CRUD_FTE(IDCAMPO, "DataVencimento", "", Novo)
            End If

            CampoExtra_NrContrato = Trim(TxtNrContrato.Text)

            ' Empty text boxes are still written, so a value cleared by the user replaces the
            ' saved one.
            RECORD_CRUD_FTE(IDCAMPO, "NrContrato", CampoExtra_NrContrato, Novo)

            CampoExtra_NrCompromisso = Trim(TxtNrCompromisso.Text)

            RECORD_CRUD_FTE(IDCAMPO, "NrCompromisso", CampoExtra_NrCompromisso, Novo)

            CampoExtra_CodigoComprador = Trim(TxtCodigoComprador.Text)

            RECORD_CRUD_FTE(IDCAMPO, "CodigoComprador", CampoExtra_CodigoComprador, Novo)

            CampoExtra_EmailCliente = Trim(TXTEmailCliente.Text)

            RECORD_CRUD_FTE(IDCAMPO, "EmailCliente", CampoExtra_EmailCliente, Novo)

            CampoExtra_GLN = Trim(TxtGLN.Text)

            RECORD_CRUD_FTE(IDCAMPO, "GLN", CampoExtra_GLN, Novo)

            CampoExtra_EmailFornecedor = Trim(TxtEmailEscritorio.Text)

            RECORD_CRUD_FTE(IDCAMPO, "EmailFornecedor", CampoExtra_EmailFornecedor, Novo)

            ' The form closes only after all rows are written. An exception shows the message,
            ' leaves the form open and keeps whatever rows were already written.
            Me.Close()
        Catch exWrite As Exception
            MsgBox("Erro : " & exWrite.Message, MsgBoxStyle.Critical, "Atenção")
        End Try

    End Sub


End Class
