''' <summary>
''' What VSTO generates for an add-in: the factory and the add-in's instance, set as the add-in
''' is made and initialised.
''' </summary>
Friend NotInheritable Class Globals
    Friend Shared Property Factory As Global.Microsoft.Office.Tools.Outlook.Factory
    Friend Shared Property PribeTec As PribeTec
End Class
