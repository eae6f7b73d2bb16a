' Holds shared helpers for the e-mail module: an in-place string partition step for quicksort,
' string slicing and SQL number formatting, packing of date parts into one number, and
' HTML-to-text conversion. It also holds the routines that save rows in DET, TAREFAS, ACTOS and
' OBSERVA, plus a registry flag that switches rule checking. Every save routine builds a cSQL from
' the shared PP connection settings and follows one path: with a positive ID it writes each column
' against a row-selecting SELECT. Otherwise it takes the next ID from JGetNextValue and INSERTs,
' then closes the connection. DET and OBSERVA descriptions are written afterwards through Cifrar.
' VerificaRules reads the current user's rules and hands each rule ID to
' NewTrata_ReceberEmail_Folder, using the module-level tmpRS as its reader.
Imports System.IO
Imports System.Data.SqlClient
Imports Selnefen.MileVex.ValdeRiaLog

Partial Public Module Principal


    ''' <summary>
    ''' Format mask used only by SQLPrepareDouble: at least one integer digit, exactly two decimals
    ''' and no group separators, so 1234.5 formats as 1234.50 with the culture's decimal separator.
    ''' </summary>
    Public Const F_SQL As String = "###########0.00"

    'Data Set

    'Recordset

    'VARIAVEIS REGISTO DE CONFIGURAÇÃO LOCAL

    'Alterada a função Left de forma a poder utilizar o Left com números negativos, 
    'tal como utilizado no VB6.


    'MAIOR VELOCIDADE PARA TESTE DO MÉTODO DE ORDENAÇÃO QuickSort
    Public Function QuickSortStringsPartition(ByVal ListArray As String(), ByVal lLow As Int64, ByVal lHigh As Int64, ByVal lOrder As Int64, ByVal lCompareType As Int64) As Int64
        ' Performs one partition pass and returns the pivot's final index; the array is changed in
        ' place because arrays are reference types. The middle element is the pivot, and its slot
        ' is refilled with the lLow item. lOrder is compared with StrComp's -1/0/1 result, so 1
        ' gives ascending order and -1 descending. Equal items stop both scans. Example with
        ' {"b","a","c"}, lLow 0, lHigh 2 and lOrder 1: the pivot is "a" and the array becomes
        ' {"b","b","c"}. lHi falls from 2 to 0 and no swap occurs. Index 0 gets "a", giving
        ' {"a","b","c"}, and the function returns 0.
        Dim CenterVal As String
        Dim TempVal As String
        Dim lLo As Int64
        Dim lHi As Int64
        Dim lCurrent As Int64

        ' Written as lLow plus half the span rather than (lLow+lHigh)\2, which keeps the sum from
        ' growing past the range ends.
        lCurrent = lLow + (lHigh - lLow) \ 2
        CenterVal = ListArray(lCurrent)
        ListArray(lCurrent) = ListArray(lLow)
        lLo = lLow + 1
        lHi = lHigh

        'Sort into two parts.
        Do

            'Move toward center until an item is
            'found that is out of order.
            Do While (lLo < lHi) AndAlso (StrComp(CenterVal, ListArray(lLo), lCompareType) = lOrder)
                lLo = lLo + 1
            Loop

            'Move toward beginning until an item is
            'found that is out of order.
            Do While (lHi >= lLo) AndAlso (StrComp(ListArray(lHi), CenterVal, lCompareType) = lOrder)
                lHi = lHi - 1
            Loop

            'If items not sequential, then Swap.
            If lLo < lHi Then
                TempVal = ListArray(lLo)
                ListArray(lLo) = ListArray(lHi)
                ListArray(lHi) = TempVal
                ' After a swap both items are in place, so both scans resume one step inward.
                lHi = lHi - 1
                lLo = lLo + 1
            Else
                Exit Do
            End If
        Loop

        ' lHi now marks the last item that belongs on the pivot's left. That item moves into the
        ' lLow slot emptied at the start, and the pivot takes lHi. When lLow equals lHigh, nothing
        ' moves and lLow is returned.
        ListArray(lLow) = ListArray(lHi)
        ListArray(lHi) = CenterVal
        QuickSortStringsPartition = lHi
    End Function

    ''' <summary>
    ''' A positive count takes that many leading characters. Zero or a negative count drops that
    ''' many characters from the end, for example myLeft("abcdef", -2) gives "abcd", and 0 returns
    ''' the whole string. A count larger than the string makes Substring throw.
    ''' </summary>
    Public Function myLeft(ByVal theString As String, ByVal nBytes As Int64) As String

        If nBytes > 0 Then
            myLeft = theString.Substring(0, nBytes)
        Else
            nBytes = nBytes * -1
            myLeft = theString.Substring(0, theString.Length - nBytes)
        End If
    End Function

    ''' <summary>
    ''' Returns the last nBytes characters, for example myRight("abcdef", 2) gives "ef". A count
    ''' above the length or below zero makes Substring throw.
    ''' </summary>
    Public Function myRight(ByVal theString As String, ByVal nBytes As Int64) As String
        myRight = theString.Substring((theString.Length - nBytes), nBytes)
    End Function

    ''' <summary>
    ''' Gives a SQL literal with a period decimal separator whatever the culture, by formatting with
    ''' F_SQL and replacing any comma. Rounding to two decimals happens in Format, so 3.456 becomes
    ''' 3.46.
    ''' </summary>
    Public Function SQLPrepareDouble(ByVal theDouble As Double) As String
        SQLPrepareDouble = Replace(Format(theDouble, F_SQL), ",", ".")
    End Function

    ''' <summary>
    ''' Packs the parts into one decimal number laid out as year, then two digits each for month,
    ''' day, hour, minute and second. Omitted parts count as 0, so values compare in time order.
    ''' </summary>
    Public Function DateParts2DataHora(ByVal theYear As Int64,
                                       Optional ByVal theMonth As Int64 = 0,
                                       Optional ByVal theDay As Int64 = 0,
                                       Optional ByVal hora As Int64 = 0,
                                       Optional ByVal minuto As Int64 = 0,
                                       Optional ByVal segundo As Int64 = 0) As Double


        'ALTERAÇÃO POE DIAHORA LONG para DAITAHORA DOUBLE DE FORMA A
        'SUPORTAR DADOS IMEDIATAMENTE APOS A BASE DE DADOS EXISTENTE
        On Error GoTo UTILITARIOS_ERR

        ' Preset so that the error handler returns 0 if the calculation fails.
        DateParts2DataHora = 0


        ' Each part is scaled by its own power of ten and the results are summed. For example,
        ' parts 1, 2, 3, 4, 5, 6 give 10000000000 + 200000000 + 3000000 + 40000 + 500 + 6 =
        ' 10203040506. Parts are not range-checked, so a month above 99 runs into the year digits.
        DateParts2DataHora = CDbl(theYear * 10 ^ 10) + CDbl(theMonth * 10 ^ 8) + CDbl(theDay * 10 ^ 6) + CDbl(hora * 10 ^ 4) + CDbl(minuto * 10 ^ 2) + CDbl(segundo * 10 ^ 0)


