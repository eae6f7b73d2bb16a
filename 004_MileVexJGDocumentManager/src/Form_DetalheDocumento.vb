' Shows the details of one document. The caller passes the document's fields to InitForm, which
' stores them and fills the labels. On Load, the grid is filled using the stored detail id, so
' InitForm must run before the form is shown. Clicking the description label or the file-name
' label opens the document file with its associated program.
Imports MileVex.JGWFLib
Public Class Form_DetalheDocumento

    Private theDOC_ID_DOC As Long
    Private theDOC_ID_DET As Long
    Private theDOC_FULLPATH As String
    Private theDOC_ID_EXECUTANTE As Long
    Private theDOC_EXECUTANTE As String
    Private theDOC_DATA As String
    Private theDOC_DES As String
    Private theDOC_TIPO As String

    Private Sub btnCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelar.Click
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

    Public Sub InitForm(ByVal theID_DOC As Long, ByVal theID_DET As Long, ByVal theFULLPATH As String, ByVal theID_EXECUTANTE As Long, ByVal theEXECUTANTE As String, ByVal theDATA As String, ByVal theDES As String, ByVal theTIPODOC As String)
        Try
            theDOC_ID_DOC = theID_DOC
            theDOC_ID_DET = theID_DET
            theDOC_FULLPATH = theFULLPATH
            theDOC_ID_EXECUTANTE = theID_EXECUTANTE
            theDOC_EXECUTANTE = theEXECUTANTE
            theDOC_DATA = theDATA
            theDOC_DES = theDES
            theDOC_TIPO = theTIPODOC

            ' InStrRev gives the 1-based position of the last backslash, or 0 if there is none.
            ' For "a\b\x.pdf" it returns 4, so Mid from 5 leaves "x.pdf". With no backslash, Mid
            ' starts at 1 and keeps the whole path.
            Dim id As Long = InStrRev(theDOC_FULLPATH, "\")

            labelDescDoc.Text = theDOC_DES
            labelFullPath.Text = Trim$(Mid(theDOC_FULLPATH, CInt(id + 1)))
            labelDataDoc.Text = theDOC_DATA
            labelExecutanteDoc.Text = theDOC_EXECUTANTE
            LabelTipoDocumento.Text = theDOC_TIPO

        Catch ex As Exception

        End Try
    End Sub

    Private Sub labelDescDoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles labelDescDoc.Click
        LaunchDocProcess()
    End Sub

    Private Sub LaunchDocProcess()
        Try
            ' The stored path is appended to the document root from M_Main.PP.Paths.Doc. If the
            ' process cannot start, for example because the file is missing, the message is shown
            ' in a warning box.
            Process.Start(M_Main.PP.Paths.Doc & theDOC_FULLPATH, "")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Sub Form_DetalheDocumento_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        RefreshGrid()
    End Sub

    Private Sub RefreshGrid()
        ' Fill Grid with data.
        LoadGridDocument(Me.DataGridViewDocument, theDOC_ID_DET)
    End Sub

    Private Sub labelFullPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles labelFullPath.Click
        LaunchDocProcess()
    End Sub
End Class
