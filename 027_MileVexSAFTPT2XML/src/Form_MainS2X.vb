''' <summary>
''' Main form class of the program; its body declares no members.
''' </summary>
Public Class Form_MainS2X

End Class
