' Drives Word through late-bound COM to find or replace text tags in a document. It covers the
' main body, floating shapes, every section's headers and footers, and the shapes inside those.
' Each entry point opens the file and walks these ranges in a fixed order, handing each one to a
' per-range routine that loops over the tag list and adds to a ByRef hit counter. It then saves,
' saves a numbered copy, previews or prints as asked, and closes the documents and quits or shows
' Word. AbortReplacer is read after every Application.DoEvents, so UI code that runs during those
' pumps can stop the walk between tags or ranges. Small helpers split a backslash-separated path
' into directory, name and extension.
Option Explicit On

Imports Util.o.Log.M_Log
Imports Util.o.Log
Imports Util.o.Log.clsMain
Imports Util.o.GenericLib
Imports Util.o.GenericLib.M_GenericLib

Imports System.IO
Imports System.Windows.Forms

Imports System.Array
Imports System.Math
Imports Microsoft.VisualBasic

Module M_WordTags

    Public wt_LogPath As String
    Public wt_FileFullPath As String

    Public wt_ReplaceType As ClsWordTags.eWordReplaceType
    Public wt_SaveReplacedDoc As Boolean
    Public wt_WordPrintType As ClsWordTags.eWordPrintType

    Public wt_TagsType As ClsWordTags.eTags
    Public wt_ListaInfo2Replace() As ClsWordTags.tListaTags2Replace
    Public wt_FilePathSaveAs As String
    Public wt_FileNameSaveAs As String
    Public wt_CloseDocument As Boolean
    Public wt_IdUser As Int64
    Public wt_LoginUser As String


    ''' <summary>
    ''' Stop request polled after each DoEvents call in the loops below. Nothing in this module
    ''' clears it, so it must be False before a run starts, or the run ends at its first check.
    ''' </summary>
    Public AbortReplacer As Boolean

    ''' <summary>
    ''' Word instance shared by Check_Set_WordApp, TrataCloseWordStuff and Go_ReplaceWordTagsInDoc.
    ''' It is set back to Nothing after each replace run, so the next run starts a new instance.
    ''' Go_WordTagsInDoc declares its own local and does not touch this field.
    ''' </summary>
    Private WordApp As Object ' Pulled out the "Set WordApp = CreateObject" so can control Run Time Errors

#Region "Close Word Stuff"
    ''' <summary>
    ''' Closes every open document of the given Word instance without saving and then hides the
    ''' instance. It always closes the highest-numbered document and re-reads Count, so indexes stay
    ''' valid as the collection shrinks. For example, with 3 documents it closes items 3, 2 and 1 in
    ''' turn.
    ''' </summary>
    Private Sub Go_CloseWordDocuments(ByRef WordApplication As Object)
        Try
            Dim WC As Integer = 0
            WC = WordApplication.Documents.Count
            Do While WC <> 0
                ' The False argument discards unsaved changes, so edits not saved earlier are lost
                ' here.
                WordApplication.Documents.Item(WC).Close(False)
                WC = WordApplication.Documents.Count
            Loop
            WordApplication.Visible = False
        Catch ex As Exception
            WriteLog("", ex.ToString(), eLogtype.Error, True)
        End Try
    End Sub

    ''' <summary>
    ''' Does the same close-without-saving loop as Go_CloseWordDocuments, but on the module-level
    ''' WordApp field. It runs in the Finally block of Go_ReplaceWordTagsInDoc before Word is quit.
    ''' </summary>
    Private Sub TrataCloseWordStuff()
        Try

            Dim WC As Integer
            WC = WordApp.Documents.Count

            Do While WC <> 0
                WordApp.Documents.Item(WC).Close(False)
                WC = WordApp.Documents.Count
            Loop
            WordApp.Visible = False
        Catch ex As Exception
            WriteLog("", ex.ToString(), eLogtype.Error, True)
        End Try
    End Sub

    ''' <summary>
    ''' Makes sure WordApp refers to a live Word instance. Reading Parent raises an error when the
    ''' field is Nothing or the instance has gone. The handler then creates a fresh instance, while
    ''' a working instance is kept as it is.
    ''' </summary>
    Private Sub Check_Set_WordApp()
        On Error GoTo TrataErr
        Dim ret As String = WordApp.Parent
        Exit Sub
TrataErr:
        WordApp = CreateObject("Word.Application")


    End Sub
#End Region

