' Removes a cost entry and its linked records through clsValores_DAL, and decides from dates
' whether a cost entry may still be changed. Each method creates its own DAL objects and gives
' them the connection string stored in SQLConnectionString, so that property must be set before
' any call. logPath is where caught exceptions are written. Errors are caught inside each method,
' written to the log and shown in a message box, and the method then returns False.
Imports MileVex.o.VO
Imports MileVex.o.DAL
Imports Util.o.Log

Public Class clsDelete_BLL

#Region "Properties"

    Private _SQLConnectionString As String
    Public Property SQLConnectionString() As String
        Get
            Return _SQLConnectionString
        End Get
        Set(ByVal value As String)
            _SQLConnectionString = value
        End Set
    End Property

    Private _logPath As String
    Public Property logPath() As String
        Get
            Return _logPath
        End Get
        Set(ByVal value As String)
            _logPath = value
        End Set
    End Property

    Private _ErrNumber As Long
    Public Property ErrNumber() As Long
        Get
            Return _ErrNumber
        End Get
        Set(ByVal value As Long)
            _ErrNumber = value
        End Set
    End Property

    Private _ErrDescriprion As String
    Public Property ErrDescriprion() As String
        Get
            Return _ErrDescriprion
        End Get
        Set(ByVal value As String)
            _ErrDescriprion = value
        End Set
    End Property

#End Region

#Region "Delete"

    Private Function Go_SafeDelete(ByVal Table As String, ByVal where As String) As Boolean

    End Function

#End Region

#Region "GET atributos"

    ''' <summary>
    ''' Decides from dates whether cost IdCusto may be changed. A new entry (IdCusto 0) or a
    ''' configured day count of 0 is always allowed. Otherwise the reference day is the later of
    ''' today and the latest invoice date. Editing is allowed when the cost date equals that day or
    ''' lies at least NrDiasEditar days after it. With NrDiasEditar 5 and reference day D, dates D
    ''' and D+5 onward pass, and D+1 to D+4 do not.
    ''' </summary>
    Private Function Get_AllowChangingValoresCobrarData(ByVal IdCusto As Long, ByVal IdUtilizadorCorrente As Long) As Boolean
        Dim MyDAL As New clsEscritor_DAL
        Dim MyDalFact As New clsFacturas_DAL
        Dim MyDALMov As New clsValores_DAL
        Get_AllowChangingValoresCobrarData = False
        Try
            MyDAL.SQLConnectionString = _SQLConnectionString
            MyDalFact.SQLConnectionString = _SQLConnectionString
            MyDALMov.SQLConnectionString = _SQLConnectionString
            If IdCusto = 0 Then
                Get_AllowChangingValoresCobrarData = True
            Else
                Dim NrDiasEditar As Integer = MyDAL.Read_NrDiasEdicaoValores
                If NrDiasEditar = 0 Then
                    Get_AllowChangingValoresCobrarData = True
                Else
                    ' Dates are kept as yyyy-MM-dd strings, so the plain string comparisons below
                    ' order them chronologically.
                    Dim DataAtual As String = Now.ToString("yyyy-MM-dd")

                    Dim DataUltFact As String = MyDalFact.Read_MAXDataFacturas
                    DataUltFact = Format(CDate(DataUltFact), "yyyy-MM-dd")

                    If DataAtual < DataUltFact Then DataAtual = DataUltFact

                    Dim DataValor As String = MyDALMov.Read_Custo_Data(IdCusto)
                    DataValor = Format(CDate(DataValor), "yyyy-MM-dd")

                    If (DataValor >= Format(CDate(DataAtual).AddDays(NrDiasEditar), "yyyy-MM-dd")) Or (DataValor = DataAtual) Then
                        Get_AllowChangingValoresCobrarData = True
                    End If
                End If
            End If
        Catch ex As Exception
            WriteLog(_logPath, ex.ToString, clsMain.eLogtype.Erro, False)
            MsgBox(ex.ToString)
        Finally
            MyDAL = Nothing
            MyDalFact = Nothing
            MyDALMov = Nothing
        End Try
    End Function

#End Region

#Region "Delete"

    ''' <summary>
    ''' Deletes the cost and the rows that depend on it in a fixed order: its movement rows, then
    ''' the R_PAS_CU, R_DET_CU and CUSTOAUX rows, and the CUSTOS row last. Returns True only if
    ''' every step succeeded. Earlier deletions are not undone when a later one fails.
    ''' </summary>
    Public Function ApagarValor(ByVal IdCusto As Long, ByVal RemoveLevelAs As Integer) As Boolean
        Dim MyDAL As New clsValores_DAL
        ApagarValor = False
        Try
            MyDAL.SQLConnectionString = _SQLConnectionString
            Dim ApagarOK As Boolean = True
            Dim dsMov As DataTable
            dsMov = MyDAL.Read_IdMOV_lst(IdCusto)
            ' A failed movement delete does not stop the loop, so the remaining movements are
            ' still attempted, but it blocks every later step.
            For Each row As DataRow In dsMov.Rows
                If Not MyDAL.Delete_MOV(row("ID_MOV")) Then ApagarOK = False
            Next

            If ApagarOK Then
                If Not MyDAL.Delete_R_PAS_CU(IdCusto) Then
                    ApagarOK = False
                End If
            End If

            If ApagarOK Then
                If Not MyDAL.Delete_R_DET_CU(IdCusto) Then
                    ApagarOK = False
                End If
            End If

            If ApagarOK Then
                If Not MyDAL.Delete_CUSTOAUX(IdCusto) Then
                    ApagarOK = False
                End If
            End If

            If ApagarOK Then
                If Not MyDAL.Delete_CUSTOS(IdCusto) Then
                    ApagarOK = False
                End If
            End If

            If ApagarOK Then
                ApagarValor = True
            End If
        Catch ex As Exception
            WriteLog(_logPath, ex.ToString, clsMain.eLogtype.Erro, False)
            MsgBox(ex.ToString)
        Finally
            MyDAL = Nothing
        End Try
    End Function

#End Region

End Class
