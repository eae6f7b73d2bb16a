' Writes diligence records through the data layer, either from a filled data object or built from
' a diligence type, and updates the total value of a record. SQLConnectionString is passed to the
' data layer on each call, and LogPath sets where errors are logged. Each public method that fails
' logs the error, shows it in a message box and returns 0.
Imports MileVex.o.VO.clsDiligencias_VO
Imports Util.o.Log.clsMain

Public Class clsDiligencias_BLL

    Private _SQLConnectionString As String
    Private _LogPath As String

    Public Property SQLConnectionString() As String
        Get
            Return _SQLConnectionString
        End Get
        Set(ByVal value As String)
            _SQLConnectionString = value
        End Set
    End Property

    Public Property LogPath() As String
        Get
            Return _LogPath
        End Get
        Set(ByVal value As String)
            _LogPath = value
        End Set
    End Property

    Private Function ValidateInfo(cDiligencia_VO As clsDiligenciasData_VO) As Long
        Dim iResult As Long = 0
        'verificar se as infos são validas
        Try
            MsgBox("Validate Info Diligencias!!")
        Catch ex As Exception
            WriteLog(_LogPath, ex.ToString, eLogtype.Error, False)
            MsgBox(ex.ToString)
        End Try
        Return iResult
    End Function

    ''' <summary>
    ''' Returns the data layer's result for the write, or 0 when the write throws.
    ''' </summary>
    Public Function Set_Diligencia(cDiligencia_VO As clsDiligenciasData_VO) As Long
        Dim cDataProvider = New MileVex.o.DAL.clsDiligencias_DAL
        Set_Diligencia = Nothing
        Try
            cDataProvider.SQLConnectionString = _SQLConnectionString
            Set_Diligencia = cDataProvider.Write_Diligencia(cDiligencia_VO)
        Catch ex As Exception
            WriteLog(_LogPath, ex.ToString, eLogtype.Error, False)
            MsgBox(ex.ToString)
        Finally
            cDataProvider = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Builds a new record from the first row of the type. Only the description, person, owner id,
    ''' type id, kind and two timestamps carry data; the other fields are zero, empty or Nothing.
    ''' </summary>
    Public Function Set_DiligenciaFromIdTdet(IdTDet As Long, IdPessoa As Long, IdPasta As Long, IdProcesso As Long) As Long
        Dim cDataProvider = New MileVex.o.DAL.clsDiligencias_DAL
        Dim cTdetBLL = New MileVex.o.BLL.clsTDiligencias_BLL
        Dim dtInfo As DataTable
        Dim cDiligencia_VO = New clsDiligenciasData_VO
        Set_DiligenciaFromIdTdet = 0
        Try
            cDataProvider.SQLConnectionString = _SQLConnectionString
            cTdetBLL.SQLConnectionString = _SQLConnectionString
            ' An empty result makes Rows(0) throw, which is caught, and the method returns 0.
            dtInfo = cTdetBLL.Get_TDiligencia(IdTDet)
            cDiligencia_VO.Des = dtInfo.Rows(0).Item("DES")
            cDiligencia_VO.DURACAOTOTAL = 0
            cDiligencia_VO.ID_DET = 0
            cDiligencia_VO.ID_DET_T_T = 0
            ' A process id above zero takes precedence over the folder id and sets TIPO to 2;
            ' otherwise the folder id is used with TIPO 1. Example: IdProcesso 0 and IdPasta 17
            ' give the id 17 and TIPO 1.
            cDiligencia_VO.ID_PastaProcesso = IIf(IdProcesso > 0, IdProcesso, IdPasta)
            cDiligencia_VO.ID_PESSOA = IdPessoa
            cDiligencia_VO.ID_TEMPO = 0
            cDiligencia_VO.ID_T_DET = IdTDet
            cDiligencia_VO.NOT_RELEVANT = 0
            cDiligencia_VO.Observacoes = ""
            ' The current local time as a 14-character string: a four-digit year, then a two-digit
            ' month, day, 24-hour hour and minute, with the seconds always 00. T3DATAHORA gets the
            ' same format.
            cDiligencia_VO.T1DATAHORA = Year(Now).ToString.PadLeft(4, "0") & Month(Now).ToString.PadLeft(2, "0") & _
                        Day(Now).ToString.PadLeft(2, "0") & Hour(Now).ToString.PadLeft(2, "0") & _
                        Minute(Now).ToString.PadLeft(2, "0") & "00"

            cDiligencia_VO.T3DATAHORA = Year(Now).ToString.PadLeft(4, "0") & Month(Now).ToString.PadLeft(2, "0") & _
                        Day(Now).ToString.PadLeft(2, "0") & Hour(Now).ToString.PadLeft(2, "0") & _
                        Minute(Now).ToString.PadLeft(2, "0") & "00"

            cDiligencia_VO.TIPO = IIf(IdProcesso > 0, 2, 1)
            cDiligencia_VO.VALORTOTAL = Nothing
            Set_DiligenciaFromIdTdet = cDataProvider.Write_Diligencia(cDiligencia_VO)
        Catch ex As Exception
            WriteLog(_LogPath, ex.ToString, eLogtype.Error, False)
            MsgBox(ex.ToString)
        Finally
            cDataProvider = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the data layer's result for updating the total of record Id_Det, or 0 when the write
    ''' throws.
    ''' </summary>
    Public Function Set_Diligencia_ValorTotal(ByVal Id_Det As Long, ByVal ValorTotal As Double) As Long
        Dim cDataProvider = New MileVex.o.DAL.clsDiligencias_DAL
        Set_Diligencia_ValorTotal = Nothing
        Try
            cDataProvider.SQLConnectionString = _SQLConnectionString
            Set_Diligencia_ValorTotal = cDataProvider.Write_Diligencia_ValorTotal(Id_Det, ValorTotal)
        Catch ex As Exception
            WriteLog(_LogPath, ex.ToString, eLogtype.Error, False)
            MsgBox(ex.ToString)
        Finally
            cDataProvider = Nothing
        End Try
    End Function

End Class
