''' <summary>
''' Example caller of 004 Document Manager: opens the document search as a program of the suite
''' would, through clsDocuments.InitDocuments.
'''   DocumentManagerExample.exe [ID_UTILIZA] [1 = admin]
''' </summary>
Module Program

    Sub Main(ByVal args() As String)
        Application.EnableVisualStyles()
        Dim docs As New MileVex.JGDocumentManager.clsDocuments
        docs.InitDocuments(If(args.Length > 0, CLng(Val(args(0))), 0), args.Length > 1 AndAlso args(1) = "1")
    End Sub

End Module
