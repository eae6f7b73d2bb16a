Imports Outlook = Microsoft.Office.Interop.Outlook
Imports JEmails = Selnefen.MileVex.JEmails

''' <summary>
''' Example caller of 032 Selnefen.MileVex.JEmails (with 002's Selnefen.JLib registry class that it
''' calls) on the Outlook stand-in: the holidays of J_FERIADOS made appointments of the calendar
''' (TrataFeriados; once per pair of years, as the library records in the registry) and the rules'
''' state (GetStateRegras), printed.
'''   JEmailsExample.exe
''' </summary>
Module Program

    Sub Main()
        Application.EnableVisualStyles()
        Dim app As New Outlook.Application()
        JEmails.Principal.Fill_ProgramProperties()
        JEmails.Principal.myApp = app
        JEmails.Principal.TrataFeriados()
        For Each appointment As Outlook.AppointmentItem In app.Session.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderCalendar).Items
            Console.WriteLine("Compromisso: " & Format(appointment.Start, "yyyy-MM-dd") & " " & appointment.Subject & If(appointment.AllDayEvent, " (dia inteiro)", ""))
        Next
        Console.WriteLine("Verificar regras: " & JEmails.Principal.GetStateRegras())
    End Sub

End Module
