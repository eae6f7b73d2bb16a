Imports Microsoft.SqlServer.Server
Imports System.Data.SqlTypes

Public Class UserDefinedFunctions
    Const CHAVE As String = "CHAVE_SECRETA_AQUI"

    ''' <summary>The programs' own Cifrar (022's M_Cifrar, built into this assembly), so that the
    ''' function reads and writes the values as the suite stores them.</summary>
    <SqlFunction()> _
    Public Shared Function Cifra(ByVal Palavra As String) As SqlString
        Return New SqlString(M_Cifrar.Cifrar(Palavra))
    End Function

End Class
