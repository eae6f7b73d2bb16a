''' <summary>
''' Provides node helpers that put every element and attribute in the inj-prefixed namespace and
''' skip blank optional values, plus the save step and a two-phase handling of characters with codes
''' of 2048 and above. While nodes are built, such characters are replaced by JG-delimited markers,
''' each recorded once in a shared list. After the file is saved, Go_ReplaceTags rewrites each
''' marker as a numeric character reference and empties the list. injNamespace must be set before
''' any helper runs.
''' </summary>
Module M_Export2XML_Generic

    Private Structure sListaTags2Replace
        Dim Cod As Integer
        Dim Tag As String
    End Structure

    ''' <summary>
    ''' Indexed from 1 with slot 0 unused; it is Nothing until the first marker is recorded and
    ''' again after Erase, and it persists across calls until Go_ReplaceTags empties it.
    ''' </summary>
    Private ListaTags2Replace() As sListaTags2Replace

    Public injNamespace As String

    ''' <summary>
    ''' The swap is done on the saved text because XmlDocument would escape an ampersand placed in
    ''' InnerText. Returns True also when the file does not exist, and False only on an exception.
    ''' </summary>
    Public Function Go_ReplaceTags(FilePath As String) As Boolean

        Try
            Go_ReplaceTags = False
            If System.IO.File.Exists(FilePath) Then

                Dim strFileContents As String = System.IO.File.ReadAllText(FilePath, System.Text.Encoding.GetEncoding("ISO-8859-1"))

                Dim Ix As Long
                ' The If avoids calling UBound on a list that was never filled.
                For Ix = 1 To If(ListaTags2Replace Is Nothing, 0, UBound(ListaTags2Replace))
                    strFileContents = Replace(strFileContents, ListaTags2Replace(Ix).Tag, "&#" & ListaTags2Replace(Ix).Cod & ";")
                Next Ix

                Erase ListaTags2Replace

                System.IO.File.WriteAllText(FilePath, strFileContents, System.Text.Encoding.GetEncoding("ISO-8859-1"))


            End If
            Go_ReplaceTags = True
        Catch ex As Exception
            Call ProcessError("Go_ReplaceTags", ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Characters with codes below 2048 are copied unchanged. Any higher code becomes a marker such
    ''' as JG8364JG, later turned into &amp;#8364;, and that marker is added to the list only if it
    ''' is not already there.
    ''' </summary>
    Private Function Tag_ISO_8859_1(sStr As String) As String

        Tag_ISO_8859_1 = ""

        Try

            Dim Ix As Long, AuxX As Long
            Dim Cod As Integer

            Dim strReturn As String = ""
            Dim AuxAdd2List As Boolean

            For Ix = 1 To Len(sStr)
                Cod = AscW(Mid(sStr, Ix, 1))
                If Cod < 128 Then
                    strReturn &= Mid(sStr, Ix, 1)
                ElseIf Cod > 127 And Cod < 2048 Then
                    strReturn &= Mid(sStr, Ix, 1)
                Else
                    strReturn &= "JG" & Cod & "JG"
                    AuxAdd2List = True
                    If ListaTags2Replace IsNot Nothing Then
                        For AuxX = 1 To UBound(ListaTags2Replace)
                            If ListaTags2Replace(AuxX).Tag = "JG" & Cod & "JG" Then
                                AuxAdd2List = False
                                Exit For
                            End If
                        Next AuxX
                    Else
                        AuxAdd2List = True
                    End If
                    If AuxAdd2List Then
                        Dim AuxLenList As Long
                        If ListaTags2Replace Is Nothing Then
                            AuxLenList = 1
                        Else
                            AuxLenList = UBound(ListaTags2Replace) + 1
                        End If
                        ' Grows the list by one while keeping earlier markers; the first growth
                        ' creates indices 0 and 1.
                        ReDim Preserve ListaTags2Replace(AuxLenList)
                        ListaTags2Replace(AuxLenList).Tag = "JG" & Cod & "JG"
                        ListaTags2Replace(AuxLenList).Cod = Cod
                    End If
                End If
            Next Ix

            Tag_ISO_8859_1 = strReturn

        Catch ex As Exception
            Call ProcessError("Tag_ISO_8859_1", ex.ToString)
        End Try
    End Function

    Public Function Add_XmlAttribute(DocXml As System.Xml.XmlDocument, ByRef ParentXmlElement As System.Xml.XmlElement, AttributeName As String, _
                                 AttributeData As String, MandatoryField As Boolean) As System.Xml.XmlAttribute
        Try

            Add_XmlAttribute = Nothing

            ' Mandatory attributes are always added, left empty when blank, while blank optional
            ' ones are skipped; Trim only tests for blankness, so the stored text keeps its
            ' spaces. Returns Nothing when skipped or on error.
            If AttributeName <> "" AndAlso (MandatoryField Or Trim(AttributeData) <> "") Then

                Dim XMLAttribute As System.Xml.XmlAttribute = DocXml.CreateAttribute("inj", AttributeName, injNamespace)


                If Trim(AttributeData) <> "" Then

                    XMLAttribute.InnerText = Tag_ISO_8859_1(AttributeData)
                End If

                ParentXmlElement.Attributes.Append(XMLAttribute)

                Add_XmlAttribute = XMLAttribute
            End If

        Catch ex As Exception
            Call ProcessError("Add_XmlAttribute", ex.ToString)
            Add_XmlAttribute = Nothing
        End Try
    End Function

    Public Function Add_XmlElement(DocXml As System.Xml.XmlDocument, ByRef ParentXmlElement As System.Xml.XmlElement, ElementName As String, _
                                 ElementData As String, MandatoryField As Boolean) As System.Xml.XmlElement
        Try

            Add_XmlElement = Nothing

            ' Applies the same rule as Add_XmlAttribute; callers that add children rely on
            ' mandatory elements always being created.
            If ElementName <> "" AndAlso (MandatoryField Or Trim(ElementData) <> "") Then

                Dim XMLElement As System.Xml.XmlElement = DocXml.CreateElement("inj", ElementName, injNamespace)
                If Trim(ElementData) <> "" Then
                    XMLElement.InnerText = Tag_ISO_8859_1(ElementData)
                End If

                ParentXmlElement.AppendChild(XMLElement)

                Add_XmlElement = XMLElement

            End If

        Catch ex As Exception
            Call ProcessError("Add_XmlElement", ex.ToString)
            Add_XmlElement = Nothing
        End Try
    End Function

    ''' <summary>
    ''' FilePath and FileName are joined directly, so FilePath needs a trailing separator, and Save
    ''' writes using the encoding named in the declaration. Returns an empty string on error.
    ''' </summary>
    Public Function Write_XmlFile(DocXml As System.Xml.XmlDocument, FilePath As String, FileName As String) As String
        Try

            Write_XmlFile = ""

            If Not System.IO.Directory.Exists(FilePath) Then
                System.IO.Directory.CreateDirectory(FilePath)
            End If

            Dim FullPath As String = FilePath & FileName

            DocXml.Save(FullPath)

            Write_XmlFile = FullPath

        Catch ex As Exception
            Call ProcessError("Write_XmlFile", ex.ToString)
        Finally
            DocXml = Nothing
        End Try
    End Function

End Module
