''' <summary>
''' Sends documents to an external document API and queries their state, from one test window. The
''' XML button loads a chosen file and maps the type combo to a document type. It then hands the
''' file to the API class with the issuer tax ID and the user and password boxes. The list button
''' fills ListaDocumentos with "ID -&gt;series/number" lines for the checked document kind. The PDF,
''' link and status buttons read the ID back from the selected line and take the type from the radio
''' buttons as they are at click time. The link and status buttons call the API only when a stored
''' outbound ID is found for that document.
''' </summary>
Public Class Form2
    ''' <summary>
    ''' Set by the PDF button to the picked file, or to an empty string when that dialog is
    ''' cancelled; the empty path is passed on all the same.
    ''' </summary>
    Dim myFileDocumentPath As String
    Dim myFileDocumentName As String

    Private Sub btn_GetToken_Click(sender As Object, e As EventArgs) Handles btn_GetToken.Click
    End Sub

    Private Sub BtnFileCIUS_Click(sender As Object, e As EventArgs) Handles BtnFileCIUS.Click
        Dim openDialog As New OpenFileDialog
        Dim docType As String


        ' Set initial directory
        openDialog.InitialDirectory = Environment.ExpandEnvironmentVariables("%USERPROFILE%\My Documents\Downloads")

        ' Set Filter
        openDialog.Filter = "Xml File(.xml)|*.xml"
        openDialog.FilterIndex = 1
        ' The process's current directory is put back after the dialog closes, so browsing
        ' elsewhere does not shift relative paths used later.
        openDialog.RestoreDirectory = True
        openDialog.Multiselect = False

        If openDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then

            Dim myFile As String = openDialog.FileName

            ' Get XML
            Dim XmlDoc As System.Xml.XmlDocument = New System.Xml.XmlDocument
            ' Whitespace nodes are kept as they are in the file, so the document handed on keeps
            ' the file's own layout rather than a reformatted one.
            XmlDoc.PreserveWhitespace = True
            ' A file that cannot be loaded is reported and nothing is sent.
            Try
                XmlDoc.Load(myFile)
            Catch ex As Exception
                MessageBox.Show(ex.Message)
                Exit Sub
            End Try

            'Update filename
            lblfilename.Text = openDialog.SafeFileName

            ' The label was set just before this block, so it names the chosen file even when
            ' sending fails here.
            Try

                ' The send gets the label text as the file name and the issuer box prefixed with
                ' "PT"; for example, 123456789 is sent as PT123456789.
                Dim saph As New ClassSaphetyApi

                ' Any selection other than "Fatura" or "Nota de Débito" is sent as CREDIT_NOTE,
                ' including the placeholder.
                If cmbTipo.SelectedItem = "Fatura" Then
                    docType = "INVOICE"
                ElseIf cmbTipo.SelectedItem = "Nota de Débito" Then
                    docType = "DEBIT_NOTE"
                Else
                    docType = "CREDIT_NOTE"
                End If


                'Send to API
                Call saph.SendFileCIUSPTAsync(XmlDoc, lblfilename.Text, docType, "PT" + txtNIFemissor.Text, txtUser.Text, txtPwd.Text, PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity, "Envio CIUS_PT")


            Catch ex As Exception
                MessageBox.Show(ex.Message)
                MessageBox.Show("Stack Trace: " & vbCrLf & ex.StackTrace)

            End Try

        End If

    End Sub

    Private Sub btnGetListDocuments_Click(sender As Object, e As EventArgs) Handles btnGetListDocuments.Click
        Dim mySQL As String
        Dim dataLimite As Date
        Dim strDataLimite As String


        'gerar data limite para obter apenas documentos das séries não caducadas, ou seja, todos os dias data fim vazio ou maior/igual á data de hoje
        dataLimite = Date.Now
        ' Year, month and day are zero-padded in that order, so comparing datafim as text gives
        ' the same order as comparing the dates.
        strDataLimite = dataLimite.ToString("yyyy-MM-dd")

        Try

            ' The list is cleared first, so a failed query leaves it empty or partly filled, and
            ' the error is shown below.
            ListaDocumentos.Items.Clear()

            ' A successful fill returns at once; if GetData returns False, control reaches the
            ' next If, which runs only if its own button is checked.
            If rbFaturas.Checked Then
                mySQL = ""

                ' Invoices are rows whose series has ID_TDOCFACTURACAO 4 and no end date or one
                ' not before today, minus any id_factura found in FACTNULA, in ID order.
                mySQL = "select *  from facturas  where  serie in (select serie from seriesfacturacao where ID_TDOCFACTURACAO=4 and (datafim='' or datafim>='" + strDataLimite + "')) and id_factura not in (select id_factura from FACTNULA) order by id_factura"

                If GetData(mySQL, "id_factura", PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity) Then
                    ' Entries are read from index 1 to UBound(myAux), so index 0 is never listed;
                    ' an ID of 15 in series FT with number 3 becomes "15 ->FT/3", the form the
                    ' action buttons parse back.
                    For i = 1 To UBound(myAux)
                        mySQL = ""
                        mySQL = CStr(myAux(i).myID) + " ->" + myAux(i).mySerie + "/" + myAux(i).myNrDoc
                        ListaDocumentos.Items.Add(mySQL)

                    Next
                    Exit Sub
                End If

            End If

            If rbNotaCredito.Checked Then
                mySQL = ""
                ' Credit and debit notes share the ncredito table and the ID_TDOCFACTURACAO 2
                ' series filter; this button takes tipo 1, the debit-note button tipo 2, and rows
                ' with anulada other than 0 are left out.
                mySQL = "select * from ncredito  where  serie in (select serie from seriesfacturacao where ID_TDOCFACTURACAO=2 and (datafim='' or datafim>='" + strDataLimite + "')) and tipo=1 and anulada=0"

                If GetData(mySQL, "id_ncred", PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity) Then
                    For i = 1 To UBound(myAux)
                        mySQL = ""
                        mySQL = CStr(myAux(i).myID) + " ->" + myAux(i).mySerie + "/" + myAux(i).myNrDoc
                        ListaDocumentos.Items.Add(mySQL)
                    Next
                    Exit Sub
                End If
            End If

            If rbNotaDebito.Checked Then
                mySQL = ""
                mySQL = "select * from ncredito  where  serie in (select serie from seriesfacturacao where ID_TDOCFACTURACAO=2 and (datafim='' or datafim>='" + strDataLimite + "')) and tipo=2 and anulada=0"

                ' As the last branch, this one needs no Exit Sub after filling the list.
                If GetData(mySQL, "id_ncred", PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity) Then
                    For i = 1 To UBound(myAux)
                        mySQL = ""
                        mySQL = CStr(myAux(i).myID) + " ->" + myAux(i).mySerie + "/" + myAux(i).myNrDoc
                        ListaDocumentos.Items.Add(mySQL)
                    Next
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    Private Sub BtnFilePDF_Click(sender As Object, e As EventArgs) Handles BtnFilePDF.Click
        Dim myDocType As String
        Dim myDocID As Long

        Dim saph As New ClassSaphetyApi

        Dim myitem As String = ListaDocumentos.GetItemText(ListaDocumentos.SelectedItem)


        ' The item text starts with the ID, e.g. "42 ->A/7" gives 42. Appending " ->" makes sure
        ' the separator is found, so text without it is taken whole. With nothing selected the
        ' text is empty and nothing is sent.
        If myitem = "" Then Exit Sub
        myDocID = Mid(myitem, 1, InStr(myitem & " ->", " ->") - 1)

        ' The user picks the selected document's PDF, as the main window's PDF button does.
        Dim myOpenFileDialog As New OpenFileDialog With {.InitialDirectory = PP.FolderPath & "FACTURAS\", .Filter = "PDF Files (*.pdf)|*.pdf"}
        ' A cancelled dialog leaves the path empty, and the send below still runs with it.
        myFileDocumentPath = If(myOpenFileDialog.ShowDialog() = DialogResult.OK, myOpenFileDialog.FileName, "")

        ' The type letter is F for invoices, C for credit notes, and D whenever neither of those
        ' buttons is checked.
        If rbFaturas.Checked Then
            myDocType = "F"
        ElseIf rbNotaCredito.Checked = True Then
            myDocType = "C"
        Else
            myDocType = "D"
        End If

        ' The document ID, type letter and PDF path go with the connection values and the user and
        ' password boxes to the shared PDF-send method.
        Call ClassSaphetyApi.TrataEnvioPDFSaphety(myDocID, myDocType, myFileDocumentPath, PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity, txtUser.Text, txtPwd.Text)

    End Sub

    Private Sub Form2_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim myDocType As String
        Dim myDocID As Long
        Dim SaphetyOutboundID As String

        Dim saph As New ClassSaphetyApi

        Dim myitem As String = ListaDocumentos.GetItemText(ListaDocumentos.SelectedItem)

        Try

            ' With nothing selected the ID text is empty; converting it to Long throws, and the
            ' Catch below shows the message.
            myDocID = Mid(myitem, 1, InStr(myitem & " ->", " ->") - 1)
            If rbFaturas.Checked Then
                myDocType = "F"
            ElseIf rbNotaCredito.Checked = True Then
                myDocType = "C"
            Else
                myDocType = "D"
            End If

            ' The lookup is for the document's "pdf" entry; an empty result skips the link
            ' request.
            SaphetyOutboundID = GetOutboundIDFromTable(myDocID, myDocType, "pdf", PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

            If SaphetyOutboundID <> "" Then
                Call ClassSaphetyApi.LinkPDFSaphety(SaphetyOutboundID, txtUser.Text, txtPwd.Text)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim myDocType As String
        Dim myDocID As Long
        Dim SaphetyOutboundID As String
        Dim saph As New ClassSaphetyApi
        Dim myitem As String = ListaDocumentos.GetItemText(ListaDocumentos.SelectedItem)

        If myitem = "" Then Exit Sub
        ' Parsing and type choice match the PDF button; unlike the link button, a failure here is
        ' not caught in this method.
        myDocID = Mid(myitem, 1, InStr(myitem & " ->", " ->") - 1)
        If rbFaturas.Checked Then
            myDocType = "F"
        ElseIf rbNotaCredito.Checked = True Then
            myDocType = "C"
        Else
            myDocType = "D"
        End If

        ' An empty outbound ID means no status request is made.
        SaphetyOutboundID = GetOutboundIDFromTable(myDocID, myDocType, "pdf", PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

        If SaphetyOutboundID <> "" Then
            Call ClassSaphetyApi.EstadoDocumentoSaphety(SaphetyOutboundID, txtUser.Text, txtPwd.Text)
        End If


    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim myDocType As String = "F"
        Dim myDocID As Long = 0
        Dim SaphetyOutboundID As String

        ' The ID and type are fixed at 0 and F, so this asks for the status of that "xml" entry
        ' whatever is selected in the list.
        SaphetyOutboundID = GetOutboundIDFromTable(myDocID, myDocType, "xml", PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

        If SaphetyOutboundID <> "" Then
            Call ClassSaphetyApi.EstadoDocumentoSaphety(SaphetyOutboundID, txtUser.Text, txtPwd.Text)
        End If

    End Sub

End Class
