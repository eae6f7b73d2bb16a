''' <summary>
''' Front of the Word tags library (028 and 029 call it): the settings of a run, kept in the
''' module's wt_* fields and so shared by every instance, and Go_WordTags, which finds the tags of
''' ListaInfo2Replace in the document FileFullPath (marking each one's Found) and, with a replace
''' type, puts their values in its place.
''' </summary>
Public Class ClsWordTags

    ''' <summary>0 (Nothing) only finds the tags; UserDefined replaces every occurrence with its value.</summary>
    Public Enum eWordReplaceType
        UserDefined = 2
    End Enum

    Public Enum eWordPrintType
        [Default] = 0
        PrintPreview = 1
        PrintOut = 2
    End Enum

    Public Enum eTags
        AllTagTypes = 0
    End Enum

    ''' <summary>One tag, its value, and whether the document holds it. Lists are used from index 1.</summary>
    Public Structure tListaTags2Replace
        Dim Tag2Replace As String
        Dim Info2Replace As String
        Dim Found As Boolean
    End Structure

    Public Shared Property LogPath As String
        Get
            Return wt_LogPath
        End Get
        Set(value As String)
            wt_LogPath = value
        End Set
    End Property

    Public Shared Property FileFullPath As String
        Get
            Return wt_FileFullPath
        End Get
        Set(value As String)
            wt_FileFullPath = value
        End Set
    End Property

    Public Shared Property SaveReplacedDoc As Boolean
        Get
            Return wt_SaveReplacedDoc
        End Get
        Set(value As Boolean)
            wt_SaveReplacedDoc = value
        End Set
    End Property

    Public Shared Property WordPrintType As eWordPrintType
        Get
            Return wt_WordPrintType
        End Get
        Set(value As eWordPrintType)
            wt_WordPrintType = value
        End Set
    End Property

    Public Shared Property TagsType As eTags
        Get
            Return wt_TagsType
        End Get
        Set(value As eTags)
            wt_TagsType = value
        End Set
    End Property

    Public Shared Property ReplaceType As eWordReplaceType
        Get
            Return wt_ReplaceType
        End Get
        Set(value As eWordReplaceType)
            wt_ReplaceType = value
        End Set
    End Property

    Public Shared Property ListaInfo2Replace As tListaTags2Replace()
        Get
            Return wt_ListaInfo2Replace
        End Get
        Set(value As tListaTags2Replace())
            wt_ListaInfo2Replace = value
        End Set
    End Property

    Public Shared Property CloseDocument As Boolean
        Get
            Return wt_CloseDocument
        End Get
        Set(value As Boolean)
            wt_CloseDocument = value
        End Set
    End Property

    ''' <summary>The number of tags found; -1 when the document is missing or on error, 0 when aborted.</summary>
    Public Shared Function Go_WordTags() As Integer
        Return Go_WordTagsInDoc(wt_FileFullPath, wt_ListaInfo2Replace, wt_ReplaceType, wt_SaveReplacedDoc, wt_WordPrintType, wt_FilePathSaveAs, wt_FileNameSaveAs, wt_CloseDocument)
    End Function

End Class
