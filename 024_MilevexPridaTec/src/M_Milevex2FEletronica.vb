Imports MileVex.SAFTPT2XML
Module M_Milevex2FEletronica
    Private Function Fill_FEletronica() As Boolean
        Try
            ' Sets False first, so a caught exception also returns False.
            Fill_FEletronica = False


        Catch EXT As Exception
            ' Logs the full exception text, with stack trace, instead of rethrowing.
            WriteLog(EXT.ToString, Util.o.Log.clsMain.eLogtype.Report, False)
        End Try
    End Function
End Module
