' Cleans up the injunction export data, decodes stored strings and fills and searches combo boxes.
' Every database call goes through a new cSQL object that uses the shared _ConnectionString.
' Queries that return rows use JExecuteSQL(sql, True, False) and hand the reader back with
' JEndExecuteSQL. Failures are read from ErrorNumber rather than caught, and any exception is
' passed to M_Log.ProcessError. Fill_cmbFromSQLCommand stores each row's first column as the item
' id, which Get_cmbIndexFrom later matches to find an item's position.
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop

Module M_DBFunctions

    Public Function Go_ReformTables4Confirmado() As Boolean
        ' ---------------------------------------------------------------------------------------
        ' Procedure : Go_ReformTables4Confirmado
        ' Purpose   : Rearranja a tabela de injuncoes eliminando linhas duplicadas antes da
        '             da coluna [ID_FICHEIRO] passar a ter a pripriedade de ser nao repetida
        ' ---------------------------------------------------------------------------------------
        Const ThisProcName = "Go_ReformTables4Confirmado"

        ' Counts failed statements across all duplicate groups, so one failure in an early group
        ' also blocks the repointing and deleting in every later group.
        Dim iErrorCount As Long
        Dim jdbTempSQL As cSQL
        Dim strSQL As String
        Dim jdrTempSQL As SqlDataReader, jdrRequerido As SqlDataReader
        ' Filled from index 1 upward, and slot 0 is never used; UBound is 0 when no ID_FICHEIRO is
        ' duplicated.
        Dim aIDs4Confirmado() As Long
        Dim lIDs4Contador As Long
        Dim lIDFicheiro As Long, iCtr1 As Long, iCtr2 As Long
        ' For each duplicate group, lNewID_IE is the injunction that is kept and lOldID_IE holds
        ' the ones to remove, from index 1.
        Dim lNewID_IE As Long, lOldID_IE() As Long

        jdbTempSQL = New cSQL
        Try
            jdbTempSQL.jdbConnectionString = _ConnectionString

            ' (1) => Eliminar as duplicidades de [ID_FICHEIRO] que hajam na tabela de injuncoes
            '
            lIDs4Contador = 0 : ReDim aIDs4Confirmado(lIDs4Contador)

            ' Finds the ID_FICHEIRO values that occur on more than one injunction row; each one
            ' becomes a group to merge.
            strSQL = "SELECT ID_FICHEIRO, " & _
                            "COUNT(ID_FICHEIRO) AS CTR " & _
                     "FROM INJUNCAOEXPORTACAO " & _
                     "GROUP BY ID_FICHEIRO " & _
                     "HAVING COUNT(ID_FICHEIRO) > 1"
            jdrTempSQL = jdbTempSQL.JExecuteSQL(strSQL, True, False)
            If jdbTempSQL.ErrorNumber = 0 Then
                If jdrTempSQL.HasRows Then
                    Do While jdrTempSQL.Read
                        lIDs4Contador = lIDs4Contador + 1
                        ReDim Preserve aIDs4Confirmado(lIDs4Contador)

                        aIDs4Confirmado(lIDs4Contador) = jdrTempSQL.Item("ID_FICHEIRO")

                    Loop
                End If
                jdbTempSQL.JEndExecuteSQL(jdrTempSQL)
            End If

            ' With no duplicates the loop body never runs and the function returns True.
            For iCtr1 = 1 To UBound(aIDs4Confirmado)
                ' Resetting here stops a group from reusing the old ids collected for the previous
                ' group.
                lIDs4Contador = 0 : ReDim lOldID_IE(lIDs4Contador)

                ' Ordering by ID_INJUNCAOEXPORTACAO makes the lowest id the one that is kept. For
                ' example, rows 10, 12 and 15 for ID_FICHEIRO 55 give lNewID_IE = 10, lOldID_IE(1)
                ' = 12 and lOldID_IE(2) = 15.
                strSQL = "SELECT ID_FICHEIRO, " & _
                                "ID_INJUNCAOEXPORTACAO " & _
                         "FROM INJUNCAOEXPORTACAO " & _
                         "WHERE ID_FICHEIRO = " & aIDs4Confirmado(iCtr1) & " " & _
                         "ORDER BY ID_FICHEIRO, ID_INJUNCAOEXPORTACAO"
                jdrTempSQL = jdbTempSQL.JExecuteSQL(strSQL, True, False)
                If jdbTempSQL.ErrorNumber = 0 Then
                    If jdrTempSQL.HasRows Then
                        Do While jdrTempSQL.Read
                            lIDs4Contador = lIDs4Contador + 1

                            ' Despite its name, lIDFicheiro holds the ID_INJUNCAOEXPORTACAO of the
                            ' current row.
                            lIDFicheiro = jdrTempSQL.Item("ID_INJUNCAOEXPORTACAO")

                            If lIDs4Contador = 1 Then
                                lNewID_IE = lIDFicheiro
                            Else
                                ReDim Preserve lOldID_IE(lIDs4Contador - 1)

                                lOldID_IE(lIDs4Contador - 1) = lIDFicheiro
                            End If

                            ' Procurar o ID_PROC associado
                            strSQL = "SELECT ID_PROC FROM R_PROC_INJUNCAOEXPORTACAO WHERE ID_INJUNCAOEXPORTACAO = " & lIDFicheiro
                            ' Reads only the first ID_PROC linked to this injunction; a row with
                            ' no linked process is skipped without counting an error.
                            jdrRequerido = jdbTempSQL.JExecuteSQL(strSQL, True, False)
                            If jdbTempSQL.ErrorNumber = 0 Then
                                If jdrRequerido.HasRows Then
                                    jdrRequerido.Read()

                                    ' Stamps the requerido rows of each injunction with that
                                    ' injunction's own process before the repointing step below
                                    ' changes their ID_INJUNCAOEXPORTACAO to the kept id.
                                    strSQL = "UPDATE R_INJUNCAOEXPORTACAO_REQUERIDOS " & _
                                             "SET " & _
                                                "ID_PROC = " & jdrRequerido.Item("ID_PROC") & " " & _
                                             "WHERE " & _
                                                "ID_INJUNCAOEXPORTACAO = " & lIDFicheiro
                                    jdbTempSQL.JExecuteSQL(strSQL, True)
                                    If jdbTempSQL.ErrorNumber <> 0 Then iErrorCount = iErrorCount + 1
                                End If
                                jdbTempSQL.JEndExecuteSQL(jdrRequerido)
                            Else
                                iErrorCount = iErrorCount + 1
                            End If
                        Loop
                    End If
                    jdbTempSQL.JEndExecuteSQL(jdrTempSQL)
                    jdbTempSQL.SqlCloseConnection()

                    '' Actualizacao das chaves forasteeiras das tabelas relacionadas
                    ''
                    If iErrorCount = 0 Then
                        ' Each old id has its rows in three relation tables moved to the kept id,
                        ' so nothing still refers to the row that is deleted next.
                        For iCtr2 = 1 To UBound(lOldID_IE)
                            ' R_PROC_INJUNCAOEXPORTACAO Actualizar o [ID_INJUNCAOEXPORTACAO]
                            '
                            strSQL = "UPDATE R_PROC_INJUNCAOEXPORTACAO SET ID_INJUNCAOEXPORTACAO = " & lNewID_IE & " " & _
                                     "WHERE ID_INJUNCAOEXPORTACAO = " & lOldID_IE(iCtr2)
                            jdbTempSQL.JExecuteSQL(strSQL, True)
                            If jdbTempSQL.ErrorNumber <> 0 Then iErrorCount = iErrorCount + 1
                            ' R_PROC_TINJUNCAOESTADO Actualizar o [ID_INJUNCAOEXPORTACAO]
                            '
                            strSQL = "UPDATE R_PROC_TINJUNCAOESTADO SET ID_INJUNCAOEXPORTACAO = " & lNewID_IE & " " & _
                                     "WHERE ID_INJUNCAOEXPORTACAO = " & lOldID_IE(iCtr2)
                            jdbTempSQL.JExecuteSQL(strSQL, True)
                            If jdbTempSQL.ErrorNumber <> 0 Then iErrorCount = iErrorCount + 1
                            ' R_INJUNCAOEXPORTACAO_REQUERIDOS Actualizar o [ID_INJUNCAOEXPORTACAO]
                            strSQL = "UPDATE R_INJUNCAOEXPORTACAO_REQUERIDOS SET ID_INJUNCAOEXPORTACAO = " & lNewID_IE & " " & _
                                     "WHERE ID_INJUNCAOEXPORTACAO = " & lOldID_IE(iCtr2)
                            jdbTempSQL.JExecuteSQL(strSQL, True)
                            If jdbTempSQL.ErrorNumber <> 0 Then iErrorCount = iErrorCount + 1

                            ' The old injunction row is deleted only if every update so far has
                            ' succeeded, because removing it earlier would leave relation rows
                            ' pointing at a missing id.
                            If iErrorCount = 0 Then
                                strSQL = "DELETE INJUNCAOEXPORTACAO FROM INJUNCAOEXPORTACAO " & _
                                         "WHERE ID_INJUNCAOEXPORTACAO = " & lOldID_IE(iCtr2)
                                jdbTempSQL.JExecuteSQL(strSQL, True)
                            Else
                                MsgBox("Foram detectados «" & iErrorCount & "» erro(s) no processo de " & _
                                       "preparação da informação da nova versão!" & vbNewLine & _
                                       "Feche o programa o volte a tentar mais tarde.", MsgBoxStyle.Critical, "Atenção")
                            End If

                            jdbTempSQL.SqlCloseConnection()
                        Next
                    Else
                        MsgBox("Foram detectados «" & iErrorCount & "» erro(s) no processo de " & _
                               "preparação da informação da nova versão!" & vbNewLine & _
                               "Feche o programa o volte a tentar mais tarde.", MsgBoxStyle.Critical, "Atenção")
                    End If
                End If
            Next

            ' If an exception is caught, this line is never reached and the function returns its
            ' default value of False.
            Go_ReformTables4Confirmado = (iErrorCount = 0)

        Catch ex As System.Exception
            Call M_Log.ProcessError(ThisProcName, ex.ToString)
            MsgBox("Erro (" & ThisProcName & ") : " & ex.ToString, MsgBoxStyle.Critical, "Atenção")
        Finally
            jdbTempSQL.SqlCloseConnection()
            jdbTempSQL = Nothing
        End Try
    End Function

    Public Function Go_ReformTables4DocPaths() As Boolean
        ' ---------------------------------------------------------------------------------------
        ' Procedure : Go_ReformTables4DocPaths
        ' Purpose   : Acerta os caminhos constantes do campo [INJUNCAOEXPORTACAO] - [FILEPATH]
        ' ---------------------------------------------------------------------------------------
        Const ThisProcName = "Go_ReformTables4DocPaths"

        Dim iErrorCount As Long
        Dim jdbTempSQL As cSQL
        Dim strSQL As String
        Dim jdrTempSQL As SqlDataReader
        Dim aIDs4Fichs() As Long
        Dim aFP2Change() As String
        Dim lCtr As Long

        Dim iCtr1 As Long

        jdbTempSQL = New cSQL
        Try
            jdbTempSQL.jdbConnectionString = _ConnectionString

            '' Actualizar as tabelas
            ''
            lCtr = 0 : ReDim aIDs4Fichs(lCtr) : ReDim aFP2Change(lCtr)

            ' LIKE 'DOC\%' selects only paths that begin with the DOC\ prefix.
            strSQL = "SELECT ID_FICHEIRO, FILEPATH " & _
                     "FROM INJUNCAOEXPORTACAO " & _
                     "WHERE FILEPATH LIKE 'DOC\%'"
            jdrTempSQL = jdbTempSQL.JExecuteSQL(strSQL, True, False)
            If jdbTempSQL.ErrorNumber = 0 Then
                If jdrTempSQL.HasRows Then
                    Do While jdrTempSQL.Read
                        lCtr = lCtr + 1

                        ' The two arrays are grown together so that index lCtr pairs an
                        ' ID_FICHEIRO with its new path; slot 0 is unused.
                        ReDim Preserve aIDs4Fichs(lCtr) : ReDim Preserve aFP2Change(lCtr)

                        aIDs4Fichs(lCtr) = jdrTempSQL.Item("ID_FICHEIRO")
                        ' Replace removes only the first "DOC\" in the path, the leading one. For
                        ' example, "DOC\Proc\f1.pdf" becomes "Proc\f1.pdf".
                        aFP2Change(lCtr) = Replace(Trim(jdrTempSQL.Item("FILEPATH")), "DOC\", "", 1, 1)

                        ' DoEvents keeps the form responsive during long reads, but it also lets
                        ' other UI events run in the middle of the loop.
                        System.Windows.Forms.Application.DoEvents()
                    Loop
                End If
                jdbTempSQL.JEndExecuteSQL(jdrTempSQL)
            End If

            For iCtr1 = 1 To UBound(aIDs4Fichs)
                ' Doubling single quotes keeps the literal valid; for example, O'Neil.pdf is
                ' written as 'O''Neil.pdf'. The update is keyed on ID_FICHEIRO, so every row with
                ' that ID_FICHEIRO gets this path.
                strSQL = "UPDATE INJUNCAOEXPORTACAO " & _
                            "SET " & _
                                "FILEPATH = '" & Replace(aFP2Change(iCtr1), "'", "''") & "' " & _
                            "WHERE " & _
                                "ID_FICHEIRO = " & aIDs4Fichs(iCtr1)
                jdbTempSQL.JExecuteSQL(strSQL, True)
                If jdbTempSQL.ErrorNumber <> 0 Then iErrorCount = iErrorCount + 1

                System.Windows.Forms.Application.DoEvents()
            Next

            If iErrorCount <> 0 Then
                MsgBox("Foram detectados «" & iErrorCount & "» erro(s) no processo de " & _
                       "preparação da informação da nova versão!" & vbNewLine & _
                       "Feche o programa o volte a tentar mais tarde.", MsgBoxStyle.Critical, "Atenção")
            End If

            ' Returns True only when every update succeeded; a failed SELECT leaves the arrays
            ' empty and still yields True.
            Go_ReformTables4DocPaths = (iErrorCount = 0)

        Catch ex As System.Exception
            Call M_Log.ProcessError(ThisProcName, ex.ToString)
            MsgBox("Erro (" & ThisProcName & ") : " & ex.ToString, MsgBoxStyle.Critical, "Atenção")
        Finally
            jdbTempSQL.SqlCloseConnection()
            jdbTempSQL = Nothing
        End Try
    End Function


    Public Function Get_StringCifra(ByVal Str As Object) As String
        Dim ret As String
        Const ThisProcName = "Get_StringCifra"

        ret = ""
        Try
            ' A DBNull value returns an empty string. Otherwise, a value whose right-trimmed text
            ' ends in "@@" is decoded through Cifrar(Str, False), and any other value is returned
            ' trimmed.
            If Not IsDBNull(Str) Then
                ret = Str
                ' IIf evaluates both of its branches, so Cifrar is called for every non-null
                ' value, even when its result is thrown away.
                ret = IIf(Right(RTrim(Str), 2) = "@@", Trim(Cifrar(Str, False)), Trim(Str))
            End If
        Catch ex As System.Exception
            Call M_Log.ProcessError(ThisProcName, ex.ToString)
        End Try

        Return ret
    End Function

    Public Function Fill_cmbFromSQLCommand(ByVal SQLCommand As String, _
                                           ByRef cmbObject As Object, _
                                           Optional ByVal FirstNode As String = "") As Object
        Const ThisProcName = "Fill_cmbFromSQLCommand"

        Dim jdbDB As cSQL, jdrDB As SqlDataReader
        Dim strTemp As String, i As Integer
        Dim ret As Object

        jdbDB = New cSQL : ret = False : Try
            ' The list is cleared first, so after a failed query it holds only the optional first
            ' item, or nothing.
            cmbObject.Items.Clear()

            ' The optional first item gets id 0, which Get_cmbIndexFrom also returns when nothing
            ' matches.
            If FirstNode <> "" Then cmbObject.Items.Add(New cItemData(FirstNode, 0))

            jdbDB.jdbConnectionString = _ConnectionString
            jdrDB = jdbDB.JExecuteSQL(SQLCommand, True, False)
            If jdbDB.ErrorNumber = 0 Then
                Do While jdrDB.Read
                    strTemp = ""
                    ' Column 0 is the id, and columns 1 to FieldCount-1 are decoded and joined
                    ' with " - ". For example, the row (7, "Lisboa", "Centro") gives the text
                    ' "Lisboa - Centro" with id 7.
                    For i = 2 To jdrDB.FieldCount
                        strTemp += Get_StringCifra(jdrDB(i - 1))
                        If i <> jdrDB.FieldCount Then strTemp += " - "
                        System.Windows.Forms.Application.DoEvents()
                    Next

                    cmbObject.Items.Add(New cItemData(strTemp, jdrDB(0)))
                    System.Windows.Forms.Application.DoEvents()
                Loop

                jdbDB.JEndExecuteSQL(jdrDB)

                ' Returns Boolean True or False inside an Object; an exception leaves it False.
                ret = True
            Else
                MsgBox("Erro no acesso aos dados." & vbNewLine & _
                       "Erro : " & jdbDB.ErrorNumber & " - " & jdbDB.ErrorDescription, _
                       vbCritical, "Atenção")
            End If
        Catch ex As System.Exception
            Call M_Log.ProcessError(ThisProcName, ex.ToString)
        Finally
            jdbDB.SqlCloseConnection()
            jdbDB = Nothing
        End Try

        Return ret
    End Function

    Public Function Get_cmbIndexFrom(ByVal Valor As Long, _
                                     ByRef cmbObject As Object) As Long
        Dim i As Object, iRet As Long
        Const ThisProcName = "Get_cmbIndexFrom"

        Try
            iRet = 0
            ' Does a linear scan that stops at the first item whose IdValue, read through Val,
            ' equals Valor.
            For i = 0 To cmbObject.items.count - 1
                If Valor = Val(cmbObject.items(i).IdValue) Then
                    iRet = i
                    Exit For
                End If
                System.Windows.Forms.Application.DoEvents()
            Next
        Catch ex As System.Exception
            Call M_Log.ProcessError(ThisProcName, ex.ToString)
        End Try

        ' Returns 0 both when nothing matches and when the match is the first item, so callers
        ' cannot tell these cases apart.
        Return iRet
    End Function

End Module
