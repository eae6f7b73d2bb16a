' Reads program-wide settings from the database through clsSQLT: a row of flag digits turned into
' a Boolean array, an activation code string, and the SMTP entries as a DataTable. Each method
' follows the same order of calls: open a connection with SQLConnectionString, create a command,
' execute a SELECT, check ErrorNumber, log any failure to logPath and close. The Finally block
' repeats the closes so that they also run after an exception. The constructor leaves
' SQLConnectionString and logPath empty, so callers must set both before reading.
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports System
Imports MileVex.o.VO.clsProgProp_VO

Public Class clsDefGerais_DAL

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
    ''' No method in this class sets ErrNumber or ErrDescriprion. Failures go to the log and show up
    ''' only as each method's default return value.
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
    ''' Each character of the trimmed DES text of the DEFGERAIS row becomes one flag, stored at the
    ''' same 1-based index, and index 0 is never filled. For example, DES "101" gives TamanhoCodigo
    ''' 3 and an array of four items with (1)=True, (2)=False, (3)=True. Any character whose Val is
    ''' not exactly 1, such as "2" or a letter, gives False.
    ''' </summary>
    Public Function Read_DefinicoesGeraisServer() As Boolean()

        Dim drClientT As SqlDataReader
        Dim strDefinicoes As String = ""
        Dim SQLT As Util.o.SQLT.clsSQLT = New Util.o.SQLT.clsSQLT
        Read_DefinicoesGeraisServer = Nothing

        Try

            Dim SQLstring As String
            Dim TamanhoCodigo As Long
            Dim dblPointer As Long
            'vai buscar as definicoes ao devido lugar da base de dados e retorna as que interessam a nivel de programa

            Dim rValue As Boolean()
            ' With no row or a failed query, the method returns this one-item array holding False.
            ' It returns Nothing only when an exception is caught.
            ReDim rValue(0)
            SQLstring = "SELECT DES FROM ESCRITOR (NOLOCK) WHERE NOME='DEFGERAIS'"
            SQLT.Go_SqlOpenConnection(_SQLConnectionString)
            If SQLT.dbConnection.State = ConnectionState.Open Then


                If SQLT.Go_SqlCreateCommand(False, 240) = True Then

                    drClientT = SQLT.Go_ExecuteCommand(SQLstring, Util.o.SQLT.clsSQLT.sExecuteType.SELECT)
                    If SQLT.ErrorNumber = 0 Then

                        If drClientT.HasRows = True Then
                            drClientT.Read()
                            strDefinicoes = drClientT("DES")
                            TamanhoCodigo = Len(Trim(strDefinicoes))
                            ReDim rValue(TamanhoCodigo)
                        End If
                        drClientT.Close()
                    Else
                        WriteLog(_logPath, SQLT.ErrorNumber & " - " & SQLT.ErrorDescription, True, False)
                    End If
                    ' The command and the connection are closed here and again in Finally, so on a
                    ' normal run each close call happens twice.
                    SQLT.Go_SqlCloseCommand(False)
                Else
                    WriteLog(_logPath, SQLT.ErrorNumber & " - " & SQLT.ErrorDescription, True, False)
                End If
                SQLT.Go_SqlCloseConnection()
            Else
                WriteLog(_logPath, SQLT.ErrorNumber & " - " & SQLT.ErrorDescription, True, False)
            End If

            'converte os codigos para booleanos
            If TamanhoCodigo > 0 Then
                For dblPointer = 1 To TamanhoCodigo
                    rValue(dblPointer) = CBool(Val(Mid$(strDefinicoes, dblPointer, 1)) = 1)
                Next
            End If

            Read_DefinicoesGeraisServer = rValue

        Catch ex As Exception
            WriteLog(_logPath, ex.ToString, True, False)
        Finally
            SQLT.Go_SqlCloseCommand(False)
            SQLT.Go_SqlCloseConnection()
            SQLT = Nothing
        End Try

    End Function
    ''' <summary>
    ''' Returns the trimmed CODIGO of the first row the server sends back. The query has no WHERE or
    ''' ORDER BY, so if several rows exist, which one comes first is up to SQL Server. The result
    ''' stays "" when there are no rows or any step fails.
    ''' </summary>
    Public Function Read_CodigoActivacao() As String

        Dim SQLT As Util.o.SQLT.clsSQLT = New Util.o.SQLT.clsSQLT
        Read_CodigoActivacao = ""

        Try

            Dim drClientT As SqlDataReader
            Dim SQLstring As String
            SQLstring = "SELECT CODIGO FROM COD_ACT "
            SQLT.Go_SqlOpenConnection(_SQLConnectionString)
            If SQLT.dbConnection.State = ConnectionState.Open Then

                If SQLT.Go_SqlCreateCommand(False, 240) = True Then

                    drClientT = SQLT.Go_ExecuteCommand(SQLstring, Util.o.SQLT.clsSQLT.sExecuteType.SELECT)
                    If SQLT.ErrorNumber = 0 Then
                        If drClientT.HasRows = True Then
                            drClientT.Read()
                            Read_CodigoActivacao = Trim(drClientT("CODIGO"))
                        End If
                        drClientT.Close()
                    Else
                        WriteLog(_logPath, SQLT.ErrorNumber & " - " & SQLT.ErrorDescription, True, False)
                    End If
                    SQLT.Go_SqlCloseCommand(False)
                Else
                    WriteLog(_logPath, SQLT.ErrorNumber & " - " & SQLT.ErrorDescription, True, False)
                End If
                SQLT.Go_SqlCloseConnection()
            Else
                WriteLog(_logPath, SQLT.ErrorNumber & " - " & SQLT.ErrorDescription, True, False)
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
    ''' Returns every ESCRITOR row whose NOME starts with the SMTP prefix, as a two-column DataTable
    ''' with names and descriptions right-trimmed. The method returns Nothing if the open, create or
    ''' execute step fails.
    ''' </summary>
    Public Function Read_SMTPServerData(ByVal cSMTPServerData As o.VO.clsProgProp_VO.sSMTPServerData) As DataTable


        Dim drClientT As SqlDataReader
        Dim SQLT As Util.o.SQLT.clsSQLT = New Util.o.SQLT.clsSQLT
        Dim rValue As DataTable = New DataTable
        Read_SMTPServerData = Nothing

        Try


            Dim SQLstring As String
            ' In LIKE the underscore matches any single character, so NOME only has to begin with
            ' SMTPSERVER and have at least one more character. The trimmed columns have no alias,
            ' so callers read them by position.
            SQLstring = "SELECT rtrim(NOME), rtrim(DES) FROM ESCRITOR WHERE NOME LIKE 'SMTPSERVER_%'"
            SQLT.Go_SqlOpenConnection(_SQLConnectionString)
            If SQLT.dbConnection.State = ConnectionState.Open Then

                If SQLT.Go_SqlCreateCommand(False, 240) = True Then

                    drClientT = SQLT.Go_ExecuteCommand(SQLstring, Util.o.SQLT.clsSQLT.sExecuteType.SELECT)
                    If SQLT.ErrorNumber = 0 Then
                        'carrega a datatable
                        rValue.Load(drClientT)

                        'retorna lista
                        Read_SMTPServerData = rValue
                        drClientT.Close()
                    Else
                        WriteLog(_logPath, SQLT.ErrorNumber & " - " & SQLT.ErrorDescription, True, False)
                    End If
                    SQLT.Go_SqlCloseCommand(False)
                Else
                    WriteLog(_logPath, SQLT.ErrorNumber & " - " & SQLT.ErrorDescription, True, False)
                End If
                SQLT.Go_SqlCloseConnection()
            Else
                WriteLog(_logPath, SQLT.ErrorNumber & " - " & SQLT.ErrorDescription, True, False)
            End If


        Catch ex As Exception
            WriteLog(_logPath, ex.ToString, True, False)
        Finally
            SQLT.Go_SqlCloseCommand(False)
            SQLT.Go_SqlCloseConnection()
            SQLT = Nothing
            ' This clears only the local variable. The function's return value still refers to the
            ' loaded table.
            rValue = Nothing
        End Try

    End Function


    ''' <summary>
    ''' All fields start empty or zero, so every read fails to connect until SQLConnectionString is
    ''' assigned.
    ''' </summary>
    Public Sub New()

        On Error Resume Next
        _SQLConnectionString = ""
        _logPath = ""
        _ErrNumber = 0
        _ErrDescriprion = ""

    End Sub

End Class
