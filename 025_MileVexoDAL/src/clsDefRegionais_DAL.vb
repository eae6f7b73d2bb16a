' Reads a set of regional settings into a DataTable through clsSQLT. It uses the same order of
' calls as the other readers: open a connection, create a command, execute, check ErrorNumber,
' load the rows, then close the command and connection again in Finally. The constructor assigns
' nothing, so SQLConnectionString and logPath remain Nothing until the caller sets them.
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports System
Imports MileVex.o.VO.clsProgProp_VO

Public Class clsDefRegionais_DAL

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
    ''' Returns Nothing unless the command runs with ErrorNumber 0. Only then is a new DataTable
    ''' created and filled from the reader.
    ''' </summary>
    Public Function Read_DefinicoesRegionais() As DataTable

        Dim SQLT As Util.o.SQLT.clsSQLT = New Util.o.SQLT.clsSQLT

        Read_DefinicoesRegionais = Nothing

        Try

            Dim drClientT As SqlDataReader
            'vai buscar os dados ao servidor
            Dim SQLstring As String = ""

            SQLT.Go_SqlOpenConnection(_SQLConnectionString)
            If SQLT.dbConnection.State = ConnectionState.Open Then

                If SQLT.Go_SqlCreateCommand(False, 240) = True Then

                    drClientT = SQLT.Go_ExecuteCommand(SQLstring, Util.o.SQLT.clsSQLT.sExecuteType.SELECT)
                    If SQLT.ErrorNumber = 0 Then
                        'carrega a datatable
                        Read_DefinicoesRegionais = New DataTable
                        Read_DefinicoesRegionais.Load(drClientT)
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
            ' The exception text is logged and the result stays Nothing. The Finally below still
            ' closes the command and the connection.
            WriteLog(_logPath, ex.ToString, True, False)
        Finally
            SQLT.Go_SqlCloseCommand(False)
            SQLT.Go_SqlCloseConnection()
            SQLT = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Unlike the other DAL classes, the constructor leaves the string fields at Nothing rather
    ''' than "".
    ''' </summary>
    Public Sub New()

    End Sub

End Class
