Imports MileVex.o.VO.clsClientes_VO
Imports System.Data
Imports MileVex.o.DAL
Imports Util.o.Log

''' <summary>
''' Lists clients with decoded names, an optional search filter and an optional leading placeholder
''' row.
''' </summary>
Public Class clsClientes_BLL

#Region "Properties"

    Private _SQLConnectionString As String    'Ligação à Base de Dados


    ''' <summary>
    ''' Ligação à Base de Dados
    ''' </summary>
    ''' <value>Ligação à Base de Dados</value>
    ''' <returns>Ligação à Base de Dados</returns>
    Public Property SQLConnectionString() As String
        Get
            Return _SQLConnectionString
        End Get
        Set(ByVal Value As String)
            _SQLConnectionString = Value
        End Set
    End Property
    Private _LogPath As String
    ''' <summary>
    ''' Localização do ficheiro de log
    ''' </summary>
    ''' <value>Localização do ficheiro de log</value>
    ''' <returns>Localização do ficheiro de log</returns>
    Public Property LogPath() As String
        Get
            Return _LogPath
        End Get
        Set(ByVal value As String)
            _LogPath = value
        End Set
    End Property
#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Obter a lista de Clientes
    ''' </summary>
    ''' <param name="cClientesFind">Critérios de Pesquisa de Clientes</param>
    ''' <returns>Listagem de Clientes</returns>
    Public Function Get_Clientes_Lst(ByVal cClientesFind As clsClientesFind_VO, Optional ByVal FirstItem As String = " -- todos --") As DataTable
        Dim oCls As New clsClientes_DAL
        Dim lRetVal As DataTable = Nothing
        Dim csString As String
        Dim _lValidar As Boolean

        Try
            With oCls
                .SQLConnectionString = _SQLConnectionString
                lRetVal = .Read_Clientes_Lst(cClientesFind)
                ' The column is added after the read and before the loop, because the loop and the
                ' placeholder row write to it.
                lRetVal.Columns.Add("NUMERO_NOME")
                'Descodifica o nome
                For Each oRow As DataRow In lRetVal.Rows
                    _lValidar = False
                    ' The name is decoded first, because both the search and the stored value use
                    ' the decoded text.
                    csString = Trim(Cifrar(oRow("CLIENTES_NOME"), False))
                    If cClientesFind.orDes <> "" Then
                        ' The search is case-insensitive and matches either the decoded name or
                        ' the client number as a substring.
                        If InStr(UCase(csString), UCase(cClientesFind.orDes), CompareMethod.Text) > 0 Or _
                        InStr(UCase(oRow("CLIENTES_NUMERO")), UCase(cClientesFind.orDes), CompareMethod.Text) > 0 Then
                            _lValidar = True
                        Else
                            ' Non-matching rows are deleted and skip the assignments below. A
                            ' search with no matches leaves only deleted rows plus the
                            ' placeholder.
                            oRow.Delete()
                        End If
                    Else
                        _lValidar = True
                    End If

                    If _lValidar Then
                        oRow("CLIENTES_NOME") = csString
                        ' This reads CLIENTES_NOME after the previous line, so it uses the decoded
                        ' name. Number "12" and name "ABC" give "12 - ABC".
                        oRow("NUMERO_NOME") = Trim(oRow("CLIENTES_NUMERO")) & " - " & Trim(oRow("CLIENTES_NOME"))
                    End If
                Next

                ' An empty FirstItem omits the placeholder. When present, ID 0 and an empty number
                ' set it apart from real clients.
                If FirstItem <> "" Then
                    'Inserir primeira Linha (Todos)
                    Dim orw As DataRow = lRetVal.NewRow
                    orw("CLIENTES_ID_CLIENTE") = 0
                    orw("CLIENTES_NUMERO") = ""
                    orw("CLIENTES_NOME") = FirstItem
                    orw("NUMERO_NOME") = FirstItem
                    ' Index 0 puts the placeholder ahead of every client row.
                    lRetVal.Rows.InsertAt(orw, 0)
                End If
            End With
        Catch ex As Exception
            'Erro a listar os clientes
            WriteLog(_LogPath, ex.ToString(), clsMain.eLogtype.Error, False)
            ' After a failed read the result is Nothing. A failure later in processing returns the
            ' partially processed table.
            MsgBox(ex.ToString())
        Finally
            oCls = Nothing
        End Try

        Return lRetVal
    End Function

#End Region

#Region "Constructores"

    ''' <summary>
    ''' Construtor para Clientes_BLL
    ''' </summary>
    Public Sub New()

    End Sub

#End Region

End Class
