' Handles the buttons of a form that sends a chosen document and then queries it. The form reads
' the document type, myNIFemissor, document ID and credentials from the public fields of
' modEntrada, and the connection values from PP. The XML button loads a file and awaits
' SendFileCIUSPTAsync. The PDF button picks a file from a folder chosen by document type and
' passes it to TrataEnvioPDFSaphety. The status and link buttons map the type to a letter, look up
' an outbound ID and request the status or link when one is found.
Imports System.Security
Imports System.Windows.Forms
Imports Newtonsoft.Json
Imports System.Security.Authentication
Imports System.IO
Imports System.Net.Http.Headers
Imports System.Net.Http
Imports System.Xml

Public Class Form_InterfaceMileVex

    Private Sub CMDExit_Click(sender As Object, e As EventArgs) Handles CMDExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Async Sub so the send can be awaited without freezing the form; because of the Await,
    ''' exceptions thrown during the send reach this Try and its message boxes.
    ''' </summary>
    Private Async Sub BtnFileCIUS_Click(sender As Object, e As EventArgs) Handles BtnFileCIUS.Click
        ' The start folder is built by expanding %USERPROFILE%, so it follows whichever user runs
        ' the program.
        Dim myOpenFileDialog = New OpenFileDialog With {
            .InitialDirectory = Environment.ExpandEnvironmentVariables("%USERPROFILE%\My Documents\Downloads"),
            .Filter = "Xml File(.xml)|*.xml",
            .FilterIndex = 1,
            .RestoreDirectory = True,
            .Multiselect = False
        }
        Dim myDoc As XmlDocument
        Dim myFilePath As String
        Dim myFileName As String

        ' Cancelling the dialog ends the handler without loading or sending anything.
        If myOpenFileDialog.ShowDialog() = DialogResult.OK Then
            myFilePath = myOpenFileDialog.FileName
            myDoc = New XmlDocument With {
                .PreserveWhitespace = True ' Para preservar espaços em branco na formatação
            }
            myFileName = myOpenFileDialog.SafeFileName

            Try
                ' Load parses the whole file before anything is sent, so malformed XML is reported
                ' here and no request is made.
                myDoc.Load(myFilePath)
                Cursor.Current = Cursors.WaitCursor
                Dim obj As New ClassSaphetyApi
                ' The emissor value gets a "PT" prefix, e.g. myNIFemissor "123456789" is sent as
                ' "PT123456789".
                Await obj.SendFileCIUSPTAsync(myDoc, myFileName, myDocumentType, "PT" & myNIFemissor, myUserAuthentication, myPwdAuthentication,
                                         PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity, "Envio CIUS_PT")
                Cursor.Current = Cursors.Default
            Catch ex As Exception
                MessageBox.Show(ex.Message)
                MessageBox.Show("Erro - Envio CIUS_PT: " & vbCrLf & ex.StackTrace)
            End Try
        End If

    End Sub

    Private Sub BtnFilePDF_Click(sender As Object, e As EventArgs) Handles BtnFilePDF.Click

        Dim myOpenFileDialog As OpenFileDialog
        Dim myFilePath As String = ""
        Dim myFileName As String
        Dim myDocTypeSaphety As String
        Dim myFolderFiles As String

        Try

            ' The type picks both the letter and the subfolder, e.g. "credit_note" upper-cases to
            ' CREDIT_NOTE, giving "C" and FolderPath & "FACTURAS\NC\". Any unrecognised type falls
            ' to "D" and ND\. FolderPath must end with a backslash for the joined path to be
            ' valid.
            myFolderFiles = PP.FolderPath & "FACTURAS\"
            If UCase(myDocumentType) = "INVOICE" Then
                myDocTypeSaphety = "F"
                myFolderFiles &= "FT\"
            ElseIf UCase(myDocumentType) = "CREDIT_NOTE" Then
                myDocTypeSaphety = "C"
                myFolderFiles &= "NC\"
            Else
                myDocTypeSaphety = "D"
                myFolderFiles &= "ND\"
            End If

            myOpenFileDialog = New OpenFileDialog With {
                .InitialDirectory = myFolderFiles,
                .Filter = "PDF Files (*.pdf)|*.pdf",
                .FilterIndex = 1,
                .RestoreDirectory = True,
                .Multiselect = False
             }
            If myOpenFileDialog.ShowDialog() = DialogResult.OK Then
                myFilePath = myOpenFileDialog.FileName
            End If

            Cursor.Current = Cursors.WaitCursor

            ' Exit Sub skips the normal reset further down, so the cursor is restored here before
            ' leaving.
            If myIDDocument = 0 Then MessageBox.Show("Selecione um documento a enviar.") : Cursor.Current = Cursors.Default : Exit Sub
            ClassSaphetyApi.TrataEnvioPDFSaphety(myIDDocument, myDocTypeSaphety, myFilePath, PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity, myUserAuthentication, myPwdAuthentication)

            Cursor.Current = Cursors.Default
        Catch ex As Exception
            ' Restoring the cursor in the Catch keeps a failed send from leaving the wait cursor
            ' on screen.
            Cursor.Current = Cursors.Default
            MessageBox.Show(ex.Message)
            MessageBox.Show("Erro - Envio PDF: " & vbCrLf & ex.StackTrace)
        End Try

    End Sub

    Private Sub BtnPdfEstado_Click(sender As Object, e As EventArgs) Handles BtnPdfEstado.Click

        Dim objSaphety = New ClassSaphetyApi
        Dim myDocTypeSaphety As String
        Dim myOutboundID As String
        Dim myResposta As String

        Try
            ' These handlers set the form's Cursor property instead of Cursor.Current, so the wait
            ' cursor stays until it is reset explicitly on both paths.
            Cursor = Cursors.WaitCursor

            ' This comparison is case-insensitive, like the send button. Only INVOICE or
            ' CREDIT_NOTE map to F or C, and anything else becomes "D".
            If UCase(myDocumentType) = "INVOICE" Then
                myDocTypeSaphety = "F"
            ElseIf UCase(myDocumentType) = "CREDIT_NOTE" Then
                myDocTypeSaphety = "C"
            Else
                myDocTypeSaphety = "D"
            End If

            ' The lookup is keyed by document ID, type letter and "pdf". An empty result makes no
            ' request and shows nothing to the user.
            myOutboundID = GetOutboundIDFromTable(myIDDocument, myDocTypeSaphety, "pdf", PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            If myOutboundID <> "" Then
                ClassSaphetyApi.EstadoDocumentoSaphety(myOutboundID, myUserAuthentication, myPwdAuthentication)
            End If

            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            MessageBox.Show(ex.Message)
            MessageBox.Show("Erro - Estado do envio do PDF: " & vbCrLf & ex.StackTrace)
        End Try

    End Sub

    Private Sub BtnPdfLink_Click(sender As Object, e As EventArgs) Handles BtnPdfLink.Click

        Dim objSaphety = New ClassSaphetyApi
        Dim myDocTypeSaphety As String
        Dim myOutboundID As String
        Dim myResposta As String

        Try
            Cursor = Cursors.WaitCursor

            ' Same case-insensitive mapping as the status button, so both look up the same stored
            ' record.
            If UCase(myDocumentType) = "INVOICE" Then
                myDocTypeSaphety = "F"
            ElseIf UCase(myDocumentType) = "CREDIT_NOTE" Then
                myDocTypeSaphety = "C"
            Else
                myDocTypeSaphety = "D"
            End If

            ' Same lookup key as the status button. An empty ID skips the link request without any
            ' message.
            myOutboundID = GetOutboundIDFromTable(myIDDocument, myDocTypeSaphety, "pdf", PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            If myOutboundID <> "" Then
                ClassSaphetyApi.LinkPDFSaphety(myOutboundID, myUserAuthentication, myPwdAuthentication)
            End If

            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            MessageBox.Show(ex.Message)
            MessageBox.Show("Erro - Link do PDF: " & vbCrLf & ex.StackTrace)
        End Try

    End Sub

End Class
