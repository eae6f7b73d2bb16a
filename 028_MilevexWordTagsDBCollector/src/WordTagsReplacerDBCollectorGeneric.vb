Imports System.IO

Namespace Global.Milevex.WordTagsReplacerDBCollectorGeneric

    ''' <summary>
    ''' The settings files that the collector (028) and its settings program (029) share, in the
    ''' folder PP.XMLPath: UserConfig.wtr holds three lines (replace type 0/1/2, the replacement
    ''' character, 1/0 for the user tags); UserDefinedTags_DB.wtr one "TAG|COMENTARIO;" per line;
    ''' UserDefinedTags_User.wtr one "TAG=INFO|COMENTARIO;" per line. The parts after "=" and "|"
    ''' are optional. The tag arrays are filled from index 1; slot 0 stays empty.
    ''' </summary>
    Public Class ClsMain

        ''' <summary>029 names the three modes of its settings tab; 028 names them by what is filled.</summary>
        Public Enum eReplaceType
            Completa = 0
            rt_FCO1_EntityAndEmpty = 0
            Contextual = 1
            Explicita = 2
            rt_FCO1_EntityAndDefaultValue = 2
        End Enum

        Public Structure sUserConfig
            Dim ReplaceType As eReplaceType
            Dim Char2Replace As String
            Dim UserDefinedTags_User As Integer
        End Structure

        Public Structure sUserDefinedTagDB
            Dim Tag As String
            Dim Comentario As String
        End Structure

        Public Structure sUserDefinedTagUser
            Dim Tag As String
            Dim Info As String
            Dim Comentario As String
        End Structure

        ''' <summary>Renames a file of an older name to its current one, unless that one already exists.</summary>
        Public Shared Sub Set_FilesInfo_Old2New(ByVal FilePath As String, ByVal OldFileName As String, ByVal NewFileName As String)
            If File.Exists(FilePath & OldFileName) AndAlso Not File.Exists(FilePath & NewFileName) Then
                File.Move(FilePath & OldFileName, FilePath & NewFileName)
            End If
        End Sub

        ''' <summary>A missing file or line keeps the defaults: Completa, "_", user tags off.</summary>
        Public Shared Function Get_UserConfigInfo(ByVal FileFullPath As String) As sUserConfig
            Dim UserConfig As sUserConfig
            UserConfig.ReplaceType = eReplaceType.Completa
            UserConfig.Char2Replace = "_"
            UserConfig.UserDefinedTags_User = 0
            If File.Exists(FileFullPath) Then
                Dim Lines() As String = File.ReadAllLines(FileFullPath)
                If Lines.Length > 0 AndAlso IsNumeric(Lines(0)) Then UserConfig.ReplaceType = CInt(Lines(0))
                If Lines.Length > 1 AndAlso Lines(1) <> "" Then UserConfig.Char2Replace = Lines(1)
                If Lines.Length > 2 AndAlso IsNumeric(Lines(2)) Then UserConfig.UserDefinedTags_User = CInt(Lines(2))
            End If
            Return UserConfig
        End Function

        ''' <summary>Nothing when the file is missing.</summary>
        Public Shared Function Get_UserDefinedTagDBArray(ByVal FileFullPath As String) As sUserDefinedTagDB()
            Dim Tags() As sUserDefinedTagDB = Nothing
            If File.Exists(FileFullPath) Then
                ReDim Tags(0)
                For Each Line As String In Get_TagLines(FileFullPath)
                    ReDim Preserve Tags(UBound(Tags) + 1)
                    Tags(UBound(Tags)).Tag = Split_At(Line, "|", Tags(UBound(Tags)).Comentario)
                Next
            End If
            Return Tags
        End Function

        ''' <summary>Nothing when the file is missing.</summary>
        Public Shared Function Get_UserDefinedTagUserArray(ByVal FileFullPath As String) As sUserDefinedTagUser()
            Dim Tags() As sUserDefinedTagUser = Nothing
            If File.Exists(FileFullPath) Then
                ReDim Tags(0)
                For Each Line As String In Get_TagLines(FileFullPath)
                    ReDim Preserve Tags(UBound(Tags) + 1)
                    Line = Split_At(Line, "|", Tags(UBound(Tags)).Comentario)
                    Tags(UBound(Tags)).Tag = Split_At(Line, "=", Tags(UBound(Tags)).Info)
                Next
            End If
            Return Tags
        End Function

        ''' <summary>The file's non-blank lines, each without its closing ";".</summary>
        Private Shared Function Get_TagLines(ByVal FileFullPath As String) As List(Of String)
            Dim Lines As New List(Of String)
            For Each Line As String In File.ReadAllLines(FileFullPath)
                Line = Trim(Line)
                If Right(Line, 1) = ";" Then Line = Left(Line, Len(Line) - 1)
                If Line <> "" Then Lines.Add(Line)
            Next
            Return Lines
        End Function

        ''' <summary>The text before the first Separator; the text after it goes to Rest ("" without one).</summary>
        Private Shared Function Split_At(ByVal Line As String, ByVal Separator As String, ByRef Rest As String) As String
            Dim Pos As Integer = InStr(Line, Separator)
            Rest = ""
            If Pos = 0 Then Return Line
            Rest = Mid(Line, Pos + 1)
            Return Left(Line, Pos - 1)
        End Function

    End Class

End Namespace