UTILITARIOS_EXIT:

        Exit Function

UTILITARIOS_ERR:
        ' Resume clears the error and leaves through the normal exit, so callers never see an
        ' exception, only the value assigned so far.
        Resume UTILITARIOS_EXIT

    End Function

    Public Function HTML2Txt(ByVal theHTML As String) As String
        Dim cTXT As String
        Dim nTamanho As Int64


        HTML2Txt = ""
        cTXT = ""
        ' The output buffer is filled with spaces to the input's length before JHTML2TXT is given
        ' it together with nTamanho.
        cTXT = Space(Len(theHTML))

        If theHTML <> "" Then
            JHTML2TXT(theHTML, cTXT, nTamanho)
            ' Only the first nTamanho characters of the buffer are kept and trimmed. A
            ' non-positive length or an empty input returns "".
            If nTamanho > 0 Then
                HTML2Txt = Trim(Left(cTXT, nTamanho))
            Else
                HTML2Txt = ""
            End If
        End If
    End Function

    ''' <summary>
    ''' Uses Double.TryParse with the current culture, so the culture's decimal and group separators
    ''' count as numeric. TryParse overwrites the starting value 32, and an empty or Nothing string
    ''' gives False.
    ''' </summary>
    Public Function IsNumeric(ByVal sText As String) As Boolean
        Dim TestDouble As Double = 32

        If Double.TryParse(sText, TestDouble) Then
            IsNumeric = True
        Else
            IsNumeric = False
        End If
    End Function

    Public Sub Teste(ByVal PathFile As String, ByVal StrToWrite As String)

        Dim S As New FileStream(PathFile, FileMode.OpenOrCreate, FileAccess.Write)
        Dim sw As New StreamWriter(S)
        ' The stream is opened with OpenOrCreate, which starts at offset 0. Seeking to the end
        ' turns each call into an append instead of overwriting the start of the file.
        sw.BaseStream.Seek(0, SeekOrigin.End) ' Set the stream position to the end of the file.
        sw.WriteLine(StrToWrite)

        sw.Flush()
        sw.Close()
        S.Close()
    End Sub

    ''' <summary>
    ''' Returns the DET row ID, or 0 when no ID was assigned or the INSERT reported an error. The
    ''' DES description is always written in a separate later step, so the row exists before the
    ''' text is stored.
    ''' </summary>
    Public Function GravarDET(ByVal theID_DET As Int64,
                              ByVal theID_T_DET As Int64,
                              ByVal theID_PESSOA As Int64,
                              ByVal theID_DET_T_T As Int64,
                              ByVal theDES As String,
                              ByVal theID_OBS As Int64,
                              ByVal theTIPO As Int64,
                              ByVal theID_TEMPO As Int64,
                              Optional ByVal DuracaoTotal As Int64 = 0,
                              Optional ByVal ValorTotal As Double = 0,
                              Optional ByVal theT1DATAHORA As Double = 0,
                              Optional ByVal theT2DATAHORA As Double = 0,
                              Optional ByVal theT3DATAHORA As Double = 0,
                              Optional ByVal theT4DATAHORA As Double = 0,
                              Optional ByVal theDATAHORA As Double = 0) As Int64

        Dim mySQL As New cSQL
        Dim SqlStr As String
        Dim retID As Int64


        Try
            GravarDET = 0
            SqlStr = ""
            retID = 0
            mySQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

            If theID_DET > 0 Then

                retID = theID_DET

                ' The same SELECT is reused as the row locator for every per-column call below,
                ' one call per column.
                SqlStr = "SELECT * FROM DET WHERE ID_DET=" & retID

                mySQL.JExecuteSQL(SqlStr, "DET", "ID_T_DET", theID_T_DET)
                mySQL.JExecuteSQL(SqlStr, "DET", "ID_PESSOA", theID_PESSOA)
                mySQL.JExecuteSQL(SqlStr, "DET", "ID_DET_T_T", theID_DET_T_T)
                mySQL.JExecuteSQL(SqlStr, "DET", "ID_OBS", theID_OBS)
                mySQL.JExecuteSQL(SqlStr, "DET", "TIPO", theTIPO)
                mySQL.JExecuteSQL(SqlStr, "DET", "ID_TEMPO", theID_TEMPO)
                mySQL.JExecuteSQL(SqlStr, "DET", "DURACAOTOTAL", DuracaoTotal)
                ' ValorTotal goes through SQLPrepareDouble. The date-time doubles go through Str,
                ' which always uses a period, and Trim removes the leading space Str adds to
                ' non-negative numbers, so 5 becomes "5".
                mySQL.JExecuteSQL(SqlStr, "DET", "VALORTOTAL", SQLPrepareDouble(ValorTotal))
                mySQL.JExecuteSQL(SqlStr, "DET", "T1DATAHORA", Trim(Str(theT1DATAHORA)))
                mySQL.JExecuteSQL(SqlStr, "DET", "T2DATAHORA", Trim(Str(theT2DATAHORA)))
                mySQL.JExecuteSQL(SqlStr, "DET", "T3DATAHORA", Trim(Str(theT3DATAHORA)))
                mySQL.JExecuteSQL(SqlStr, "DET", "T4DATAHORA", Trim(Str(theT4DATAHORA)))
                mySQL.JExecuteSQL(SqlStr, "DET", "DATAHORA", Trim(Str(theDATAHORA)))

            Else

                retID = JGetNextValue("DET", "ID_DET")

                ' Values are concatenated straight into the statement. DES starts as an empty
                ' string and NOT_RELEVANT as 0, and the real description is written after the
                ' connection is closed.
                SqlStr = " INSERT INTO DET(ID_DET,ID_T_DET,ID_PESSOA,ID_DET_T_T,DES,ID_OBS,TIPO,ID_TEMPO, " &
                         "DURACAOTOTAL, VALORTOTAL, T1DATAHORA, T2DATAHORA, T3DATAHORA, T4DATAHORA, DATAHORA, NOT_RELEVANT) " &
                         "VALUES(" & Trim(Str(retID)) & "," & theID_T_DET & "," & theID_PESSOA & "," & theID_DET_T_T & ",''," &
                         theID_OBS & "," & theTIPO & "," & theID_TEMPO & ", " & DuracaoTotal & ", " & SQLPrepareDouble(ValorTotal) & ", " & Trim(Str(theT1DATAHORA)) & ", " &
                          Trim(Str(theT2DATAHORA)) & ", " & Trim(Str(theT3DATAHORA)) & ", " & Trim(Str(theT4DATAHORA)) & ", " & Trim(Str(theDATAHORA)) & ", 0)"

                mySQL.JExecuteSQL(SqlStr, 0)

                ' Zeroing retID here also skips the DES step below and makes the function return
                ' 0.
                If mySQL.ErrorDescription <> "" Then
                    M_Log.ProcessError("GravarDET Principal", 0, mySQL.ErrorDescription, SqlStr, True)
                    retID = 0
                End If
            End If
            mySQL.SqlCloseConnection()

            ' And evaluates both sides. The description is saved only for a non-empty text and a
            ' valid ID, and uses a fresh connection because the earlier one was closed.
            If theDES <> "" And retID > 0 Then
                mySQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
                SqlStr = "SELECT * FROM DET WHERE ID_DET=" & retID

                ' VB Left returns the whole string when it is shorter than 252. Trimming happens
                ' after truncation, so the stored text can be shorter than 252.
                theDES = Left(theDES, 252)
                mySQL.JExecuteSQL(SqlStr, "DET", "DES", Cifrar(Trim(theDES), False))
                mySQL.SqlCloseConnection()

            End If

        Catch ex As Exception

            M_Log.ProcessError("GravarDET Principal", 0, ex.Message, ex.ToString, True)

        Finally
            ' Set in Finally, so the caller gets the ID even when an exception came after the ID
            ' was taken. 0 means no ID was assigned or the INSERT reported an error.
            GravarDET = retID
            mySQL = Nothing
            ' Clears the module-level reader shared with VerificaRules.
            tmpRS = Nothing
        End Try
    End Function

    Public Function GravarTAREFA(ByVal theID_TAREFA As Int64,
                    ByVal theID_PASTA As Int64,
                    ByVal theID_DET As Int64) As Int64

        Dim mySQL As New cSQL
        Dim SqlStr As String
        Dim retID As Int64

        Try
            SqlStr = ""
            retID = 0
            mySQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            If theID_TAREFA > 0 Then
                retID = theID_TAREFA
                SqlStr = "Select * FROM TAREFAS WHERE ID_TAREFA=" & retID
                mySQL.JExecuteSQL(SqlStr, "TAREFAS", "ID_PASTA", theID_PASTA)
                mySQL.JExecuteSQL(SqlStr, "TAREFAS", "ID_DET", theID_DET)
            Else
                ' New rows take their ID from JGetNextValue before the INSERT. An existing ID
                ' updates only ID_PASTA and ID_DET.
                retID = JGetNextValue("TAREFAS", "ID_TAREFA")

                SqlStr = " INSERT INTO TAREFAS(ID_TAREFA,ID_PASTA,ID_DET)" &
                         " VALUES(" & Trim(Str(retID)) & "," & theID_PASTA & "," & theID_DET & ")"

                mySQL.JExecuteSQL(SqlStr, 0)

                ' Unlike GravarDET, an INSERT error is only logged: retID keeps the new ID and is
                ' still returned.
                If mySQL.ErrorDescription <> "" Then
                    M_Log.ProcessError("GravarTarefa Principal", 0, mySQL.ErrorDescription, SqlStr, True)
                End If
            End If

            mySQL.SqlCloseConnection()

        Catch ex As Exception

            M_Log.ProcessError("GravarTarefa Principal", 0, ex.Message, ex.ToString, True)

        Finally
            GravarTAREFA = retID
            mySQL = Nothing
        End Try


    End Function

    Public Function GravarACTOS(ByVal theID_ACTO As Int64, ByVal theID_PROC As Int64, ByVal theID_DET As Int64) As Int64

        Dim mySQL As New cSQL
        Dim SqlStr As String
        Dim retID As Int64

        Try
            SqlStr = ""
            retID = 0
            mySQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            If theID_ACTO > 0 Then
                retID = theID_ACTO
                SqlStr = "Select * FROM ACTOS WHERE ID_ACTO=" & retID
                mySQL.JExecuteSQL(SqlStr, "ACTOS", "ID_DET", theID_DET)
                mySQL.JExecuteSQL(SqlStr, "ACTOS", "ID_PROC", theID_PROC)
            Else
                'PROCURAR OS ACTOS ONDE EXISTEM AS REFERÊNCIAS ENTRE DET E PROC
                'SE NÃO EXISTIREM GRAVAR
                retID = JGetNextValue("ACTOS", "ID_ACTO")

                ' Values follow the column list order, with ID_PROC before ID_DET, which differs
                ' from the parameter order.
                SqlStr = " INSERT INTO ACTOS(ID_ACTO,ID_PROC,ID_DET)" &
                         " VALUES(" & Trim(Str(retID)) & "," & theID_PROC & "," & theID_DET & ")"

                mySQL.JExecuteSQL(SqlStr, 0)

                ' As in GravarTAREFA, the new ID is returned even when the INSERT reported an
                ' error.
                If mySQL.ErrorDescription <> "" Then
                    M_Log.ProcessError("GravarACTOS Principal", 0, mySQL.ErrorDescription, SqlStr, True)
                End If
            End If

            mySQL.SqlCloseConnection()

        Catch ex As Exception

            M_Log.ProcessError("GravarActos Principal", 0, ex.Message, ex.ToString, True)

        Finally
            GravarACTOS = retID
            mySQL = Nothing
        End Try
    End Function

    Public Function GravarOBS(ByVal theID_OBS As Int64, ByVal theDES As String) As Int64

        Dim mySQL As New cSQL
        Dim SqlStr As String
        Dim retID As Int64

        Try
            mySQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)
            ' A positive ID skips the INSERT, so only DES can change on an existing row.
            If theID_OBS > 0 Then
                retID = theID_OBS
            Else
                retID = JGetNextValue("OBSERVA", "ID_OBS")

                SqlStr = ""

                ' The row is created with an empty description so the DES step below can locate it
                ' by ID.
                SqlStr = "INSERT INTO OBSERVA (ID_OBS,DES) VALUES (" & Trim(Str(retID)) & ", '')"

                mySQL.JExecuteSQL(SqlStr, 0)

                If mySQL.ErrorDescription <> "" Then
                    M_Log.ProcessError("GravarOBS Principal", 0, mySQL.ErrorDescription, SqlStr, False)
                End If
                mySQL.SqlCloseConnection()
            End If

            ' DES is written through Cifrar without GravarDET's 252-character limit.
            If theDES <> "" And retID > 0 Then
                SqlStr = "SELECT * FROM OBSERVA WHERE ID_OBS=" & retID
                mySQL.JExecuteSQL(SqlStr, "OBSERVA", "DES", Cifrar(Trim(theDES), False))
                mySQL.SqlCloseConnection()
            End If

        Catch ex As Exception

            M_Log.ProcessError("GravarObs Principal", 0, ex.Message, ex.ToString, True)

        Finally
            GravarOBS = retID
            mySQL = Nothing
        End Try
    End Function

    Public Function GetStateRegras() As Boolean
        Dim curNum2 As String
        Dim regedit As Registry
        Dim lowkey As Selnefen.JLib.Registry
        lowkey = New Selnefen.JLib.Registry
        regedit = New Registry
        GetStateRegras = False
        curNum2 = ""
        Try
            ' Tries the native key first and falls back to Wow6432Node. The flag is read from
            ' whichever branch holds RemotePath, and PP.RemotePath is updated as a side effect.
            PP.RemotePath = regedit.Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\SELNEFEN\MILEVEX", "RemotePath")
            'segundo windows 7 64 bits XP/VISTA
            If PP.RemotePath <> "" Then
                curNum2 = Trim(lowkey.Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\Selnefen\Milevex\", "MilevexEmails_VerificarRegras"))
            Else
                PP.RemotePath = regedit.Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\Wow6432Node\SELNEFEN\MILEVEX", "RemotePath")
                'segundo windows 7 64 bits XP/VISTA
                If PP.RemotePath <> "" Then
                    curNum2 = Trim(lowkey.Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\Wow6432Node\Selnefen\Milevex\", "MilevexEmails_VerificarRegras"))
                End If
            End If

        Catch ex As Exception

            M_Log.ProcessError("GetStateRegras", 0, ex.Message, ex.ToString, True)

        End Try

        ' A missing flag returns False this time but writes "1", so the next call returns True.
        ' Any stored value other than "1" returns False.
        If curNum2 = "" Then
            GetStateRegras = False
            SetStateRegras(True)
        Else
            If curNum2 = "1" Then
                GetStateRegras = True
            End If
        End If

        lowkey = Nothing
    End Function

    Public Sub SetStateRegras(ByVal theValue As Boolean)
        Dim regedit As Registry
        regedit = New Registry
        Try

            ' Uses the same two-branch lookup as GetStateRegras. The flag is written as "1" or
            ' "0", and nothing is written when neither branch holds RemotePath.
            PP.RemotePath = regedit.Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\SELNEFEN\MILEVEX\", "RemotePath")
            'segundo windows 7 64 bits XP/VISTA
            If PP.RemotePath <> "" Then
                regedit.Set_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\Selnefen\Milevex\", "MilevexEmails_VerificarRegras", IIf(theValue, "1", "0"))
            Else
                PP.RemotePath = regedit.Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\Wow6432Node\SELNEFEN\MILEVEX\", "RemotePath")
                'segundo windows 7 64 bits XP/VISTA
                If PP.RemotePath <> "" Then
                    regedit.Set_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\Wow6432Node\Selnefen\Milevex\", "MilevexEmails_VerificarRegras", IIf(theValue, "1", "0"))
                End If
            End If

        Catch ex As Exception

            M_Log.ProcessError("SetStateRegras", 0, ex.Message, ex.ToString, True)


        End Try

    End Sub

    ''' <summary>
    ''' Loads the current user's rule IDs for incoming (0) or sent items and runs
    ''' NewTrata_ReceberEmail_Folder once per rule. Both Exit Sub paths still pass through Finally,
    ''' which ends the reader.
    ''' </summary>
    Public Sub VerificaRules(ByVal myItem As Object, ByVal myItemsSent As Byte, Optional ByRef EmailDateSent As String = "")

        Dim mySQL As New cSQL
        Dim SqlStr As String
        Dim RULEID As Int64
        ' Index 0 is never filled. Each row grows the array by one, so two rows with IDs 7 and 9
        ' give {0, 7, 9} and UBound is 2.
        Dim RulesArray(0) As Int64
        Dim NumRegras As Int64

        Try


            If ID_UTILIZADOR_CORRENTE = 0 Then
                MsgBox("O MilevexEmails está com dificuldades em identificar o Utilizador Corrente, por favor faça Login", MsgBoxStyle.Information)
                Exit Sub
            End If

            NumRegras = 0


            mySQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, PP.IntegratedSecurity)

            SqlStr = "SELECT ID_REGRAOUTLOOK FROM REGRAS_MILEVEXEMAILS WHERE " &
                     "(ID_UTILIZADOR=" & ID_UTILIZADOR_CORRENTE & ") and tag_itemsent=" & myItemsSent

            tmpRS = mySQL.JExecuteSQL(SqlStr, True, False)

            If mySQL.ErrorDescription <> "" Then
                M_Log.ProcessError("VerificaRules Module:Principal", 0, mySQL.ErrorDescription, SqlStr, True)
            Else
                If Not IsNothing(tmpRS) Then
                    Do While tmpRS.Read
                        If tmpRS.HasRows Then

                            RULEID = 0
                            RULEID = tmpRS.Item("ID_REGRAOUTLOOK")
                            NumRegras = NumRegras + 1
                            ReDim Preserve RulesArray(NumRegras)
                            RulesArray(NumRegras) = RULEID
                        End If
                    Loop
                End If


            End If

            If NumRegras = 0 Then Exit Sub

            ' NumRegras is reused as the loop index from 1, matching the unused slot 0.
            For NumRegras = 1 To UBound(RulesArray)
                ' Incoming mail passes 0 and True with no date. Sent mail passes 1 and False with
                ' the caller's EmailDateSent.
                If myItemsSent = 0 Then
                    NewTrata_ReceberEmail_Folder(RulesArray(NumRegras), 0, Nothing, True, "", "", "")
                Else
                    NewTrata_ReceberEmail_Folder(RulesArray(NumRegras), 1, Nothing, False, EmailDateSent, "", "")
                End If
            Next

        Catch ex As Exception
            M_Log.ProcessError("VerificaRules Principal", 0, ex.Message, ex.ToString, True)
        Finally

            mySQL.JEndExecuteSQL(tmpRS)

            mySQL = Nothing


        End Try
    End Sub

End Module
