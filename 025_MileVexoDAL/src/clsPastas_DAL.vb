Imports MileVex.o.VO.clsPastas_VO
Imports Util.o.SQLT.clsSQLT
Imports Util.o.Log.clsMain

Public Class clsPastas_DAL
    Property SQLConnectionString As String
    Property logPath As String

    Property ErrNumber As Long
    Property ErrDescriprion As String

    ''' <summary>
    ''' Starts from the always-true condition ID_PASTA &gt; 0 so that each optional filter can be
    ''' appended with a leading AND. Returns Nothing on any failure, which is logged.
    ''' </summary>
    Public Function Read_Pastas_Lst(ByVal cPastaFind As clsPastasFind_VO) As DataTable
        Dim oDataTable As New DataTable
        Dim oSQLT As New Util.o.SQLT.clsSQLT
        Dim DR As SqlClient.SqlDataReader
        Dim cSQL As String
        Dim cSQLPesq As String
        Dim cSQLPesq2 As String

        Read_Pastas_Lst = Nothing

        Try

            ' The left join to HISTORIC fills HISTORIC_ID_PASTA only for folders with a history
            ' row. A folder with several HISTORIC rows appears once per row.
            cSQL = "SELECT PASTAS.ID_PASTA AS PASTAS_ID_PASTA,PASTAS.DES AS PASTAS_NOME, rtrim(PASTAS.NUMERO) AS PASTAS_NUMERO, PASTAS.ID_CLIENTE AS PASTAS_ID_CLIENTE, " & _
                      " HISTORIC.ID_PASTA AS HISTORIC_ID_PASTA FROM PASTAS (NOLOCK) LEFT OUTER JOIN HISTORIC (NOLOCK) ON PASTAS.ID_PASTA=HISTORIC.ID_PASTA " & _
                      " WHERE (PASTAS.ID_PASTA>0) "

            cSQLPesq = ""

            ' When Historico is False, folders that have any HISTORIC row are excluded.
            If cPastaFind.Historico = False Then
                cSQLPesq = cSQLPesq & " AND "
                cSQLPesq = cSQLPesq & " PASTAS.ID_PASTA not IN ( select ID_PASTA from historic where id_Pasta > 0 )"
            End If

            ' Zero or negative Id_Adv and Id_Cliente values mean no filter on that field.
            If cPastaFind.Id_Adv > 0 Then
                cSQLPesq = cSQLPesq & " AND "
                cSQLPesq = cSQLPesq & " PASTAS.ID_ADV = " & cPastaFind.Id_Adv
            End If

            If cPastaFind.Id_Cliente > 0 Then
                cSQLPesq = cSQLPesq & " AND "
                cSQLPesq = cSQLPesq & " PASTAS.ID_CLIENTE = " & cPastaFind.Id_Cliente
            End If

            ' freeFilter is appended as it stands, after only a space, so it must begin with its
            ' own AND or OR connector.
            If cPastaFind.freeFilter <> "" Then
                cSQLPesq = cSQLPesq & " " & cPastaFind.freeFilter
            End If

            cSQLPesq2 = ""

            ' The two text searches are joined with OR, wrapped in parentheses and then ANDed.
            ' Example: orNumero "12" and orDes "abc" give AND ( NUMERO like '%12%' or DES like
            ' '%abc%').
            If cPastaFind.orNumero <> "" Then
                If cSQLPesq2 <> "" Then
                    cSQLPesq2 = cSQLPesq2 & " or "
                End If
                ' Single quotes are doubled, and the % on both sides matches the text anywhere in
                ' the field.
                cSQLPesq2 = cSQLPesq2 & " PASTAS.NUMERO like '%" & Replace(cPastaFind.orNumero, "'", "''") & "%'"
            End If

            If cPastaFind.orDes <> "" Then
                If cSQLPesq2 <> "" Then
                    cSQLPesq2 = cSQLPesq2 & " or "
                End If
                cSQLPesq2 = cSQLPesq2 & " PASTAS.DES like '%" & Replace(cPastaFind.orDes, "'", "''") & "%'"
            End If

            If cSQLPesq2 <> "" Then
                cSQLPesq = cSQLPesq & " AND (" & cSQLPesq2 & ")"
            End If

            cSQL = cSQL & cSQLPesq

            ' Uses the same open, create, read, close sequence as the other read methods. Each
            ' failure is logged and leaves the result Nothing.
            With oSQLT

                .Go_SqlOpenConnection(_SQLConnectionString)
                If .dbConnection.State = ConnectionState.Open Then

                    If .Go_SqlCreateCommand(False, 240) Then

                        DR = .Go_ExecuteCommand(cSQL, sExecuteType.ExecuteReader)

                        If .ErrorNumber = 0 Then
                            oDataTable.Load(DR)
                            Read_Pastas_Lst = oDataTable
                            DR.Close()
                        Else
                            WriteLog(_logPath, .ErrorNumber & " - " & .ErrorDescription, True, False)
                        End If

                        .Go_SqlCloseCommand(False)
                    Else
                        WriteLog(_logPath, .ErrorNumber & " - " & .ErrorDescription, True, False)
                    End If

                    .Go_SqlCloseConnection()
                Else
                    WriteLog(_logPath, .ErrorNumber & " - " & .ErrorDescription, True, False)
                End If

            End With


        Catch ex As Exception
            WriteLog(_logPath, ex.ToString(), True, False)

        Finally
            oSQLT.Go_SqlCloseCommand(False)
            oSQLT.Go_SqlCloseConnection()
            oSQLT = Nothing
        End Try

    End Function


    ''' <summary>
    ''' The caller must set SQLConnectionString and logPath after construction, because they start
    ''' empty.
    ''' </summary>
    Sub New()
        On Error Resume Next

        _SQLConnectionString = ""
        _logPath = ""
        _ErrNumber = 0
        _ErrDescriprion = ""
    End Sub

End Class
