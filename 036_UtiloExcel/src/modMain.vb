''' <summary>
''' Holds assembly-wide shared fields (a main form reference plus file, layout and logging values)
''' that any code can overwrite; until assigned, they stay Nothing or zero.
''' </summary>
Module modMain
    Public f As Util.o.Excel.Frm_Main
    Public xls_FilePath As String
    Public xls_FileName As String
    Public xls_Orientation As Int32
    Public xls_StartLine As Int32
    Public xls_StartColumn As Int32
    Public xls_PoweredByText As String
    Public xls_Log_LogPath As String
    Public xls_Log_LoginUser As String
    Public xls_Log_IdUser As Int64
End Module
