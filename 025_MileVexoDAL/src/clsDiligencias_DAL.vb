' Writes DET records inside a transaction through clsSQLT. Write_Diligencia inserts a new DET row
' under the next ID_DET and, depending on TIPO, a TAREFAS or ACTOS row that points back to it. It
' commits only if every insert reported ErrorNumber 0 and otherwise rolls back, so a DET row is
' never left without its link. Write_Diligencia_ValorTotal updates VALORTOTAL on an existing row
' with the same commit-or-rollback rule. Both methods return the ID_DET on success and 0 on any
' failure, and callers must set SQLConnectionString first.
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports System
Imports MileVex.o.VO.clsProgProp_VO
Imports MileVex.o.VO.clsDiligencias_VO.clsDiligenciasData_VO
Imports MileVex.o.VO.clsDiligencias_VO

Public Class clsDiligencias_DAL

    Private _SQLConnectionString As String
    Private _logPath As String
    Private _ErrNumber As Long
    Private _ErrDescriprion As String

    Public Property SQLConnectionString() As String
        Get
            Return _SQLConnectionString
        End Get
        Set(ByVal value As String)
            _SQLConnectionString = value
        End Set
    End Property
    Public Property logPath() As String
        Get
            Return _logPath
        End Get
        Set(ByVal value As String)
            _logPath = value
        End Set
    End Property
    ''' <summary>
    ''' Neither write method sets this property. They report failure only through a 0 return value
    ''' and the log.
    ''' </summary>
    Public Property ErrNumber() As Long
        Get
            Return _ErrNumber
        End Get
        Set(ByVal value As Long)
            _ErrNumber = value
        End Set
    End Property

    Public Property ErrDescriprion() As String

        Get
            Return _ErrDescriprion
        End Get
        Set(ByVal value As String)
            _ErrDescriprion = value
        End Set
    End Property

    ''' <summary>
    ''' Only a VO with ID_DET = 0 is inserted. A non-zero ID_DET leaves allOK False, so the method
    ''' rolls back and returns 0 without writing anything.
    ''' </summary>
    Public Function Write_Diligencia(ByVal cDiligenciaData_VO As clsDiligenciasData_VO) As Long

        Dim SQLT As Util.o.SQLT.clsSQLT = New Util.o.SQLT.clsSQLT
        Dim allOK As Boolean
        Dim Id_Det As Long
        Write_Diligencia = 0
        Try
            Dim SQLstring As String = ""

            SQLT.Go_SqlOpenConnection(_SQLConnectionString)
            If SQLT.dbConnection.State = ConnectionState.Open Then

                If SQLT.Go_SqlCreateCommand(True, 240) = True Then

                    'verifica se ja existe o registo

                    If cDiligenciaData_VO.ID_DET = 0 Then

                        ' The next ID is taken on the same SQLT after the command whose work is
                        ' later committed or rolled back. A result of 0 or less skips the insert,
                        ' and the transaction is rolled back.
                        Id_Det = SQLT.Go_GetNextValue("DET", "ID_DET", "+")
                        SQLstring = "INSERT INTO DET (ID_DET, ID_T_DET, ID_PESSOA, ID_DET_T_T, ID_OBS, TIPO, DES, ID_TEMPO, DURACAOTOTAL, VALORTOTAL, T1DATAHORA, T2DATAHORA, T3DATAHORA, T4DATAHORA, DATAHORA, NOT_RELEVANT) VALUES (@ID_DET, @ID_T_DET, @ID_PESSOA, @ID_DET_T_T, @ID_OBS, @TIPO, @DES, @ID_TEMPO, @DURACAOTOTAL, @VALORTOTAL, @T1DATAHORA, @T2DATAHORA, @T3DATAHORA, @T4DATAHORA, @DATAHORA, @NOT_RELEVANT)"

                        If Id_Det > 0 Then
                            ' The same command object is reused for the DET insert and the link
                            ' insert, so its parameters are cleared each time to drop the previous
                            ' statement's values.
                            SQLT.dbcommand.Parameters.Clear()
                            SQLT.dbcommand.Parameters.AddWithValue("@ID_DET", Id_Det)
                            SQLT.dbcommand.Parameters.AddWithValue("@ID_T_DET", cDiligenciaData_VO.ID_T_DET)
                            SQLT.dbcommand.Parameters.AddWithValue("@ID_PESSOA", cDiligenciaData_VO.ID_PESSOA)
                            SQLT.dbcommand.Parameters.AddWithValue("@ID_DET_T_T", cDiligenciaData_VO.ID_DET_T_T)
                            ' ID_OBS is always written as 0, whatever the VO holds.
                            SQLT.dbcommand.Parameters.AddWithValue("@ID_OBS", 0)
                            SQLT.dbcommand.Parameters.AddWithValue("@TIPO", cDiligenciaData_VO.TIPO)
                            ' The description goes through Cifrar with False and is then trimmed
                            ' before it is stored.
                            SQLT.dbcommand.Parameters.AddWithValue("@DES", Trim(Cifrar(cDiligenciaData_VO.Des, False)))
                            SQLT.dbcommand.Parameters.AddWithValue("@ID_TEMPO", cDiligenciaData_VO.ID_TEMPO)
                            SQLT.dbcommand.Parameters.AddWithValue("@DURACAOTOTAL", cDiligenciaData_VO.DURACAOTOTAL)
                            SQLT.dbcommand.Parameters.AddWithValue("@VALORTOTAL", cDiligenciaData_VO.VALORTOTAL)
                            SQLT.dbcommand.Parameters.AddWithValue("@T1DATAHORA", cDiligenciaData_VO.T1DATAHORA)
                            SQLT.dbcommand.Parameters.AddWithValue("@T2DATAHORA", cDiligenciaData_VO.T2DATAHORA)
                            SQLT.dbcommand.Parameters.AddWithValue("@T3DATAHORA", cDiligenciaData_VO.T3DATAHORA)
                            SQLT.dbcommand.Parameters.AddWithValue("@T4DATAHORA", cDiligenciaData_VO.T4DATAHORA)
                            SQLT.dbcommand.Parameters.AddWithValue("@DATAHORA", cDiligenciaData_VO.DATAHORA)
                            SQLT.dbcommand.Parameters.AddWithValue("@NOT_RELEVANT", cDiligenciaData_VO.NOT_RELEVANT)
                            ' The returned value is ignored; success is read only from ErrorNumber
                            ' afterwards.
                            SQLT.Go_ExecuteCommand(SQLstring, Util.o.SQLT.clsSQLT.sExecuteType.INSERT)

                            If SQLT.ErrorNumber = 0 Then
                                allOK = True
                            End If

                            If allOK Then

                                Dim Id_Tarefa_Acto As Long

                                ' TarefaNaoRegistada adds a TAREFAS row with ID_PASTA, and
                                ' ActoRegistado adds an ACTOS row with ID_PROC; both take
                                ' ID_PastaProcesso. Any other TIPO writes the DET row alone, and
                                ' allOK stays True so that row is committed.
                                If cDiligenciaData_VO.TIPO = eTarefaActo.TarefaNaoRegistada Then


                                    Id_Tarefa_Acto = SQLT.Go_GetNextValue("TAREFAS", "ID_TAREFA", "+")

                                    SQLstring = "INSERT INTO TAREFAS (ID_TAREFA, ID_PASTA, ID_DET) VALUES (@ID_TAREFA, @ID_PASTA, @ID_DET )"

                                    If Id_Det > 0 Then
                                        SQLT.dbcommand.Parameters.Clear()
                                        SQLT.dbcommand.Parameters.AddWithValue("@ID_TAREFA", Id_Tarefa_Acto)
                                        SQLT.dbcommand.Parameters.AddWithValue("@ID_PASTA", cDiligenciaData_VO.ID_PastaProcesso)
                                        SQLT.dbcommand.Parameters.AddWithValue("@ID_DET", Id_Det)
                                        SQLT.Go_ExecuteCommand(SQLstring, Util.o.SQLT.clsSQLT.sExecuteType.INSERT)

                                        ' If the link insert fails, allOK is reset so that the
                                        ' commit step below also rolls back the DET row.
                                        If SQLT.ErrorNumber <> 0 Then
                                            allOK = False
                                        End If

                                    End If

                                ElseIf cDiligenciaData_VO.TIPO = eTarefaActo.ActoRegistado Then

                                    'insere o acto

                                    Id_Tarefa_Acto = SQLT.Go_GetNextValue("ACTOS", "ID_ACTO", "+")

                                    SQLstring = "INSERT INTO ACTOS (ID_ACTO, ID_PROC, ID_DET) VALUES (@ID_ACTO, @ID_PROC, @ID_DET )"

                                    If Id_Det > 0 Then
                                        SQLT.dbcommand.Parameters.Clear()
                                        SQLT.dbcommand.Parameters.AddWithValue("@ID_ACTO", Id_Tarefa_Acto)
                                        SQLT.dbcommand.Parameters.AddWithValue("@ID_PROC", cDiligenciaData_VO.ID_PastaProcesso)
                                        SQLT.dbcommand.Parameters.AddWithValue("@ID_DET", Id_Det)
                                        SQLT.Go_ExecuteCommand(SQLstring, Util.o.SQLT.clsSQLT.sExecuteType.INSERT)

                                        If SQLT.ErrorNumber <> 0 Then
                                            allOK = False
                                        End If

                                    End If


                                End If

                            End If


                        End If

                    End If


                    ' This is the only place the transaction ends. A commit returns the new
                    ' ID_DET, and a rollback leaves the result at 0.
                    If allOK Then

                        SQLT.Go_SqlCommitTransaction()
                        Write_Diligencia = Id_Det

                    Else
                        SQLT.Go_SqlRollBackTransaction()
                    End If

                    SQLT.Go_SqlCloseCommand(False)
                Else
                    WriteLog(_logPath, SQLT.ErrorNumber & " - " & SQLT.ErrorDescription, True, False)
                End If

            End If


        Catch ex As Exception
            WriteLog(_logPath, ex.ToString, True, False)
        Finally
            SQLT.Go_SqlCloseCommand(False)
            SQLT.Go_SqlCloseConnection()
            SQLT = Nothing
        End Try

    End Function
    ''' <summary>
    ''' An Id_Det of 0 or less skips the update and rolls back, returning 0. Otherwise the method
    ''' returns Id_Det after the commit. Success is judged only by ErrorNumber, not by how many rows
    ''' changed.
    ''' </summary>
    Public Function Write_Diligencia_ValorTotal(ByVal Id_Det As Long, ByVal ValorTotal As Double) As Long

        Dim SQLT As Util.o.SQLT.clsSQLT = New Util.o.SQLT.clsSQLT
        Dim allOK As Boolean
        Write_Diligencia_ValorTotal = 0
        Try
            Dim SQLstring As String = ""

            SQLT.Go_SqlOpenConnection(_SQLConnectionString)
            If SQLT.dbConnection.State = ConnectionState.Open Then

                If SQLT.Go_SqlCreateCommand(True, 240) = True Then

                    'verifica se ja existe o registo

                    If Id_Det > 0 Then

                        SQLstring = "UPDATE DET  SET VALORTOTAL = @VALORTOTAL WHERE ID_DET = @ID_DET"

                        SQLT.dbcommand.Parameters.Clear()
                        SQLT.dbcommand.Parameters.AddWithValue("@VALORTOTAL", ValorTotal)
                        SQLT.dbcommand.Parameters.AddWithValue("@ID_DET", Id_Det)
                        SQLT.Go_ExecuteCommand(SQLstring, Util.o.SQLT.clsSQLT.sExecuteType.INSERT)

                        If SQLT.ErrorNumber = 0 Then
                            allOK = True
                        End If
                    End If


                    If allOK Then

                        SQLT.Go_SqlCommitTransaction()
                        Write_Diligencia_ValorTotal = Id_Det

                    Else
                        SQLT.Go_SqlRollBackTransaction()
                    End If

                    SQLT.Go_SqlCloseCommand(False)
                Else
                    WriteLog(_logPath, SQLT.ErrorNumber & " - " & SQLT.ErrorDescription, True, False)
                End If

            End If


        Catch ex As Exception
            WriteLog(_logPath, ex.ToString, True, False)
        Finally
            SQLT.Go_SqlCloseCommand(False)
            SQLT.Go_SqlCloseConnection()
            SQLT = Nothing
        End Try

    End Function

    ''' <summary>
    ''' All fields start empty or zero, so callers must assign SQLConnectionString before writing.
    ''' </summary>
    Public Sub New()

        On Error Resume Next
        _SQLConnectionString = ""
        _logPath = ""
        _ErrNumber = 0
        _ErrDescriprion = ""

    End Sub

End Class