#Region "Usando FindAndReplace"
    ''' <summary>
    ''' Replaces every occurrence of each tag in one range with its value and adds one to
    ''' TagsCounter for each tag that matched at least once. The result is True only when all tags
    ''' were processed. An exception, or an abort between tags, leaves it False, which makes the
    ''' caller skip saving.
    ''' </summary>
    Private Function Go_FindAndReplaceAll(ByVal rngDoc As Object, ByVal ListaInfo2Replce() As ClsWordTags.tListaTags2Replace, ByRef TagsCounter As Integer) As Boolean
        Dim find As Object
        Dim k As Integer

        Try
            Go_FindAndReplaceAll = False
            find = rngDoc.Find
            ' The list is read from index 1, so an entry at index 0 is never searched for.
            For k = 1 To UBound(ListaInfo2Replce)
                find.ClearFormatting()
                With find
                    .Text = ListaInfo2Replce(k).Tag2Replace
                    ' Tags must match exactly in case and as whole words. For example, a search
                    ' for "NAME" does not hit "name" or "NAMES".
                    .MatchCase = True
                    .MatchWholeWord = True
                    ' Replacement
                    .Replacement.ClearFormatting()
                    ' Word's Find limits replacement text to 255 characters, so longer values are
                    ' cut to their first 255 characters.
                    .Replacement.Text = Left(ListaInfo2Replce(k).Info2Replace, 255)
                    'Execute Replacement
                    .Execute(Replace:=2)
                    If .Found Then
                        TagsCounter = TagsCounter + 1
                    End If
                End With
                Application.DoEvents()
                If AbortReplacer Then
                    Exit Function
                End If
            Next k
            Go_FindAndReplaceAll = True
        Catch ex As Exception
            WriteLog("", ex.ToString(), eLogtype.Error, True)
        End Try

    End Function

    ''' <summary>
    ''' Replaces all tags across the whole document, saves it in place, and returns how many
    ''' range/tag pairs matched. It returns -1 when the file is missing, when any range failed, or
    ''' on an exception. It returns 0 when aborted. The Finally block closes all documents and quits
    ''' Word on every path, including the early exits.
    ''' </summary>
    Public Function Go_ReplaceWordTagsInDoc(ByVal FileFullPath As String, ByVal ListaInfo2Replce() As ClsWordTags.tListaTags2Replace) As Integer

        Dim WordFiles As Object
        Dim ISec As Integer
        Dim iShape As Integer
        Dim iHead As Integer

        Dim TagsCounter As Integer = 0
        Dim ReplaceOk As Boolean = True

        ' Must run before WordApp is used, because the Finally block of the previous call left the
        ' field as Nothing.
        Check_Set_WordApp()

        Go_ReplaceWordTagsInDoc = -1
        WordFiles = WordApp.Documents

        Try


            If Not File.Exists(FileFullPath) Then
                Exit Function
            End If

            WordFiles.Open(FileFullPath)
            Application.DoEvents()

            ' Each range result is ANDed into ReplaceOk, so one failed range is enough to stop the
            ' save. The other ranges are still processed.
            ReplaceOk = Go_FindAndReplaceAll(WordFiles.Item(1).Range, ListaInfo2Replce, TagsCounter) And ReplaceOk


            ' Shapes on the main document. Only shapes whose text frame holds text are searched,
            ' because the text range of an empty or non-text frame cannot be searched.
            For iShape = 1 To WordFiles.Item(1).Shapes.Count
                If WordFiles.Item(1).Shapes.Item(iShape).TextFrame.HasText Then
                    ReplaceOk = Go_FindAndReplaceAll(WordFiles.Item(1).Shapes.Item(iShape).TextFrame.TextRange, ListaInfo2Replce, TagsCounter) And ReplaceOk
                End If
                Application.DoEvents()
                If AbortReplacer Then
                    Go_ReplaceWordTagsInDoc = 0
                    Exit Function
                End If
            Next iShape

            For ISec = 1 To WordFiles.Item(1).Sections.Count
                ' Header indexes 1 to 3 are Word's primary, first-page and even-page headers. All
                ' three are searched even when a section does not show them.
                For iHead = 1 To 3
                    ReplaceOk = Go_FindAndReplaceAll(WordFiles.Item(1).Sections.Item(ISec).Headers.Item(iHead).Range, ListaInfo2Replce, TagsCounter) And ReplaceOk
                    Application.DoEvents()
                    If AbortReplacer Then
                        Go_ReplaceWordTagsInDoc = 0
                        Exit Function
                    End If
                Next iHead
                Application.DoEvents()
                If AbortReplacer Then
                    Go_ReplaceWordTagsInDoc = 0
                    Exit Function
                End If
            Next ISec

            ' A second pass over the same headers reaches shapes anchored in them, which the
            ' header range search above does not cover.
            For ISec = 1 To WordFiles.Item(1).Sections.Count
                For iHead = 1 To 3
                    For iShape = 1 To WordFiles.Item(1).Sections.Item(ISec).Headers.Item(iHead).Shapes.Count
                        If WordFiles.Item(1).Sections.Item(ISec).Headers.Item(iHead).Shapes.Item(iShape).TextFrame.HasText Then
                            ReplaceOk = Go_FindAndReplaceAll(WordFiles.Item(1).Sections.Item(ISec).Headers.Item(iHead).Shapes.Item(iShape).TextFrame.TextRange, ListaInfo2Replce, TagsCounter) And ReplaceOk
                        End If
                        Application.DoEvents()
                        If AbortReplacer Then
                            Go_ReplaceWordTagsInDoc = 0
                            Exit Function
                        End If
                    Next iShape
                    Application.DoEvents()
                    If AbortReplacer Then
                        Go_ReplaceWordTagsInDoc = 0
                        Exit Function
                    End If
                Next iHead
                Application.DoEvents()
                If AbortReplacer Then
                    Go_ReplaceWordTagsInDoc = 0
                    Exit Function
                End If
            Next ISec

            ' The footers use the same three indexes and the same two passes as the headers.
            For ISec = 1 To WordFiles.Item(1).Sections.Count
                For iHead = 1 To 3
                    ReplaceOk = Go_FindAndReplaceAll(WordFiles.Item(1).Sections.Item(ISec).Footers.Item(iHead).Range, ListaInfo2Replce, TagsCounter) And ReplaceOk
                    Application.DoEvents()
                    If AbortReplacer Then
                        Go_ReplaceWordTagsInDoc = 0
                        Exit Function
                    End If
                Next iHead
                Application.DoEvents()
                If AbortReplacer Then
                    Go_ReplaceWordTagsInDoc = 0
                    Exit Function
                End If
            Next ISec

            For ISec = 1 To WordFiles.Item(1).Sections.Count
                For iHead = 1 To 3
                    For iShape = 1 To WordFiles.Item(1).Sections.Item(ISec).Footers.Item(iHead).Shapes.Count
                        If WordFiles.Item(1).Sections.Item(ISec).Footers.Item(iHead).Shapes.Item(iShape).TextFrame.HasText Then
                            ReplaceOk = Go_FindAndReplaceAll(WordFiles.Item(1).Sections.Item(ISec).Footers.Item(iHead).Shapes.Item(iShape).TextFrame.TextRange, ListaInfo2Replce, TagsCounter) And ReplaceOk
                        End If
                        Application.DoEvents()
                        If AbortReplacer Then
                            Go_ReplaceWordTagsInDoc = 0
                            Exit Function
                        End If
                    Next iShape
                    Application.DoEvents()
                    If AbortReplacer Then
                        Go_ReplaceWordTagsInDoc = 0
                        Exit Function
                    End If
                Next iHead
                Application.DoEvents()
                If AbortReplacer Then
                    Go_ReplaceWordTagsInDoc = 0
                    Exit Function
                End If
            Next ISec

            ' A partial failure leaves the result at -1 and nothing is saved. Changes already made
            ' are then discarded when the documents are closed.
            If Not ReplaceOk Then
                Exit Function
            End If
            ' Save is called on the Documents collection, so every open document in this Word
            ' instance is saved.
            WordFiles.Save()

            Go_ReplaceWordTagsInDoc = TagsCounter


        Catch ex As Exception
            WriteLog("", ex.ToString(), eLogtype.Error, True)
        Finally
            ' Runs after every Exit Function above as well. It closes without saving, quits Word
            ' and clears the field, so the next call starts with a new instance.
            TrataCloseWordStuff()
            WordApp.Quit()
            WordApp = Nothing
            WordFiles = Nothing
        End Try

    End Function

