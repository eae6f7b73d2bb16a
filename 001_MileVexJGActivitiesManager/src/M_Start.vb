Imports MileVex.JGWFLib.M_DatabaseIO

''' <summary>
''' Start of the Activities Manager: the settings and database (StartDB), the executant it opens on
''' and whether that user is a partner senior admin from the command line
''' (MileVexJGActivitiesManager.exe [ID_UTILIZA] [1 = partner senior admin]), then the activities
''' window. OK, Cancel and minimise only close the window; Sair (exitApp) ends the program.
''' </summary>
Module M_Start

    Sub Main(ByVal args() As String)
        Application.EnableVisualStyles()
        StartDB()
        If args.Length > 0 Then theStartupID_UTILIZA = CLng(Val(args(0)))
        If args.Length > 1 Then isPARTNER_SENIOR_ADMIN = (args(1) = "1" OrElse args(1).ToUpper() = "TRUE")
        exitApp = False
        Do
            Using f As New Form_Principal
                f.ShowDialog()
            End Using
        Loop Until exitApp
    End Sub

End Module
