' Builds a catalogue of Word document tags from an XML template and SQL Server lookup tables, then
' scans stored Word documents to see which of those tags they contain. Get_WordReferenceTags fills
' the module-level WordReferenceTags array one entity section at a time: fixed sections copy each
' ALIAS child's name and text, while the others either repeat every alias once per database row or
' append a "[NOMETIPO]" placeholder. Get_BasicStringFrom, through Replace_CaracteresAcentuados,
' turns a database description into the uppercase letter-and-digit suffix used in those tags.
' Go_WordTagsDBCollector_Learner needs Fill_ProgramProperties to load PP first; it then gathers
' document ids, copies the catalogue into ListaTags2Replce and hands that list to ClsWordTags for
' each file. Each routine logs exceptions through WriteLog and does not rethrow them.
Imports Util.WordTags.ClsWordTags
Imports System.Data.SqlClient
Imports Milevex.WordTagsReplacerDBCollectorGeneric
Imports Util.WordTags
Imports System.Xml
Module M_WordReferenceTags


    ''' <summary>
    ''' Tag catalogue rebuilt from scratch by every Get_WordReferenceTags call. Slot 0 is always
    ''' left empty and entries start at index 1, so loops over it run from 1 to UBound.
    ''' </summary>
    Public WordReferenceTags() As sWordReferenceTags
    Public WordUserDefinedTags() As String
    ''' <summary>
    ''' Uses the same 1-based layout as WordReferenceTags. Go_WordTagsDBCollector_Learner fills it,
    ''' assigns it to ClsWordTags.ListaInfo2Replace and reads the Found flags back after each
    ''' document.
    ''' </summary>
    Public ListaTags2Replce() As ClsWordTags.tListaTags2Replace

    ''' <summary>
    ''' Only FilePath is written in this module. It holds PP.DocPath joined to the document's stored
    ''' FULLPATH for the document being processed.
    ''' </summary>
    Public DBInfo As sDBInfo
    Public Structure sDBInfo
        Dim FilePath As String
        Dim IdPasPro As String
        Dim IdDet As String
    End Structure


    ''' <summary>
    ''' One catalogue row. Entidade is the XML section name, such as "CLIENTES". Tag is the alias
    ''' element name, possibly with a suffix. Descricao is the alias text, possibly followed by a
    ''' database description in parentheses.
    ''' </summary>
    Public Structure sWordReferenceTags
        Dim Entidade As String
        Dim Tag As String
        Dim Descricao As String

    End Structure

    ''' <summary>
    ''' FullFill True expands the last six sections with one entry per database row. False gives one
    ''' placeholder entry per alias. The tag data goes into WordReferenceTags. The returned string
    ''' is only the tab-separated header held in DBStr, and it is "" when the template file is
    ''' missing or an exception occurs before the end.
    ''' </summary>
    Public Function Get_WordReferenceTags(ByVal FullFill As Boolean) As String

        Dim lPosition As Long
        Dim Result As String
        Dim xmlDoc As Xml.XmlDocument
        Dim Rows As Long
        Dim i As Long
        Dim EntAstr As String
        Dim DBStr As String
        Dim SQLCase As String
        Dim Dr As SqlDataReader

        Get_WordReferenceTags = ""
        Dim lconnectionstring As New cSQL


        Result = ""
        xmlDoc = New Xml.XmlDocument

        Try

            lPosition = 0
            ' Resets the array to a single empty slot 0. Because lPosition is incremented before
            ' each write, the first tag lands at index 1. For example, three ESCRITORIO aliases
            ' fill indexes 1 to 3, and CLIENTES then starts at 4.
            ReDim WordReferenceTags(lPosition)

            ' Dir returns "" when the template file is absent. The whole body is then skipped, the
            ' function returns "", and WordReferenceTags keeps only its empty slot 0.
            If Dir(PP.XMLPath & PP.XMLModelo, FileAttribute.ReadOnly Or FileAttribute.Archive) <> "" Then
                xmlDoc.Load(PP.XMLPath & PP.XMLModelo)

                DBStr = ""
                ' Header row for a tab-separated listing of the three catalogue columns, ending in
                ' a CR/LF pair.
                DBStr = "ENTIDADE" & vbTab & "TAG" & vbTab & "DESCRIÇÃO" & vbCrLf

                '-------------------------------------------------------------------------------------------------------
                EntAstr = "ESCRITORIO"

                ' Count - 1 makes the For loop inclusive, so an ALIAS node with no children gives
                ' Rows = -1 and adds nothing. If the ALIAS path is absent, SelectSingleNode
                ' returns Nothing. The resulting exception jumps to the Catch, and later sections
                ' are not added.
                Rows = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Count - 1

                For i = 0 To Rows
                    lPosition = lPosition + 1
                    ' The array grows by one slot per tag, and ReDim Preserve keeps the entries
                    ' already written.
                    ReDim Preserve WordReferenceTags(lPosition)
                    WordReferenceTags(lPosition).Entidade = EntAstr
                    ' The alias element's name becomes the tag and its inner text the description.
                    ' For example, a child element NOME with the text "Nome" gives Tag "NOME" and
                    ' Descricao "Nome".
                    WordReferenceTags(lPosition).Tag = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Item(i).Name
                    WordReferenceTags(lPosition).Descricao = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Item(i).InnerText
                Next

                '-------------------------------------------------------------------------------------------------------
                EntAstr = "CLIENTES"
                Rows = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Count - 1

                For i = 0 To Rows
                    lPosition = lPosition + 1
                    ReDim Preserve WordReferenceTags(lPosition)
                    WordReferenceTags(lPosition).Entidade = EntAstr
                    WordReferenceTags(lPosition).Tag = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Item(i).Name
                    WordReferenceTags(lPosition).Descricao = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Item(i).InnerText
                Next

                '-------------------------------------------------------------------------------------------------------
                EntAstr = "PARTES_CONTRARIAS"
                Rows = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Count - 1

                For i = 0 To Rows
                    lPosition = lPosition + 1
                    ReDim Preserve WordReferenceTags(lPosition)
                    WordReferenceTags(lPosition).Entidade = EntAstr
                    WordReferenceTags(lPosition).Tag = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Item(i).Name
                    WordReferenceTags(lPosition).Descricao = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Item(i).InnerText
                Next

                '-------------------------------------------------------------------------------------------------------
                EntAstr = "PASTAS"
                Rows = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Count - 1

                For i = 0 To Rows
                    lPosition = lPosition + 1
                    ReDim Preserve WordReferenceTags(lPosition)
                    WordReferenceTags(lPosition).Entidade = EntAstr
                    WordReferenceTags(lPosition).Tag = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Item(i).Name
                    WordReferenceTags(lPosition).Descricao = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Item(i).InnerText
                Next

                '-------------------------------------------------------------------------------------------------------
                EntAstr = "PROCESSOS"
                ' Sections are appended in a fixed order, so each entry's index depends on how
                ' many aliases every earlier section contributed.
                Rows = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Count - 1

                For i = 0 To Rows
                    lPosition = lPosition + 1
                    ReDim Preserve WordReferenceTags(lPosition)
                    WordReferenceTags(lPosition).Entidade = EntAstr
                    WordReferenceTags(lPosition).Tag = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Item(i).Name
                    WordReferenceTags(lPosition).Descricao = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Item(i).InnerText
                Next

                '-------------------------------------------------------------------------------------------------------
                EntAstr = "INTERVENIENTES_PASTAS"
                ' From here on each section has two modes. FullFill queries the database for the
                ' list of values to expand, while the Else branch writes one placeholder entry per
                ' alias.
                If FullFill Then

                    ' The connection is set up again for each database-driven section, because
                    ' each section closes its connection after reading.
                    Call lconnectionstring.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.INTEGRATEDSECURITY)

                    SQLCase = "SELECT DES FROM T_INTER"
                    Dr = lconnectionstring.JExecuteSQL(SQLCase, True, False)

                    ' A non-zero ErrorNumber means the query failed. The section then adds no
                    ' entries, and processing moves on to the next section.
                    If lconnectionstring.ErrorNumber = 0 Then
                        If Dr.HasRows Then

                            ' Every database row repeats every alias, so the section adds rows ×
                            ' aliases entries. For example, 2 rows ("Autor", "Réu") and 2 aliases
                            ' (NOME, MORADA) give NOMEAUTOR, MORADAAUTOR, NOMEREU and MORADAREU.
                            While Dr.Read

                                ' Recomputed for each row, but the value is the same every time
                                ' because the XML does not change inside the loop.
                                Rows = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Count - 1

                                For i = 0 To Rows
                                    lPosition = lPosition + 1
                                    ReDim Preserve WordReferenceTags(lPosition)
                                    WordReferenceTags(lPosition).Entidade = EntAstr
                                    ' The suffix is the trimmed DES value reduced by
                                    ' Get_BasicStringFrom. For example, "Réu" becomes "REU", so
                                    ' alias NOME yields tag "NOMEREU".
                                    WordReferenceTags(lPosition).Tag = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Item(i).Name & Get_BasicStringFrom(Trim(Dr("DES")))
                                    ' The description keeps the original trimmed DES text, accents
                                    ' included, in parentheses, such as "Nome (Réu)".
                                    WordReferenceTags(lPosition).Descricao = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Item(i).InnerText & " (" & Trim(Dr("DES")) & ")"
                                Next

                            End While

                            ' Closes the connection opened for this section once all of its rows
                            ' have been read.
                            lconnectionstring.SqlCloseConnection()
                        End If
                    End If

                Else
                    ' Without database access, each alias gets the literal "[NOMETIPO]" suffix in
                    ' place of a per-row value. For example, NOME becomes "NOME[NOMETIPO]" and the
                    ' description stays the plain alias text.
                    Rows = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Count - 1

                    For i = 0 To Rows
                        lPosition = lPosition + 1
                        ReDim Preserve WordReferenceTags(lPosition)
                        WordReferenceTags(lPosition).Entidade = EntAstr
                        WordReferenceTags(lPosition).Tag = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Item(i).Name & "[NOMETIPO]"
                        WordReferenceTags(lPosition).Descricao = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Item(i).InnerText
                    Next
                End If

                '-------------------------------------------------------------------------------------------------------
                EntAstr = "INTERVENIENTES_PROCESSOS"
                ' Reads the same T_INTER list as INTERVENIENTES_PASTAS, but expands it against
                ' this section's own XML aliases.
                If FullFill Then

                    Call lconnectionstring.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.INTEGRATEDSECURITY)

                    SQLCase = "SELECT DES FROM T_INTER"
                    Dr = lconnectionstring.JExecuteSQL(SQLCase, True, False)

                    If lconnectionstring.ErrorNumber = 0 Then
                        If Dr.HasRows Then

                            While Dr.Read

                                Rows = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Count - 1

                                For i = 0 To Rows
                                    lPosition = lPosition + 1
                                    ReDim Preserve WordReferenceTags(lPosition)
                                    WordReferenceTags(lPosition).Entidade = EntAstr
                                    WordReferenceTags(lPosition).Tag = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Item(i).Name & Get_BasicStringFrom(Trim(Dr("DES")))
                                    WordReferenceTags(lPosition).Descricao = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Item(i).InnerText & " (" & Trim(Dr("DES")) & ")"
                                Next

                            End While

                            lconnectionstring.SqlCloseConnection()
                        End If
                    End If

                Else
                    Rows = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Count - 1

                    For i = 0 To Rows
                        lPosition = lPosition + 1
                        ReDim Preserve WordReferenceTags(lPosition)
                        WordReferenceTags(lPosition).Entidade = EntAstr
                        WordReferenceTags(lPosition).Tag = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Item(i).Name & "[NOMETIPO]"
                        WordReferenceTags(lPosition).Descricao = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Item(i).InnerText
                    Next
                End If


                '-------------------------------------------------------------------------------------------------------
                EntAstr = "CAMPOSPERSONALIZADOS_PASTAS"
                If FullFill Then

                    Call lconnectionstring.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.INTEGRATEDSECURITY)

                    ' NOME is aliased as DES so the shared Dr("DES") reads below work unchanged.
                    ' ISPASTA = 1 selects the rows for the PASTAS section.
                    SQLCase = "SELECT NOME as DES FROM CAMPOSTIPO WHERE ISPASTA = 1"
                    Dr = lconnectionstring.JExecuteSQL(SQLCase, True, False)

                    If lconnectionstring.ErrorNumber = 0 Then
                        If Dr.HasRows Then

                            While Dr.Read

                                Rows = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Count - 1

                                For i = 0 To Rows
                                    lPosition = lPosition + 1
                                    ReDim Preserve WordReferenceTags(lPosition)
                                    WordReferenceTags(lPosition).Entidade = EntAstr
                                    WordReferenceTags(lPosition).Tag = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Item(i).Name & Get_BasicStringFrom(Trim(Dr("DES")))
                                    WordReferenceTags(lPosition).Descricao = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Item(i).InnerText & " (" & Trim(Dr("DES")) & ")"
                                Next


                            End While

                            lconnectionstring.SqlCloseConnection()
                        End If
                    End If

                Else
                    Rows = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Count - 1

                    For i = 0 To Rows
                        lPosition = lPosition + 1
                        ReDim Preserve WordReferenceTags(lPosition)
                        WordReferenceTags(lPosition).Entidade = EntAstr
                        WordReferenceTags(lPosition).Tag = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Item(i).Name & "[NOMETIPO]"
                        WordReferenceTags(lPosition).Descricao = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Item(i).InnerText
                    Next
                End If

                '-------------------------------------------------------------------------------------------------------
                EntAstr = "CAMPOSPERSONALIZADOS_PROCESSOS"
                If FullFill Then

                    Call lconnectionstring.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.INTEGRATEDSECURITY)

                    ' Same table as the PASTAS variant, filtered with ISPASTA = 0 for this
                    ' section.
                    SQLCase = "SELECT NOME as DES FROM CAMPOSTIPO WHERE ISPASTA = 0"
                    Dr = lconnectionstring.JExecuteSQL(SQLCase, True, False)

                    If lconnectionstring.ErrorNumber = 0 Then
                        If Dr.HasRows Then

                            While Dr.Read

                                Rows = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Count - 1

                                For i = 0 To Rows
                                    lPosition = lPosition + 1
                                    ReDim Preserve WordReferenceTags(lPosition)
                                    WordReferenceTags(lPosition).Entidade = EntAstr
                                    WordReferenceTags(lPosition).Tag = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Item(i).Name & Get_BasicStringFrom(Trim(Dr("DES")))
                                    WordReferenceTags(lPosition).Descricao = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Item(i).InnerText & " (" & Trim(Dr("DES")) & ")"
                                Next


                            End While

                            lconnectionstring.SqlCloseConnection()
                        End If
                    End If

                Else
                    Rows = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Count - 1

                    For i = 0 To Rows
                        lPosition = lPosition + 1
                        ReDim Preserve WordReferenceTags(lPosition)
                        WordReferenceTags(lPosition).Entidade = EntAstr
                        WordReferenceTags(lPosition).Tag = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Item(i).Name & "[NOMETIPO]"
                        WordReferenceTags(lPosition).Descricao = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Item(i).InnerText
                    Next
                End If

                '-------------------------------------------------------------------------------------------------------
                EntAstr = "CAMPOSDINAMICOS_PASTAS"
                If FullFill Then

                    Call lconnectionstring.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.INTEGRATEDSECURITY)

                    ' Values for this section come from TIPOS_PAS. The next section reads the same
                    ' column from TIPOS_PRO.
                    SQLCase = "SELECT DES FROM TIPOS_PAS"
                    Dr = lconnectionstring.JExecuteSQL(SQLCase, True, False)

                    If lconnectionstring.ErrorNumber = 0 Then
                        If Dr.HasRows Then

                            While Dr.Read

                                Rows = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Count - 1

                                For i = 0 To Rows
                                    lPosition = lPosition + 1
                                    ReDim Preserve WordReferenceTags(lPosition)
                                    WordReferenceTags(lPosition).Entidade = EntAstr
                                    WordReferenceTags(lPosition).Tag = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Item(i).Name & Get_BasicStringFrom(Trim(Dr("DES")))
                                    WordReferenceTags(lPosition).Descricao = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Item(i).InnerText & " (" & Trim(Dr("DES")) & ")"
                                Next

                            End While

                            lconnectionstring.SqlCloseConnection()
                        End If
                    End If

                Else

                    Rows = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Count - 1

                    For i = 0 To Rows
                        lPosition = lPosition + 1
                        ReDim Preserve WordReferenceTags(lPosition)
                        WordReferenceTags(lPosition).Entidade = EntAstr
                        WordReferenceTags(lPosition).Tag = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Item(i).Name & "[NOMETIPO]"
                        WordReferenceTags(lPosition).Descricao = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Item(i).InnerText
                    Next
                End If
                '-------------------------------------------------------------------------------------------------------
                EntAstr = "CAMPOSDINAMICOS_PROCESSOS"
                If FullFill Then

                    Call lconnectionstring.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.INTEGRATEDSECURITY)

                    SQLCase = "SELECT DES FROM TIPOS_PRO"
                    Dr = lconnectionstring.JExecuteSQL(SQLCase, True, False)

                    If lconnectionstring.ErrorNumber = 0 Then
                        If Dr.HasRows Then

                            While Dr.Read

                                Rows = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Count - 1

                                For i = 0 To Rows
                                    lPosition = lPosition + 1
                                    ReDim Preserve WordReferenceTags(lPosition)
                                    WordReferenceTags(lPosition).Entidade = EntAstr
                                    WordReferenceTags(lPosition).Tag = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Item(i).Name & Get_BasicStringFrom(Trim(Dr("DES")))
                                    WordReferenceTags(lPosition).Descricao = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Item(i).InnerText & " (" & Trim(Dr("DES")) & ")"
                                Next

                            End While

                            lconnectionstring.SqlCloseConnection()
                        End If
                    End If

                Else
                    Rows = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Count - 1

                    For i = 0 To Rows
                        lPosition = lPosition + 1
                        ReDim Preserve WordReferenceTags(lPosition)
                        WordReferenceTags(lPosition).Entidade = EntAstr
                        WordReferenceTags(lPosition).Tag = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Item(i).Name & "[NOMETIPO]"
                        WordReferenceTags(lPosition).Descricao = xmlDoc.SelectSingleNode("WORDTAGS/SQL/" & EntAstr & "/ALIAS").ChildNodes.Item(i).InnerText
                    Next
                End If


                ' The return value is set only when every section has finished, so an exception
                ' earlier leaves the function returning "".
                Result = DBStr

                Get_WordReferenceTags = Result
            End If

        Catch ex As Exception
            ' After an exception, WordReferenceTags keeps every entry written before the failure,
            ' and later sections are missing.
            WriteLog("", ex.ToString(), 1, True)
        Finally
            lconnectionstring = Nothing
            If Not xmlDoc Is Nothing Then
                xmlDoc = Nothing
            End If
        End Try


    End Function

    ''' <summary>
    ''' Folds accented letters to plain ones, then keeps only ASCII letters and digits, uppercased.
    ''' For example, "Data de Início" becomes "Data de Inicio" and then "DATADEINICIO". Spaces,
    ''' punctuation and unmapped characters are dropped, and an empty input gives "". On an
    ''' exception, the characters gathered so far are returned.
    ''' </summary>
    Public Function Get_BasicStringFrom(ByVal OrigString As String) As String
        Dim Result As String
        Dim i As Long

        Result = ""
        Try

            OrigString = Replace_CaracteresAcentuados(OrigString)

            For i = 1 To OrigString.Length
                ' The three code ranges are A–Z (65–90), a–z (97–122) and 0–9 (48–57). In VB, And
                ' binds tighter than Or, so the test groups as three range checks joined by Or.
                If Asc(Mid(OrigString, i, 1)) >= 65 And Asc(Mid(OrigString, i, 1)) <= 90 _
                    Or Asc(Mid(OrigString, i, 1)) >= 97 And Asc(Mid(OrigString, i, 1)) <= 122 _
                    Or Asc(Mid(OrigString, i, 1)) >= 48 And Asc(Mid(OrigString, i, 1)) <= 57 Then
                    ' Lowercase letters are uppercased, so "Reu" and "REU" produce the same
                    ' suffix.
                    Result = Result & UCase(Mid(OrigString, i, 1))
                End If
            Next

        Catch ex As Exception
            WriteLog("", ex.ToString(), 1, True)
        Finally
        End Try

        Get_BasicStringFrom = Result
    End Function

    ''' <summary>
    ''' Looks only at characters whose Asc code is outside printable ASCII (32–126). Codes listed in
    ''' the Select Case map to a base letter, with uppercase letters in the 192–221 block and
    ''' lowercase in the 224–255 block. Every other code is left as it is.
    ''' </summary>
    Public Function Replace_CaracteresAcentuados(ByVal Str As String) As String

        'Troca os caracteres extendidos por carateres normais
        Dim SingleChar As Integer
        Dim ASCString As String
        Dim i As Long
        Dim Replaced As Boolean

        ' The result starts as the input and is rewritten in place, so an exception returns
        ' whatever replacements were already applied. An empty or Nothing input skips the loop
        ' because Len gives 0.
        Replace_CaracteresAcentuados = Str

        Try

            For i = 1 To Len(Str)
                ASCString = ""
                SingleChar = Asc(Mid(Str, i, 1))
                ' Characters in the printable ASCII range are never replaced, which keeps plain
                ' letters, digits and spaces unchanged.
                If SingleChar < 32 Or SingleChar > 126 Then
                    Replaced = True
                    Select Case SingleChar
                        Case 192 To 198
                            ASCString = "A"
                        Case 199
                            ASCString = "C"
                        Case 200 To 203
                            ASCString = "E"
                        Case 204 To 207
                            ASCString = "I"
                        Case 209
                            ASCString = "N"
                        Case 210 To 214
                            ASCString = "O"
                        Case 217 To 220
                            ASCString = "U"
                        Case 221
                            ASCString = "Y"
                        Case 224 To 230
                            ASCString = "a"
                        Case 231
                            ASCString = "c"
                        Case 232 To 235
                            ASCString = "e"
                        Case 236 To 239
                            ASCString = "i"
                        Case 241
                            ASCString = "n"
                        Case 242 To 246
                            ASCString = "o"
                        Case 249 To 252
                            ASCString = "u"
                        Case 253, 255
                            ASCString = "y"
                        Case Else
                            Replaced = False
                    End Select
                    If Replaced Then
                        ' Replace changes every occurrence of the character in the whole string,
                        ' so a repeated accented letter is handled on its first hit, and later
                        ' hits find nothing left to change. For example, "Ação" becomes "Acao".
                        Replace_CaracteresAcentuados = Replace(Replace_CaracteresAcentuados, Chr(SingleChar), ASCString)
                    End If
                End If

            Next i
        Catch ex As Exception
            WriteLog("", ex.ToString(), 1, True)
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Returns -1 when Fill_ProgramProperties fails or no document is processed. Otherwise it
    ''' returns the result of the last ClsWordTags.Go_WordTags call. ProgObj is late-bound, and only
    ''' its text property is set, to show progress.
    ''' </summary>
    Public Function Go_WordTagsDBCollector_Learner(ByRef ProgObj As Object) As Integer

        Dim WordTagsObj As New ClsWordTags

        Try
            Go_WordTagsDBCollector_Learner = -1
            Dim DocFilePath As String
            Dim FileExtension As String
            Dim ListaTags() As ClsWordTags.tListaTags2Replace
            Dim ListaDocs() As Integer
            Dim FoundDocs As Integer

            Dim lconnection As New cSQL
            Dim SQLCase As String
            Dim dr As SqlDataReader

            If Fill_ProgramProperties() Then

                FoundDocs = 0
                ' ListaDocs is cleared and then filled from index 1, so index i lines up with the
                ' progress counter below.
                Erase ListaDocs
                'Cria lista com os documentos com autoHeader
                SQLCase = "SELECT ID_DOC FROM DOC WHERE PADRAO = 1 and AUTO_TAGS = 1"

                ' Selects documents flagged with PADRAO = 1 and AUTO_TAGS = 1.
                Call lconnection.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.INTEGRATEDSECURITY)
                dr = lconnection.JExecuteSQL(SQLCase, True, False)
                If lconnection.ErrorNumber = 0 Then
                    While dr.Read
                        FoundDocs = FoundDocs + 1
                        ReDim Preserve ListaDocs(FoundDocs)
                        ListaDocs(FoundDocs) = dr("ID_DOC")
                    End While
                End If

                ' The reader is closed before its connection, and both references are dropped
                ' before the tag catalogue is built.
                dr.Close()

                lconnection.SqlCloseConnection()

                dr = Nothing
                lconnection = Nothing

                ' Rebuilds WordReferenceTags in database-expanded mode. The returned header string
                ' is not used.
                Call Get_WordReferenceTags(True)


                'recebe a lista de tags que é necessário analisar
                Erase ListaTags2Replce

                ' Copies every catalogue tag to the same index in ListaTags2Replce with Found
                ' reset to False. Slot 0 keeps its default value in both arrays.
                For i As Integer = 1 To UBound(WordReferenceTags)
                    ReDim Preserve ListaTags2Replce(i)
                    ListaTags2Replce(i).Tag2Replace = WordReferenceTags(i).Tag
                    ListaTags2Replce(i).Found = False
                Next

                For i As Integer = 1 To FoundDocs

                    ' The progress text is "total/current", for example "12/3" while the third of
                    ' twelve documents is being processed.
                    ProgObj.text = CStr(FoundDocs) & "/" & CStr(i)

                    ' Stops scanning once the tag list has nothing beyond slot 0.
                    If UBound(ListaTags2Replce) = 0 Then
                        Exit For
                    End If
                    ' GetFilePathFromDB returns "" for an unknown id. The path then becomes just
                    ' PP.DocPath, and the Dir check below decides what happens next.
                    DocFilePath = GetFilePathFromDB(ListaDocs(i))
                    DBInfo.FilePath = PP.DocPath & DocFilePath
                    FileExtension = Get_FileExtension(DocFilePath)


                    ' A missing file or an extension other than doc/docx shows a message box, and
                    ' the loop moves on to the next document.
                    If Dir(DBInfo.FilePath, FileAttribute.Archive) <> "" Then
                        ' UCase makes the extension check case-insensitive, so "Docx" is accepted.
                        If UCase(FileExtension) = "DOC" Or UCase(FileExtension) = "DOCX" Then

                            ' ClsWordTags is configured through shared members that must all be
                            ' set before Go_WordTags runs. The tag list is passed in through
                            ' ListaInfo2Replace.
                            ClsWordTags.LogPath = PP.LogPath
                            ClsWordTags.FileFullPath = DBInfo.FilePath
                            ClsWordTags.SaveReplacedDoc = False
                            ClsWordTags.WordPrintType = Nothing
                            ClsWordTags.TagsType = Nothing
                            ClsWordTags.ReplaceType = Nothing
                            ClsWordTags.ListaInfo2Replace = ListaTags2Replce

                            ' Overwritten for every processed document, so only the last call's
                            ' result is returned.
                            Go_WordTagsDBCollector_Learner = ClsWordTags.Go_WordTags()

                            ClsWordTags.CloseDocument = True

                            'Recebe a lista nova sem tags
                            Dim j As Integer
                            j = 0
                            ' Builds a 1-based list holding only the tags flagged Found. For
                            ' example, Found on entries 2 and 4 of 5 gives ListaTags(1) and
                            ' ListaTags(2). The list is rebuilt for each document.
                            ReDim ListaTags(j)
                            For iReplacedPos As Integer = 1 To UBound(ListaTags2Replce)
                                If ListaTags2Replce(iReplacedPos).Found Then
                                    j = j + 1
                                    ReDim Preserve ListaTags(j)
                                    ListaTags(j).Tag2Replace = ListaTags2Replce(iReplacedPos).Tag2Replace
                                    ListaTags(j).Found = True
                                End If
                            Next

                        Else
                            MsgBox("A extenção do Documento não é válida!", MsgBoxStyle.Critical, "Atenção")
                        End If
                    Else
                        MsgBox("Ficheiro não encontrado!" & vbCrLf & "«" & DBInfo.FilePath & "»")
                    End If
                Next
            End If


        Catch ex As Exception
            ' An exception ends the document loop. The return value is then -1, or the result of
            ' the last Go_WordTags call if one completed.
            WriteLog("", ex.ToString(), 1, True)
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Runs a probe query with SQL authentication first, then with integrated security. It returns
    ''' True only when the first attempt reports an error and the second succeeds, and False if SQL
    ''' authentication works or both attempts fail.
    ''' </summary>
    Private Function Get_IntegratedSecurity() As Boolean
        Dim strConnString As String
        Dim lconnectionstring As New cSQL
        Dim Dr As SqlDataReader

        Get_IntegratedSecurity = False

        Try
            Call lconnectionstring.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, False)

            strConnString = "SELECT * FROM ESCRITOR"
            Dr = lconnectionstring.JExecuteSQL(strConnString, True, False)

            If lconnectionstring.ErrorNumber <> 0 Then
                Call lconnectionstring.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, True)
                strConnString = "SELECT * FROM ESCRITOR"

                Dr = lconnectionstring.JExecuteSQL(strConnString, True, False)
                If lconnectionstring.ErrorNumber = 0 Then
                    Get_IntegratedSecurity = True
                End If
            End If

            lconnectionstring.SqlCloseConnection()

        Catch ex As Exception
            WriteLog("", ex.ToString(), 1, True)
        Finally
            lconnectionstring = Nothing
        End Try

    End Function
    ''' <summary>
    ''' Returns the trimmed FULLPATH of the first matching DOC row, or "" when there is no row, the
    ''' query fails or an exception is logged. Because IdDoc is a Long, the number is concatenated
    ''' into the query as digits only.
    ''' </summary>
    Public Function GetFilePathFromDB(ByVal IdDoc As Long) As String
        Dim lconnectionstring As New cSQL
        Dim SQLCase As String
        Dim iReader As SqlDataReader

        GetFilePathFromDB = ""

        Try
            Call lconnectionstring.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.INTEGRATEDSECURITY)

            SQLCase = "SELECT FULLPATH FROM DOC WHERE ID_DOC = " & CStr(IdDoc)

            iReader = lconnectionstring.JExecuteSQL(SQLCase, True, False)
            If lconnectionstring.ErrorNumber = 0 Then
                ' Read advances to the first row, and HasRows then confirms that the row exists
                ' before FULLPATH is read.
                iReader.Read()
                If iReader.HasRows Then
                    GetFilePathFromDB = Trim(iReader("FULLPATH"))
                End If
            End If

            lconnectionstring.SqlCloseConnection()
        Catch ex As Exception
            WriteLog("", ex.ToString(), 1, True)

        Finally
            lconnectionstring = Nothing
            iReader = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Scans backwards and stops at the first "." or "\" it reaches. A dot returns the text after
    ''' it, and a backslash means there is no extension. For example, "Docs\Contrato.v2.docx" gives
    ''' "docx", "Docs.v1\Contrato" gives "", "nome." gives "", and an empty string gives "".
    ''' </summary>
    Function Get_FileExtension(ByVal Str2Process As String) As String

        Dim result As String
        Dim lPosition As Long
        Dim i As Long

        Get_FileExtension = ""
        Try
            result = ""
            lPosition = 0
            For i = Len(Str2Process) To 1 Step -1
                If Mid(Str2Process, i, 1) = "." Then
                    lPosition = i
                    Exit For
                ElseIf Mid(Str2Process, i, 1) = "\" Then
                    Exit For
                End If
            Next
            If lPosition > 0 Then
                result = Mid(Str2Process, lPosition + 1)
            End If
            Get_FileExtension = result
        Catch ex As Exception
            WriteLog("", ex.ToString(), 1, True)
        Finally
        End Try
    End Function

End Module