#End Region

    ''' <summary>
    ''' Finds tags and, when ReplaceType is not 0, replaces them, walking the same ranges as
    ''' Go_ReplaceWordTagsInDoc. It can then save in place, save a numbered copy, preview or print.
    ''' It returns the number of range/tag pairs that matched, -1 on a missing file, range failure
    ''' or exception, and 0 on abort. Found flags are set on the caller's array elements.
    ''' </summary>
    Public Function Go_WordTagsInDoc(ByVal FileFullPath As String, ByVal ListaInfo2Replce() As ClsWordTags.tListaTags2Replace, _
                                     ByVal ReplaceType As ClsWordTags.eWordReplaceType, _
                                     ByVal SaveReplacedDoc As Boolean, _
                                     ByVal PrintType As ClsWordTags.eWordPrintType, _
                                     ByVal FilePathSaveAs As String, _
                                     ByVal FileNameSaveAs As String, _
                                     ByVal CloseDocument As Boolean) As Integer


        ' This local WordApp hides the module field, so this run always starts its own Word
        ' instance and leaves the shared one alone.
        Dim WordApp, WordFiles As Object
        Dim ISec As Integer
        Dim iShape As Integer
        Dim iHead As Integer

        Dim TagsCounter As Integer = 0
        Dim ReplaceOk As Boolean = True

        WordApp = CreateObject("Word.Application")
        WordFiles = WordApp.Documents

        Go_WordTagsInDoc = -1

        Try

            If Not File.Exists(FileFullPath) Then
                Exit Function
            End If

            WordFiles.Open(FileFullPath)
            Application.DoEvents()

            ReplaceOk = Go_FindWordTags(WordFiles.Item(1).Range, ListaInfo2Replce, TagsCounter, ReplaceType) And ReplaceOk

            For iShape = 1 To WordFiles.Item(1).Shapes.Count
                If WordFiles.Item(1).Shapes.Item(iShape).TextFrame.HasText Then
                    ReplaceOk = Go_FindWordTags(WordFiles.Item(1).Shapes.Item(iShape).TextFrame.TextRange, ListaInfo2Replce, TagsCounter, ReplaceType) And ReplaceOk
                End If
                Application.DoEvents()
                If AbortReplacer Then
                    Go_WordTagsInDoc = 0
                    Exit Function
                End If
            Next iShape

            For ISec = 1 To WordFiles.Item(1).Sections.Count
                For iHead = 1 To 3
                    ReplaceOk = Go_FindWordTags(WordFiles.Item(1).Sections.Item(ISec).Headers.Item(iHead).Range, ListaInfo2Replce, TagsCounter, ReplaceType) And ReplaceOk
                    Application.DoEvents()
                    If AbortReplacer Then
                        Go_WordTagsInDoc = 0
                        Exit Function
                    End If
                Next iHead
                Application.DoEvents()
                If AbortReplacer Then
                    Go_WordTagsInDoc = 0
                    Exit Function
                End If
            Next ISec

            For ISec = 1 To WordFiles.Item(1).Sections.Count
                For iHead = 1 To 3
                    For iShape = 1 To WordFiles.Item(1).Sections.Item(ISec).Headers.Item(iHead).Shapes.Count
                        If WordFiles.Item(1).Sections.Item(ISec).Headers.Item(iHead).Shapes.Item(iShape).TextFrame.HasText Then
                            ReplaceOk = Go_FindWordTags(WordFiles.Item(1).Sections.Item(ISec).Headers.Item(iHead).Shapes.Item(iShape).TextFrame.TextRange, ListaInfo2Replce, TagsCounter, ReplaceType) And ReplaceOk
                        End If
                        Application.DoEvents()
                        If AbortReplacer Then
                            Go_WordTagsInDoc = 0
                            Exit Function
                        End If
                    Next iShape
                    Application.DoEvents()
                    If AbortReplacer Then
                        Go_WordTagsInDoc = 0
                        Exit Function
                    End If
                Next iHead
                Application.DoEvents()
                If AbortReplacer Then
                    Go_WordTagsInDoc = 0
                    Exit Function
                End If
            Next ISec

            For ISec = 1 To WordFiles.Item(1).Sections.Count
                For iHead = 1 To 3
                    ReplaceOk = Go_FindWordTags(WordFiles.Item(1).Sections.Item(ISec).Footers.Item(iHead).Range, ListaInfo2Replce, TagsCounter, ReplaceType) And ReplaceOk
                    Application.DoEvents()
                    If AbortReplacer Then
                        Go_WordTagsInDoc = 0
                        Exit Function
                    End If
                Next iHead
                Application.DoEvents()
                If AbortReplacer Then
                    Go_WordTagsInDoc = 0
                    Exit Function
                End If
            Next ISec

            For ISec = 1 To WordFiles.Item(1).Sections.Count
                For iHead = 1 To 3
                    For iShape = 1 To WordFiles.Item(1).Sections.Item(ISec).Footers.Item(iHead).Shapes.Count
                        If WordFiles.Item(1).Sections.Item(ISec).Footers.Item(iHead).Shapes.Item(iShape).TextFrame.HasText Then
                            ReplaceOk = Go_FindWordTags(WordFiles.Item(1).Sections.Item(ISec).Footers.Item(iHead).Shapes.Item(iShape).TextFrame.TextRange, ListaInfo2Replce, TagsCounter, ReplaceType) And ReplaceOk
                        End If
                        Application.DoEvents()
                        If AbortReplacer Then
                            Go_WordTagsInDoc = 0
                            Exit Function
                        End If
                    Next iShape
                    Application.DoEvents()
                    If AbortReplacer Then
                        Go_WordTagsInDoc = 0
                        Exit Function
                    End If
                Next iHead
                Application.DoEvents()
                If AbortReplacer Then
                    Go_WordTagsInDoc = 0
                    Exit Function
                End If
            Next ISec

            ' A range that failed leaves the document part done: nothing is saved or printed.
            If Not ReplaceOk Then
                Exit Function
            End If

            ' With ReplaceType 0 the document is only searched, so there is nothing to save in
            ' place.
            If ReplaceType <> 0 Then
                If SaveReplacedDoc Then
                    WordFiles.Item(1).Save()
                End If
            End If

            ' FilePathSaveAs is joined directly to the file name, so it must end with a path
            ' separator for the copy to land inside that folder.
            If FilePathSaveAs <> "" Then
                If Not Directory.Exists(FilePathSaveAs) Then
                    Directory.CreateDirectory(FilePathSaveAs)
                End If
                Dim ext As String = Path.GetExtension(FileNameSaveAs)
                ' A target name with no extension takes the source file's extension. For example,
                ' "Out" saved from "C:\t\a.docx" becomes "Out.docx".
                If ext = "" Then
                    ext = Path.GetExtension(FileFullPath)
                    FileNameSaveAs = FileNameSaveAs & ext
                End If

                Dim NumCopias As Integer = 0
                Dim NumCopiasStr As String = ""
                ' If the name is taken, a prefix is tried with counts 1, 2 and so on. For example,
                ' with "Out.docx" and "Cópia (1) Out.docx" both present, the file is saved as
                ' "Cópia (2) Out.docx".
                While File.Exists(FilePathSaveAs & NumCopiasStr & FileNameSaveAs)
                    NumCopias = NumCopias + 1
                    NumCopiasStr = "Cópia (" & NumCopias & ") "
                End While
                FileNameSaveAs = NumCopiasStr & FileNameSaveAs
                WordFiles.Item(1).SaveAs(FilePathSaveAs & FileNameSaveAs)
            End If

            ' Preview needs the document to stay open, so it overrides CloseDocument and Word is
            ' left visible instead of being quit.
            If PrintType = ClsWordTags.eWordPrintType.PrintPreview Then
                CloseDocument = False
                WordFiles.Item(1).PrintPreview()
            ElseIf PrintType = ClsWordTags.eWordPrintType.PrintOut Then
                WordFiles.Item(1).PrintOut()
            End If

            Go_WordTagsInDoc = TagsCounter

        Catch ex As Exception
            WriteLog("", ex.ToString(), eLogtype.Error, True)
        Finally
            ' When the document is kept open, including after an abort or an early exit, Word is
            ' made visible so the user can reach it. Otherwise every document is closed unsaved
            ' and the instance is quit.
            If CloseDocument Then
                Go_CloseWordDocuments(WordApp)
                WordFiles = Nothing
                WordApp.Quit()
                WordApp = Nothing
            Else
                WordApp.Visible = True
            End If
        End Try

    End Function


    ''' <summary>
    ''' Searches one range for each tag in turn and marks the matching list entries as Found.
    ''' Because the array refers to the caller's elements, those flags are seen by the caller. It
    ''' returns True only when every tag was processed, and False after an exception or an abort.
    ''' </summary>
    Private Function Go_FindWordTags(ByVal rngDoc As Object, ByVal ListaInfo2Replce() As ClsWordTags.tListaTags2Replace, ByRef TagsCounter As Integer, ByVal ReplaceType As ClsWordTags.eWordReplaceType) As Boolean
        Dim find As Object
        Dim k As Integer

        Try
            Go_FindWordTags = False
            find = rngDoc.Find
            For k = 1 To UBound(ListaInfo2Replce)
                find.ClearFormatting()
                With find
                    .MatchCase = True
                    .MatchWholeWord = True
                    .Forward = True
                    .Text = ListaInfo2Replce(k).Tag2Replace
                    ' Wrap value 1 is Word's continue setting, so the search goes on from the
                    ' start of the range when it reaches the end.
                    .Wrap = 1

                    ' ReplaceType is passed straight through as Word's replace mode, so its values
                    ' follow Word's numbering: 1 replaces the first hit and 2 replaces all hits.
                    If ReplaceType <> 0 Then
                        .Replacement.ClearFormatting()
                        .Replacement.Text = Left(ListaInfo2Replce(k).Info2Replace, 255)
                        'Execute replacement
                        .Execute(Replace:=ReplaceType)
                    Else
                        ' Find-only mode stops at the first hit. Found still tells whether the tag
                        ' appears anywhere in the range.
                        .Execute()
                    End If

                    If .Found Then
                        TagsCounter = TagsCounter + 1
                        ListaInfo2Replce(k).Found = True
                    End If
                End With
                Application.DoEvents()
                If AbortReplacer Then
                    Exit Function
                End If
            Next k

            Go_FindWordTags = True
        Catch ex As Exception
            WriteLog("", ex.ToString(), eLogtype.Error, True)
        End Try

    End Function

    ''' <summary>
    ''' Returns the text after the last backslash. For example, "C:\a\b.doc" gives "b.doc". A path
    ''' with no backslash, or one that ends with a backslash, gives "", as does an exception.
    ''' </summary>
    Public Function Get_FileName(ByVal Str2Process As String) As String

        Get_FileName = ""

        Try
            Dim i As Int64
            Dim Str2Return As String = ""

            i = 0

            ' The scan runs from the end of the string, so the first backslash met is the last one
            ' in the path.
            For i1 As Integer = Len(Str2Process) To 1 Step -1

                If Mid$(Str2Process, i1, 1) = "\" Then
                    i = i1
                    Exit For
                End If

                Application.DoEvents()

            Next i1

            If i > 0 Then
                Str2Return = Mid$(Str2Process, i + 1)
            End If

            Get_FileName = Str2Return

        Catch ex As Exception
            WriteLog("", ex.ToString(), eLogtype.Error, True)
        End Try

    End Function

    ''' <summary>
    ''' Returns everything up to and including the last backslash. For example, "C:\a\b.doc" gives
    ''' "C:\a\". A string with no backslash gives "".
    ''' </summary>
    Public Function Get_FileDir(ByVal Str2Process As String) As String

        Get_FileDir = ""

        Try
            Dim i As Int64
            Dim Str2Return As String = ""

            i = 0

            For i1 As Integer = Len(Str2Process) To 1 Step -1

                If Mid$(Str2Process, i1, 1) = "\" Then
                    i = i1
                    Exit For
                End If

                Application.DoEvents()

            Next i1


            If i > 0 Then
                Str2Return = Mid$(Str2Process, 1, i)
            End If

            Get_FileDir = Str2Return

        Catch ex As Exception
            WriteLog("", ex.ToString(), eLogtype.Error, True)
        End Try

    End Function

    ''' <summary>
    ''' Returns the text after the last dot of the final path part, without the dot. For example,
    ''' "C:\a\b.tar.gz" gives "gz". The backward scan stops at a backslash, so "C:\x.y\file" gives
    ''' "" and not a folder's suffix.
    ''' </summary>
    Public Function Get_FileExtension(ByVal Str2Process As String) As String

        Get_FileExtension = ""

        Try
            Dim i As Int64
            Dim Str2Return As String = ""

            i = 0

            For i1 As Integer = Len(Str2Process) To 1 Step -1

                If Mid$(Str2Process, i1, 1) = "." Then
                    i = i1
                    Exit For
                Else
                    If Mid$(Str2Process, i1, 1) = "\" Then
                        Exit For
                    End If

                End If

                Application.DoEvents()

            Next i1


            ' A name ending in a dot, such as "b.", gives "", the same result as a name with no
            ' dot.
            If i > 0 Then
                Str2Return = Mid$(Str2Process, i + 1)
            End If

            Get_FileExtension = Str2Return

        Catch ex As Exception
            WriteLog("", ex.ToString(), eLogtype.Error, True)
        End Try

    End Function

End Module
