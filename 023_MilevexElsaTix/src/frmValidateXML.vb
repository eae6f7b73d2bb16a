' Splash form class, which declares no fields or methods of its own here.
Imports System.Xml
Imports System.Xml.Schema

Public Class frmValidateXML
    ''' <summary>
    ''' Log of validation messages, built only by appending; after a reset it starts with a line
    ''' break because every append prefixes vbCrLf.
    ''' </summary>
    Public AuxStrXMLvsXSDValidation As String
    ''' <summary>
    ''' Number of entries appended to the log: one per validation event or caught exception.
    ''' </summary>
    Public AuxCtrXMLvsXSDValidation As Long

    Private Sub butGetXSD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butGetXSD.Click

        Try

            Me.OpenFileDialog1.DefaultExt = ".xsd"
            ' Clearing FileName first means a cancelled dialog writes an empty path to the text
            ' box, which the validate button then rejects.
            Me.OpenFileDialog1.FileName = ""
            Me.OpenFileDialog1.Filter = "(*.xsd)|*.xsd"
            Me.OpenFileDialog1.ShowDialog()
            Me.txtXsdFile.Text = Me.OpenFileDialog1.FileName

        Catch excep As Exception
            MsgBox("Erro (butGetXSD_Click) : " & excep.ToString, MsgBoxStyle.Critical, "Atenção")
        End Try

    End Sub

    Private Sub butGetXML_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butGetXML.Click

        Try

            Me.OpenFileDialog1.DefaultExt = ".xml"
            Me.OpenFileDialog1.FileName = ""
            Me.OpenFileDialog1.Filter = "(*.xml)|*.xml"
            Me.OpenFileDialog1.ShowDialog()
            Me.txtXmlFile.Text = Me.OpenFileDialog1.FileName

        Catch excep As Exception
            MsgBox("Erro (butGetXML_Click) : " & excep.ToString, MsgBoxStyle.Critical, "Atenção")
        End Try

    End Sub
    Private Sub ValidateIt(ByVal xmlf As String, ByVal xsdf As String)

        Dim tr As XmlTextReader = New XmlTextReader(xmlf)

        Dim vr As XmlValidatingReader = New XmlValidatingReader(tr)
        Dim xsc As XmlSchemaCollection = New XmlSchemaCollection()
        Dim xdoc As XmlDocument = New XmlDocument()

        Try

            vr.ValidationType = ValidationType.Schema
            ' The reader keeps its default resolver: under Mono a validating reader whose
            ' XmlResolver is Nothing never reads the schema's included schema.
            AddHandler vr.ValidationEventHandler, New ValidationEventHandler(AddressOf ValidationHandler)


            ' The chosen XSD is added under this namespace URI, and a failure to read or compile
            ' it is caught below and counted as one error.
            xsc.Add("http://www.tribunaisnet.mj.pt/xml/schemas/dgaj/injun/1.5/Injun.xsd", xsdf)
            vr.Schemas.Add(xsc)

            ' Loading reads the whole file through the validating reader; schema errors go to
            ' ValidationHandler without stopping the read, while malformed XML throws and ends the
            ' load there.
            xdoc.Load(vr)

        Catch excep As Exception
            MsgBox("Erro (ValidateIt) : " & excep.ToString, MsgBoxStyle.Critical, "Atenção")
            AuxStrXMLvsXSDValidation = AuxStrXMLvsXSDValidation & vbCrLf & excep.Message
            AuxCtrXMLvsXSDValidation = AuxCtrXMLvsXSDValidation + 1
        Finally
            ' Closing in Finally releases the XML file even when the load fails.
            vr.Close()
            tr.Close()
            'REMOVER A MEMORIA ALOCADA
            tr = Nothing
            vr = Nothing
            xsc = Nothing
            xdoc = Nothing
        End Try

    End Sub
    Private Sub ValidationHandler(ByVal sender As Object, ByVal e As ValidationEventArgs)
        Try

            ' Severity is written as its integer value, where 0 is an error and 1 a warning.
            AuxStrXMLvsXSDValidation = AuxStrXMLvsXSDValidation & vbCrLf & e.Message & " - Severity (" & CInt(e.Severity) & ") - LineNumber (" & e.Exception.LineNumber & ") - LinePosition (" & e.Exception.LinePosition & ")"
            AuxCtrXMLvsXSDValidation = AuxCtrXMLvsXSDValidation + 1
        Catch excep As Exception
            MsgBox("Erro (ValidationHandler) : " & excep.ToString, MsgBoxStyle.Critical, "Atenção")
        End Try
    End Sub

    Private Sub butGoValidate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butGoValidate.Click
        Try
            ' Dir returns an empty string when nothing matches, so both paths must be non-empty
            ' and name existing files.
            If Dir(Me.txtXsdFile.Text, FileAttribute.Archive) <> "" And Dir(Me.txtXmlFile.Text, FileAttribute.Archive) <> "" And Me.txtXsdFile.Text <> "" And Me.txtXmlFile.Text <> "" Then



                ' Reset here because ValidateIt and ValidationHandler only append to these fields.
                AuxStrXMLvsXSDValidation = ""
                AuxCtrXMLvsXSDValidation = 0

                ValidateIt(Me.txtXmlFile.Text, Me.txtXsdFile.Text)

                ' The count mixes schema events with any exception caught in ValidateIt.
                MsgBox(AuxCtrXMLvsXSDValidation & " Erro(s) de Validação detectados!", MsgBoxStyle.Information, "Atenção")
                If AuxStrXMLvsXSDValidation <> "" Then
                    MsgBox(AuxStrXMLvsXSDValidation)
                End If

            Else
                MsgBox("Um dos ficheiros selecionados não foi detectado!", MsgBoxStyle.Exclamation, "Atenção")
            End If



        Catch excep As Exception
            MsgBox("Erro (butGoValidate_Click) : " & excep.ToString, MsgBoxStyle.Critical, "Atenção")
        End Try
    End Sub
End Class
