' Finds a stored document and an entity detail in the database, checks that the file exists and is
' a Word document, and hands ListaTags2Replce to ClsWordTags to replace the tags and save the
' file. Go_WordTagsDBCollector drives the flow. Fill_ProgramProperties must succeed first. The
' security probe, path lookup and id lookup then fill DBInfo before Get_DBInfo is called, and its
' result decides whether replacement runs. The three path helpers split a path by scanning
' backwards for a backslash or a dot. They return an empty string when the separator is missing or
' when an error is logged.
Imports Milevex.WordTagsReplacerDBCollectorGeneric.ClsMain
Imports Util.WordTags

Public Class ClsWordTagsDBCollector

    ''' <summary>
    ''' Scans from the end for the last backslash and returns what follows it. "C:\Docs\a.doc" gives
    ''' "a.doc", but a bare "a.doc" gives an empty string, not the input. DoEvents on each character
    ''' keeps the form responsive during the scan.
    ''' </summary>
    Public Function Get_FileName(ByVal Str2Process As String) As String 'Devolve o nome do ficheiro
        Dim RetVal As String = ""
        Try
            Dim idx As Long
            Dim Str2Find As String
            Dim StrFile As String = ""

            Str2Find = "\"  'Backslash
            '
            idx = 0
            For i As Integer = Len(Str2Process) To 1 Step -1
                If Mid(Str2Process, i, 1) = Str2Find Then
                    idx = i
                    Exit For
                End If
                System.Windows.Forms.Application.DoEvents()
            Next
            '
            If idx > 0 Then StrFile = Mid(Str2Process, idx + 1)
            '
            RetVal = StrFile
        Catch ex As Exception
            Call WriteLog("", ex.ToString, Util.o.Log.clsMain.eLogtype.ERR, True)
        End Try
        Get_FileName = RetVal
    End Function 'Get_FileName

    ''' <summary>
    ''' Uses the same backward scan as Get_FileName but keeps everything up to and including the
    ''' last backslash. "C:\Docs\a.doc" gives "C:\Docs\", and input with no backslash gives an empty
    ''' string.
    ''' </summary>
    Public Function Get_FileDir(ByVal Str2Process As String) As String
        'Devolve a diretoria incluindo o último separador
        Dim RetVal As String = ""
        Try
            Dim idx As Long
            Dim Str2Find As String
            Dim StrFile As String = ""

            Str2Find = "\"  'Backslash
            '
            idx = 0
            For i As Integer = Len(Str2Process) To 1 Step -1
                If Mid(Str2Process, i, 1) = Str2Find Then
                    idx = i
                    Exit For
                End If
                System.Windows.Forms.Application.DoEvents()
            Next
            '
            If idx > 0 Then StrFile = Mid(Str2Process, 1, idx)
            '
            RetVal = StrFile
        Catch ex As Exception
            Call WriteLog("", ex.ToString, Util.o.Log.clsMain.eLogtype.ERR, True)
        End Try
        Get_FileDir = RetVal
    End Function 'Get_FileDir

    ''' <summary>
    ''' Returns the text after the last dot, without the dot and with its case unchanged, so
    ''' "a.DOCX" gives "DOCX" and "a." gives an empty string.
    ''' </summary>
    Public Function Get_FileExtension(ByVal Str2Process As String) As String 'Devolve a extensão S/P
        Dim RetVal As String = ""
        Try
            Dim idx As Long
            Dim Str2Find As String
            Dim StrFile As String = ""

            Str2Find = "."  'Ponto
            '
            idx = 0
            For i As Integer = Len(Str2Process) To 1 Step -1
                If Mid(Str2Process, i, 1) = Str2Find Then
                    idx = i
                    Exit For
                ElseIf Mid(Str2Process, i, 1) = "\" Then
                    Exit For
                End If
                System.Windows.Forms.Application.DoEvents()
            Next
            '
            If idx > 0 Then StrFile = Mid(Str2Process, idx + 1)
            '
            RetVal = StrFile
        Catch ex As Exception
            Call WriteLog("", ex.ToString, Util.o.Log.clsMain.eLogtype.ERR, True)
        End Try
        Get_FileExtension = RetVal
    End Function 'Get_FileExtension

    ''' <summary>
    ''' Runs a test query on ESCRITOR with the last SetSQLServer argument False, and retries with
    ''' True only if that fails. It returns True only when the retry succeeds, so success on the
    ''' first try, or failure on both, returns False.
    ''' </summary>
    Private Function Get_IntegratedSecurity() As Boolean
        Dim rsTemp As cSQL
        Dim StrSQL As String
        '
        rsTemp = New cSQL
        Get_IntegratedSecurity = False
        Try
            '
            Call rsTemp.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, False)
            StrSQL = "SELECT * FROM ESCRITOR"
            Call rsTemp.JExecuteSQL(StrSQL, True, False)
            If rsTemp.ErrorNumber <> 0 Then
                Call rsTemp.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, True)
                StrSQL = "SELECT * FROM ESCRITOR"
                Call rsTemp.JExecuteSQL(StrSQL, True, False)
                If rsTemp.ErrorNumber = 0 Then
                    Get_IntegratedSecurity = True
                End If
            End If
            ' Not reached when an exception is thrown; the exception is logged and the result
            ' stays False.
            Call rsTemp.SqlCloseConnection()
            '
        Catch ex As Exception
            Call WriteLog("", ex.ToString, Util.o.Log.clsMain.eLogtype.ERR, True)
        Finally
            rsTemp = Nothing
        End Try
    End Function 'Get_IntegratedSecurity

    ''' <summary>
    ''' Returns -1 on a failed check, an exception or an unlisted Get_DBInfo result, and 0 when
    ''' Get_DBInfo returns -2. Otherwise it returns the result of Go_WordTags. Failed checks are
    ''' also reported in message boxes.
    ''' </summary>
    Public Function Go_WordTagsDBCollector(ByVal IdDet As Long, ByVal IdDoc As Long, ByVal RepaceType As Util.WordTags.ClsWordTags.eTags) As Integer
        Dim myForm As Form_Main
        Dim myClsWordTags As ClsWordTags
        Dim RetVal As Integer
        Dim FilePath As String
        Dim tempCursor As Windows.Forms.Cursor
        Dim FileExt As String
        Dim DBInfoResult As Integer
        '
        myForm = New Form_Main
        myClsWordTags = New ClsWordTags
        tempCursor = Windows.Forms.Cursor.Current
        Try
            RetVal = -1
            AbortReplacer = False
            Windows.Forms.Cursor.Current = Cursors.WaitCursor
            myForm.LabProgress.Text = "A recolher informação da Base de Dados."
            myForm.Show()
            myForm.Refresh()

            ' If the properties cannot be filled, nothing else runs and -1 is returned without any
            ' message.
            If Fill_ProgramProperties() Then

                Call Set_FilesInfo_Old2New(PP.XMLPath, "USERDEFINEDTAGS.txt", PP.FileName_UserDefinedTags_DB)
                Call Set_FilesInfo_Old2New(PP.XMLPath, "ColectDefinition.txt", PP.FileName_UserConfig) 'Renomeia os ficheiros para forçar a actualização do código

                If IdDet > 0 And IdDoc > 0 Then
                    INTEGRATEDSECURITY = Get_IntegratedSecurity()
                    '
                    FilePath = GetFilePathFromDB(IdDoc)
                    ' The stored path is appended to the base document path as it stands, so any
                    ' separator between them must already be part of one of the two values.
                    DBInfo.FilePath = PP.DocPath & FilePath
                    FileExt = Get_FileExtension(FilePath)
                    '
                    DBInfo.IdPasPro = GetIdPASPROFromDet(IdDet)
                    DBInfo.IdDet = IdDet 'Guarda o Id do Detalhe da Entidade
                    '
                    If DBInfo.IdPasPro <> "" Then
                        ' Dir returns an empty string when no file matches, which sends the flow
                        ' to the not-found message.
                        If Dir(DBInfo.FilePath, vbArchive) <> "" Then
                            ' UCase makes the check case-insensitive, so "Docx" passes, while any
                            ' other extension, or none, is rejected.
                            If UCase(FileExt) = "DOC" Or UCase(FileExt) = "DOCX" Then

                                DBInfoResult = Get_DBInfo(DBInfo.IdPasPro)
                                ' The progress form is closed before the Word work starts; it is
                                ' closed again below and disposed in Finally.
                                myForm.Close()
                                Select Case DBInfoResult

                                    Case 0 'Trabalha com informação devolvida
                                        With myClsWordTags
                                            .LogPath = PP.LogPath
                                            .FileFullPath = DBInfo.FilePath
                                            .SaveReplacedDoc = True
                                            .WordPrintType = ClsWordTags.eWordPrintType.Default
                                            .TagsType = ClsWordTags.eTags.AllTagTypes 'Não interessa pois os tags já vão completos
                                            .ReplaceType = ClsWordTags.eWordReplaceType.UserDefined 'Não interessa pois os tags já vão completos para utilizar a lista de tags
                                            .ListaInfo2Replace = ListaTags2Replce
                                            .CloseDocument = True
                                            RetVal = .Go_WordTags()
                                        End With
                                    ' A result of -2 counts as success without opening the
                                    ' document.
                                    Case -2 'Trabalha no DB
                                        RetVal = 0
                                    Case Else
                                End Select

                            Else
                                MsgBox("A extenção do Documento não é válida!", MsgBoxStyle.Critical, "Atenção")
                            End If
                        Else
                            MsgBox("Ficheiro não encontrado!" & vbNewLine & "«" & DBInfo.FilePath & "»", MsgBoxStyle.OkOnly)
                        End If
                    Else
                        MsgBox("Ficheiro não encontrado!" & vbNewLine & "Entidade não especificada!", MsgBoxStyle.OkOnly)
                    End If
                Else
                    MsgBox("Iformação base não detectada!" & vbNewLine & "Entidade não especificada!", MsgBoxStyle.OkOnly)
                End If
                myForm.Close()
            End If
        Catch ex As Exception
            Call WriteLog("", ex.ToString, Util.o.Log.clsMain.eLogtype.ERR, True)
        Finally
            ' Runs on every path, including after an exception, so the form is disposed and the
            ' cursor saved on entry is restored.
            myForm.LabProgress.Text = "..."
            myForm.Dispose()
            myForm = Nothing
            Windows.Forms.Cursor.Current = tempCursor
        End Try
        Go_WordTagsDBCollector = RetVal
    End Function

End Class
