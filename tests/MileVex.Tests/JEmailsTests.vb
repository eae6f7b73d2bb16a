Imports NUnit.Framework
Imports System.Windows.Forms
Imports JEmails = Selnefen.MileVex.JEmails
Imports Outlook = Microsoft.Office.Interop.Outlook

' 032 JEmails, the older e-mail filing library, called as the add-in's .2 version called it: the
' rules' state, the users' entrance rules and the holidays put in Outlook's calendar.
<TestFixture>
Public Class JEmailsTests
    Inherits TestBase

    ''' <summary>
    ''' One Outlook session for the whole fixture; Start hands it to the library through myApp.
    ''' </summary>
    Private App As New Outlook.Application()

    <OneTimeSetUp>
    Public Sub Start()
        ' The properties must load before any other library call in these tests.
        Assert.IsTrue(JEmails.Principal.Fill_ProgramProperties())
        JEmails.Principal.myApp = App
    End Sub

    <Test>
    Public Sub Properties_AreRead_FromAConnectionStringWithNoFinalSemicolon()
        Dim cnn As String = ConnectionString()
        ' The key as the library's Registry class names it, so that Mono's registry shows it the
        ' change.
        Using key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\SELNEFEN\MILEVEX\")
            ' Drops the final semicolon to check that the last key=value pair is still parsed. The
            ' Finally block writes the original string back for the other tests.
            key.SetValue("ConnectionString", cnn.TrimEnd(";"c))
            Try
                Assert.IsTrue(JEmails.Principal.Fill_ProgramProperties())
                Assert.AreEqual("milevex", JEmails.Principal.PP.Password)
            Finally
                key.SetValue("ConnectionString", cnn)
            End Try
        End Using
    End Sub

    <Test>
    Public Sub StateOfTheRules_IsReadBackAsItWasWritten()
        ' Each state is read back right after it is written, in both directions.
        JEmails.Principal.SetStateRegras(False)
        Assert.IsFalse(JEmails.Principal.GetStateRegras())
        JEmails.Principal.SetStateRegras(True)
        Assert.IsTrue(JEmails.Principal.GetStateRegras())
    End Sub

    <Test>
    Public Sub RulesOnEntrance_AreOnForAUserWhoseSettingIsOne_AndOffOtherwise()
        ' Rule 1 is on for the user whose value is 1 and off for the user whose value is 0.
        Exec("INSERT INTO DEF_MILEVEXEMAILS (ID_UTILIZADOR, NR_REGRAJEMAILS, VALOR_REGRAJEMAILS) VALUES (3201, 1, 1), (3202, 1, 0)")
        Assert.IsTrue(JEmails.Principal.CheckRulesOnEntrance(3201))
        Assert.IsFalse(JEmails.Principal.CheckRulesOnEntrance(3202))
    End Sub

    <Test>
    Public Sub Holidays_OfThisYearAndTheNext_BecomeAppointments_OnlyOnce()
        ' The registry flag for a year pair such as this year/next year marks holidays already
        ' handled. Both pairs are cleared so that the first run adds appointments.
        Dim years As String = Today.Year & "/" & (Today.Year + 1), lastYears As String = (Today.Year - 1) & "/" & Today.Year
        Using key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\Selnefen\Milevex")
            key.DeleteValue("MilevexEmails_" & years, False)
            key.DeleteValue("MilevexEmails_" & lastYears, False)
        End Using
        ' Only this year's and next year's holidays are in range; the 2001 row is ignored.
        Exec("INSERT INTO J_FERIADOS (DATA, DES, TIPO) VALUES ('" & Today.Year & "-12-25', 'Natal', 'N'), ('" & (Today.Year + 1) & "-06-13', 'Santo Antonio', 'L'), ('2001-01-01', 'Ano novo', 'N')")
        Dim t = AnswerMessageBoxes(DialogResult.OK)
        JEmails.Principal.TrataFeriados()
        ' The second run finds the pair's flag and adds nothing, so the calendar holds 2 items.
        JEmails.Principal.TrataFeriados()
        t.Stop()
        Dim calendar = App.Session.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderCalendar).Items.Cast(Of Outlook.AppointmentItem).ToList()
        Assert.AreEqual({"Feriado Nacional - Natal", "Feriado Local - Santo Antonio"}, calendar.Select(Function(a) a.Subject).ToArray())
        ' Type 'N' gives an all-day appointment and type 'L' does not.
        Assert.AreEqual({True, False}, calendar.Select(Function(a) a.AllDayEvent).ToArray())
        Assert.AreEqual(New Date(Today.Year, 12, 25), calendar(0).Start)

        ' Run last year as well (its pair's flag set): only next year's holidays are new.
        Using key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\Selnefen\Milevex")
            key.DeleteValue("MilevexEmails_" & years, False)
            key.SetValue("MilevexEmails_" & lastYears, "1")
        End Using
        JEmails.Principal.TrataFeriados()
        ' After this third run the calendar holds 3 items.
        Assert.AreEqual(3, App.Session.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderCalendar).Items.Count)
    End Sub

End Class
