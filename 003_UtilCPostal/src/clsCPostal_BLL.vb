Imports System.Data.SqlClient


''' <summary>
''' Declares no members, so its instances hold no state or behaviour.
''' </summary>
Public Class clsCPostal_BLL

End Class
