Imports System.Data.SqlClient


''' <summary>
''' Has no members, so it adds nothing beyond what Object provides.
''' </summary>
Public Class clsCPostal_DAL
End Class
