Imports System.Data.SqlClient


Public Class clsUtilCPostal
'--declaração variaveis globais

End Class
