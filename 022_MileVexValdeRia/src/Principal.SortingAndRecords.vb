' Sorts string arrays, trims and formats text and numbers for SQL, and writes and links case
' records in the database. The sort is a quicksort that hands small ranges to an insertion sort
' and loops on the larger side after each partition. Each save routine builds its own connection
' from the PP settings and either updates an existing row column by column or inserts a row under
' a fresh ID. Any description text is encrypted with Cifrar and written only after the row exists.
' The rule check reads the current user's rule IDs and runs each one through
' NewTrata_ReceberEmail_Folder.
Imports System.Runtime.InteropServices
Imports MileVex.ValdeRiaLog.M_Log
Imports MileVex.JPM

Partial Public Module Principal


    ' This sort routine will take ListArray and sort it from
    ' the lLowerPoint bound to the lUpperPoint bound. A lOrder of 1 will
    ' sort Strings from a to z, A lOrder of -1 sorts from
    ' z to a. A lCompareType of 0 performs a binarysort,
    ' A lCompareType of 1 performs a case insensitive stringsort.
    Public Sub QuickSortStrings(ByVal ListArray() As String, ByVal lLowerPoint As Long, ByVal lUpperPoint As Long, ByVal lOrder As Long, ByVal lCompareType As Long)
        ' If (lUpperPoint - lLowerPoint) <= 60 dont use quicksort
        If (lUpperPoint - lLowerPoint) <= 60 Then
            ' A difference of 60 or less means at most 61 items, where shifting in place costs
            ' less than more partitioning. An empty or one-item range (upper at or below lower)
            ' falls through the insertion loop untouched.
            InsertSortStrings(ListArray, lLowerPoint, lUpperPoint, lOrder, lCompareType)
        Else
            ' Use QuickSort
            Dim lSplitPoint As Long
            ' The first partition always runs, since the range is larger than 60 here. The Do loop
            ' then continues on the larger side in place of a second recursive call, so recursion
            ' depth stays near log2 of the item count.
            Do
                ' Get the index where the list was split
                lSplitPoint = QuickSortStringsPartition(ListArray, lLowerPoint, lUpperPoint, lOrder, lCompareType)
                ' Sort the smallest partition
                ' to minimize stack requirements
                If (lSplitPoint - lLowerPoint) <= (lUpperPoint - lSplitPoint) Then
                    ' The split item is already in its final slot, so it is left out of both
                    ' sides.
                    QuickSortStrings(ListArray, lLowerPoint, lSplitPoint - 1, lOrder, lCompareType)
                    lLowerPoint = lSplitPoint + 1
                Else
                    QuickSortStrings(ListArray, lSplitPoint + 1, lUpperPoint, lOrder, lCompareType)
                    lUpperPoint = lSplitPoint - 1
                End If
            Loop While (lLowerPoint < lUpperPoint)
        End If
    End Sub

    ''' <summary>
    ''' Arrays are reference types, so although ListArray is passed ByVal, the caller's array is
    ''' sorted in place. StrComp returns -1, 0 or 1, and an item is shifted only while it compares
    ''' to the held string exactly as lOrder. With lOrder 1 and the list "b","a", "b" compares as 1
    ''' to "a", so it moves right and "a" lands first. Equal strings stop the shift, so their order
    ''' is kept.
    ''' </summary>
    Public Sub InsertSortStrings(ByVal ListArray() As String, ByVal lMin As Long, ByVal lMax As Long, ByVal lOrder As Long, ByVal lCompareType As Long)
        Dim sTempStr As String
        Dim lCont As Long
        Dim lCont2 As Long
        For lCont = lMin + 1 To lMax
            sTempStr = ListArray(lCont)
            ' When no earlier item stops the scan, the For loop ends with lCont2 at lMin - 1, so
            ' the held string is placed at lMin.
            For lCont2 = lCont - 1 To lMin Step -1
                If StrComp(ListArray(lCont2), sTempStr, lCompareType) <> lOrder Then Exit For
                ListArray(lCont2 + 1) = ListArray(lCont2)
            Next lCont2
            ListArray(lCont2 + 1) = sTempStr
        Next
    End Sub

    ''' <summary>
    ''' Returns the final index of the middle value, with everything before it ordering ahead of it
    ''' by lOrder and lCompareType. Both lLow and lHigh are local copies that the scans move inward.
    ''' </summary>
    Public Function QuickSortStringsPartition(ListArray() As String, ByVal lLow As Long, ByVal lHigh As Long, ByVal lOrder As Long, ByVal lCompareType As Long) As Long
        Dim lPivot As Long
        Dim sMidString As String
        Dim sTempStr As String

        ' Get Middle item of list
        lPivot = lLow + ((lHigh - lLow) \ 2)
        ' The middle value is kept aside in sMidString, so its slot can be overwritten by the
        ' first item. This leaves slot lLow free to receive one item when the loop ends.
        sMidString = ListArray(lPivot)

        ' Move first item to where the middle item used to be.
        ' This is the pivot operation that moves things to either side
        ' We want to scan from both ends of the list. We do the pivot
        ' operation by exchanging Strings when one from the left is
        ' less than the middle Stringand one from the right is greater than
        ' the middle string
        ListArray(lPivot) = ListArray(lLow)
        lPivot = lLow + 1
        Do
            ' The left scan skips items that already belong before the middle value. With lOrder
            ' 1, StrComp(mid, item) = 1 means the item sorts lower.
            While lPivot < lHigh
                If StrComp(sMidString, ListArray(lPivot), lCompareType) <> lOrder Then Exit While
                lPivot = lPivot + 1
            End While

            ' The right scan skips items that belong after the middle value. It can run down to
            ' lPivot - 1, which is never below lLow.
            While lHigh >= lPivot
                If StrComp(ListArray(lHigh), sMidString, lCompareType) <> lOrder Then Exit While
                lHigh = lHigh - 1
            End While

            ' Both scans stopped on a misplaced pair, so the two items are swapped and both
            ' cursors step past them. Once the cursors meet or cross, lHigh marks the last slot of
            ' the lower side.
            If lPivot < lHigh Then
                sTempStr = ListArray(lPivot)
                ListArray(lPivot) = ListArray(lHigh)
                ListArray(lHigh) = sTempStr
                lHigh = lHigh - 1
                lPivot = lPivot + 1
            Else
                Exit Do
            End If

        Loop

        ' The item at lHigh belongs on the lower side, so it moves into the free slot at lLow. The
        ' middle value then takes lHigh, its final sorted place.
        ListArray(lLow) = ListArray(lHigh)
        ListArray(lHigh) = sMidString
        QuickSortStringsPartition = lHigh

        ' Key point in quicksort algorithm.
        ' Return index of next value to sort
        '  < MidString              >= MidString
        ' |--------------------------|-------------------------|
        '           #1                          #2

    End Function

    ''' <summary>
    ''' A positive nBytes keeps that many leading characters. Zero or a negative value drops that
    ''' many characters from the end, so "abcdef" with -2 gives "abcd" and with 0 gives the whole
    ''' string. Substring throws if a count exceeds the length.
    ''' </summary>
    Public Function myLeft(ByVal theString As String, ByVal nBytes As Long) As String
        If nBytes > 0 Then
            myLeft = theString.Substring(0, nBytes)
        Else
            nBytes = nBytes * -1
            myLeft = theString.Substring(0, theString.Length - nBytes)
        End If
    End Function
    ''' <summary>
    ''' Keeps the last nBytes characters, so "abcdef" with 2 gives "ef".
    ''' </summary>
    Public Function myRight(ByVal theString As String, ByVal nBytes As Long) As String
        myRight = theString.Substring(theString.Length - nBytes, nBytes)
    End Function

    ''' <summary>
    ''' Every comma in the formatted text becomes a period, so a culture that writes a decimal comma
    ''' still yields a point in the SQL literal.
    ''' </summary>
    Public Function SQLPrepareDouble(theDouble As Double) As String
        SQLPrepareDouble = Replace(Format(theDouble, F_SQL), ",", ".")
    End Function
    ''' <summary>
    ''' The parts are packed into one number shaped as year, month, day, hour, minute, second, each
    ''' below the next by place value. Omitted parts are 0. Year 1, month 2, day 3, hour 4, minute
    ''' 5, second 6 gives 10203040506. Any runtime error resumes at Sair and returns 0.
    ''' </summary>
    Public Function DateParts2DataHora(theYear As Long, Optional theMonth As Long = Nothing, Optional theDay As Long = Nothing, Optional hora As Long = Nothing, Optional minuto As Long = Nothing, Optional segundo As Long = Nothing) As Double
        On Error GoTo ErrHandler
        Return theYear * 10000000000.0 + theMonth * 100000000 + theDay * 1000000 + hora * 10000 + minuto * 100 + segundo * 1
Sair:
        Exit Function
ErrHandler:
        Resume Sair
    End Function
    ''' <summary>
    ''' A buffer of spaces as long as the HTML goes to JHTML2TXT, and retLen reports how many
    ''' leading characters hold the text. Empty input, or a retLen of zero or less, returns "".
    ''' </summary>
    Public Function HTML2Txt(theHTML As String) As String
        Dim theTXT As String = ""
        Dim theLen As String = Space(Len(theHTML))
        Dim retLen As Long
        If theHTML <> "" Then
            JHTML2TXT(theHTML, theLen, retLen)
            If retLen > 0 Then
                theTXT = Trim(Left(theLen, retLen))
            Else
                theTXT = ""
            End If
        End If
        HTML2Txt = theTXT
    End Function
    ''' <summary>
    ''' Double.TryParse uses the current culture and returns False for Nothing or empty text. The
    ''' starting value of 32 is always overwritten by the parse.
    ''' </summary>
    Public Function IsNumeric(ByVal sText As String) As Boolean
        Dim nBytes As Double = 32

        If Double.TryParse(sText, nBytes) = True Then
            IsNumeric = True
        Else
            IsNumeric = False
        End If

    End Function
    ''' <summary>
    ''' OpenOrCreate creates the file when it is missing. The seek to the end makes each call append
    ''' one line after the existing content.
    ''' </summary>
    Public Sub Teste(PathFile As String, StrToWrite As String)

        Dim fs As System.IO.FileStream
        Dim sw As System.IO.StreamWriter

        fs = New System.IO.FileStream(PathFile, System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.Write)

        'connects the FileStream with the StreamWriter
        sw = New System.IO.StreamWriter(fs)

        'keeps the cursor at the end of the text written
        'and keeps on appending to the end of the text.
        sw.BaseStream.Seek(0, System.IO.SeekOrigin.End)

        sw.WriteLine(StrToWrite)
        sw.Flush()
        sw.Close()

        fs.Close()

    End Sub


#Region "JurisERP"

    ''' <summary>
    ''' A positive theID_DET updates that row. Otherwise a new row is inserted under the next
    ''' ID_DET. In both cases DES is written last, in a separate pass.
    ''' </summary>
    Public Function GravarDET(theID_DET As Long,
                              theID_T_DET As Long,
                              theID_PESSOA As Long,
                              theID_DET_T_T As Long,
                              theDES As String,
                              theID_OBS As Long,
                              theTIPO As Long,
                              theID_TEMPO As Long,
                              Optional DuracaoTotal As Long = Nothing,
                              Optional ValorTotal As Double = Nothing,
                              Optional theT1DATAHORA As Double = Nothing,
                              Optional theT2DATAHORA As Double = Nothing,
                              Optional theT3DATAHORA As Double = Nothing,
                              Optional theT4DATAHORA As Double = Nothing,
                              Optional theDATAHORA As Double = Nothing) As Long

        Dim SQL As String
        Dim oSQL As New cSQL
        Dim IDDET As Long
        Try
            SQL = ""

            oSQL.SetSQLServer(PP.DataSource,
                              PP.Database,
                              PP.UserName,
                              PP.Password,
                              PP.IntegratedSecurity)


            '''verificar se já existe
            If theID_DET > 0 Then
                ' Each JExecuteSQL call passes the selecting query, the table, one column and its
                ' new value. DES is not set here but in the step after the connection is closed.
                IDDET = theID_DET
                SQL = "SELECT * FROM DET WHERE ID_DET=" & IDDET
                oSQL.JExecuteSQL(SQL, "DET", "ID_T_DET", theID_T_DET)
                oSQL.JExecuteSQL(SQL, "DET", "ID_PESSOA", theID_PESSOA)
                oSQL.JExecuteSQL(SQL, "DET", "ID_DET_T_T", theID_DET_T_T)
                oSQL.JExecuteSQL(SQL, "DET", "ID_OBS", theID_OBS)
                oSQL.JExecuteSQL(SQL, "DET", "TIPO", theTIPO)
                oSQL.JExecuteSQL(SQL, "DET", "ID_TEMPO", theID_TEMPO)
                oSQL.JExecuteSQL(SQL, "DET", "DURACAOTOTAL", DuracaoTotal)
                oSQL.JExecuteSQL(SQL, "DET", "VALORTOTAL", SQLPrepareDouble(ValorTotal))
                ' Str always writes a period as the decimal point and adds a leading space to
                ' non-negative numbers. Trim removes that space before the value is used.
                oSQL.JExecuteSQL(SQL, "DET", "T1DATAHORA", Trim(Str(theT1DATAHORA)))
                oSQL.JExecuteSQL(SQL, "DET", "T2DATAHORA", Trim(Str(theT2DATAHORA)))
                oSQL.JExecuteSQL(SQL, "DET", "T3DATAHORA", Trim(Str(theT3DATAHORA)))
                oSQL.JExecuteSQL(SQL, "DET", "T4DATAHORA", Trim(Str(theT4DATAHORA)))
                oSQL.JExecuteSQL(SQL, "DET", "DATAHORA", Trim(Str(theDATAHORA)))
            Else
                IDDET = JGetNextValue("DET", "ID_DET")
                ' DES is inserted empty and NOT_RELEVANT as 0. Optional values not supplied are 0.
                SQL = " INSERT INTO DET(ID_DET,ID_T_DET,ID_PESSOA,ID_DET_T_T,DES,ID_OBS,TIPO,ID_TEMPO, DURACAOTOTAL, VALORTOTAL, " &
                      "T1DATAHORA, T2DATAHORA, T3DATAHORA, T4DATAHORA, DATAHORA, NOT_RELEVANT) VALUES(" &
                      Trim(Str(IDDET)) & "," &
                      theID_T_DET & "," &
                      theID_PESSOA & "," &
                      theID_DET_T_T & "," &
                      "''," &
                      theID_OBS & "," &
                      theTIPO & "," &
                      theID_TEMPO & ", " &
                      DuracaoTotal & ", " &
                      SQLPrepareDouble(ValorTotal) & ", " &
                      Trim(Str(theT1DATAHORA)) & ", " &
                      Trim(Str(theT2DATAHORA)) & ", " &
                      Trim(Str(theT3DATAHORA)) & ", " &
                      Trim(Str(theT4DATAHORA)) & ", " &
                      Trim(Str(theDATAHORA)) &
                      ", 0)"
                oSQL.JExecuteSQL(SQL, 0)
                If oSQL.ErrorDescription <> "" Then
                    ' Setting IDDET to 0 here also skips the DES step below.
                    ProcessError("GravarDET Principal", 0, oSQL.ErrorDescription, SQL, True, "")
                    IDDET = 0
                End If
            End If

            ' The description step opens its own connection with a fresh SetSQLServer call.
            oSQL.SqlCloseConnection()

            If theDES <> "" And IDDET > 0 Then
                oSQL.SetSQLServer(PP.DataSource,
                                  PP.Database,
                                  PP.UserName,
                                  PP.Password,
                                  PP.IntegratedSecurity)
                SQL = "SELECT * FROM DET WHERE ID_DET=" & IDDET
                ' The text is cut to 252 characters before trimming and encryption.
                theDES = Left(theDES, 252)

                oSQL.JExecuteSQL(SQL, "DET", "DES", Cifrar(Trim(theDES), False))
                oSQL.SqlCloseConnection()
            End If


        Catch ex As Exception
            ProcessError("GravarDET Principal", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        Finally
            ' The ID is returned even when a later step failed. It is 0 if no ID was passed in and
            ' none was obtained, or if the INSERT reported an error.
            GravarDET = IDDET
            oSQL = Nothing
        End Try

    End Function
    ''' <summary>
    ''' Follows the GravarDET pattern: an existing ID updates ID_PASTA and ID_DET, otherwise a row
    ''' is inserted under the next ID_TAREFA.
    ''' </summary>
    Public Function GravarTAREFA(theID_TAREFA As Long, theID_PASTA As Long, theID_DET As Long) As Long

        Dim SQL As String
        Dim oSQL As New cSQL
        Dim IDTAREFA As Long
        Try

            SQL = ""

            oSQL.SetSQLServer(PP.DataSource,
                              PP.Database,
                              PP.UserName,
                              PP.Password,
                              PP.IntegratedSecurity)


            '''verificar se já existe
            If theID_TAREFA > 0 Then
                IDTAREFA = theID_TAREFA
                SQL = "Select * FROM TAREFAS WHERE ID_TAREFA=" & IDTAREFA
                oSQL.JExecuteSQL(SQL, "TAREFAS", "ID_PASTA", theID_PASTA)
                oSQL.JExecuteSQL(SQL, "TAREFAS", "ID_DET", theID_DET)
            Else


                IDTAREFA = JGetNextValue("TAREFAS", "ID_TAREFA")
                SQL = " INSERT INTO TAREFAS(ID_TAREFA,ID_PASTA,ID_DET) VALUES(" & Trim(Str(IDTAREFA)) & "," &
                theID_PASTA & "," &
                theID_DET & ")"
                oSQL.JExecuteSQL(SQL, 0)
                ' IDTAREFA keeps the new value after a logged INSERT error, so the caller still
                ' gets a nonzero ID in that case.
                If oSQL.ErrorDescription <> "" Then ProcessError("GravarTarefa Principal", 0, oSQL.ErrorDescription, SQL, True, Trim(GetLoginUtilizador))
            End If

            oSQL.SqlCloseConnection()

        Catch ex As Exception
            ProcessError("GravarTarefa Principal", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        Finally
            GravarTAREFA = IDTAREFA
            oSQL = Nothing
        End Try


    End Function
    ''' <summary>
    ''' An existing ID_ACTO gets ID_DET and ID_PROC rewritten, otherwise a new ACTOS row links the
    ''' process to the DET record.
    ''' </summary>
    Public Function GravarACTOS(theID_ACTO As Long, theID_PROC As Long, theID_DET As Long) As Long

        Dim SQL As String
        Dim oSQL As New cSQL
        Dim IDACTOS As Long
        Try

            SQL = ""

            oSQL.SetSQLServer(PP.DataSource,
                              PP.Database,
                              PP.UserName,
                              PP.Password,
                              PP.IntegratedSecurity)


            '''verificar se já existe
            If theID_ACTO > 0 Then
                IDACTOS = theID_ACTO
                SQL = "Select * FROM ACTOS WHERE ID_ACTO=" & IDACTOS
                oSQL.JExecuteSQL(SQL, "ACTOS", "ID_DET", theID_DET)
                oSQL.JExecuteSQL(SQL, "ACTOS", "ID_PROC", theID_PROC)
            Else


                IDACTOS = JGetNextValue("ACTOS", "ID_ACTO")
                SQL = " INSERT INTO ACTOS(ID_ACTO,ID_PROC,ID_DET) VALUES(" & Trim(Str(IDACTOS)) & "," &
                theID_PROC & "," &
                theID_DET & ")"
                oSQL.JExecuteSQL(SQL, 0)
                ' As in GravarTAREFA, the new ID is returned even when this INSERT reports an
                ' error.
                If oSQL.ErrorDescription <> "" Then ProcessError("GravarACTOS Principal", 0, oSQL.ErrorDescription, SQL, True, Trim(GetLoginUtilizador))
            End If

            oSQL.SqlCloseConnection()

        Catch ex As Exception
            ProcessError("GravarActos Principal", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        Finally
            GravarACTOS = IDACTOS
            oSQL = Nothing
        End Try


    End Function
    ''' <summary>
    ''' An existing ID is used as it stands, with no row change unless a description is given. A new
    ''' ID gets an OBSERVA row with an empty DES first, so the DES update below has a row to select.
    ''' </summary>
    Public Function GravarOBS(theID_OBS As Long, theDES As String) As Long

        Dim SQL As String
        Dim oSQL As New cSQL
        Dim IDOBS As Long

        Try


            oSQL.SetSQLServer(PP.DataSource,
                              PP.Database,
                              PP.UserName,
                              PP.Password,
                              PP.IntegratedSecurity)

            If theID_OBS > 0 Then
                IDOBS = theID_OBS
            Else
                IDOBS = JGetNextValue("OBSERVA", "ID_OBS")
                SQL = ""
                SQL = "INSERT INTO OBSERVA (ID_OBS,DES) VALUES (" & Trim(Str(IDOBS)) & ", '')"
                oSQL.JExecuteSQL(SQL, 0)
                If oSQL.ErrorDescription <> "" Then ProcessError("GravarOBS Principal", 0, oSQL.ErrorDescription, SQL, True, Trim(GetLoginUtilizador))
                oSQL.SqlCloseConnection()
            End If

            ' Unlike GravarDET, the description is not cut to a length before encryption.
            If theDES <> "" And IDOBS > 0 Then
                SQL = "SELECT * FROM OBSERVA WHERE ID_OBS=" & IDOBS
                oSQL.JExecuteSQL(SQL, "OBSERVA", "DES", Cifrar(Trim(theDES), False))
                oSQL.SqlCloseConnection()
            End If

        Catch ex As Exception
            ProcessError("GravarObs Principal", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        Finally
            GravarOBS = IDOBS
            oSQL = Nothing
        End Try

    End Function


    ''' <summary>
    ''' PP.RemotePath is overwritten by each lookup, as a side effect. The flag is written as "1" or
    ''' "0" only under the key where RemotePath was found, first the native view and then the
    ''' Wow6432Node view. If neither holds RemotePath, nothing is written. Registry key names ignore
    ''' case, so the different casing names the same key.
    ''' </summary>
    Public Sub SetStateRegras(theValue As Boolean)
        Dim oRegistry As New Registry

        Try

            PP.RemotePath = oRegistry.Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\SELNEFEN\MILEVEX\", "RemotePath")
            If PP.RemotePath <> "" Then
                oRegistry.Set_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\Selnefen\Milevex\", "MilevexEmails_VerificarRegras", IIf(theValue, "1", "0"))
            Else
                PP.RemotePath = oRegistry.Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\Wow6432Node\SELNEFEN\MILEVEX\", "RemotePath")
                If PP.RemotePath <> "" Then
                    oRegistry.Set_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\Wow6432Node\Selnefen\Milevex\", "MilevexEmails_VerificarRegras", IIf(theValue, "1", "0"))
                End If
            End If

        Catch ex As Exception
            ProcessError("SetStateRegras",
                          0,
                          ex.Message,
                          ex.ToString,
                          True,
                          "")
        End Try

    End Sub

    Public Sub VerificaRules(myItem As Object, myItemsSent As Byte, Optional ByRef EmailDateSent As String = "")
        Dim oSQL As New cSQL
        Dim IDRegra As Long
        Dim SQL As String
        Dim dr As System.Data.SqlClient.SqlDataReader = Nothing

        Try
            ' Without a logged-in user no rule can be looked up, so the user is told to log in.
            ' The Finally block still runs and ends the reader, which is still Nothing here.
            If ID_UTILIZADOR_CORRENTE = 0 Then
                MsgBox("O MilevexEmails está com dificuldades em identificar o Utilizador Corrente, por favor faça Login", MsgBoxStyle.Information)
                Exit Sub
            End If

            ' Rule IDs are stored from index 1, and index 0 stays unused. ReDim Preserve grows the
            ' array by one for each row, so UBound equals the rule count.
            Dim Regras(0) As Long
            Dim nRegras As Long = 0

            oSQL.SetSQLServer(PP.DataSource,
                              PP.Database,
                              PP.UserName,
                              PP.Password,
                              PP.IntegratedSecurity)

            ' myItemsSent selects received-mail rules when it is 0 and sent-mail rules otherwise.
            ' The same value chooses the NewTrata_ReceberEmail_Folder call below.
            SQL = "SELECT ID_REGRAOUTLOOK FROM REGRAS_MILEVEXEMAILS WHERE (ID_UTILIZADOR=" & ID_UTILIZADOR_CORRENTE & ") and tag_itemsent=" & myItemsSent
            dr = oSQL.JExecuteSQL(SQL, True, False)
            If oSQL.ErrorDescription <> "" Then
                ProcessError("VerificaRules Module:Principal", 0, oSQL.ErrorDescription, SQL, True, "")
            ElseIf Not IsNothing(dr) Then
                While dr.Read()
                    If dr.HasRows Then
                        IDRegra = 0
                        IDRegra = CLng(dr("ID_REGRAOUTLOOK"))
                        nRegras = nRegras + 1
                        ReDim Preserve Regras(nRegras)
                        Regras(nRegras) = IDRegra
                    End If
                End While
            End If

            ' With no rules nothing is processed. The Finally block still ends the reader.
            If nRegras = 0 Then Exit Sub

            ' nRegras is reused as the loop index, running from 1 to the rule count.
            For nRegras = 1 To UBound(Regras, 1)
                If myItemsSent = 0 Then
                    NewTrata_ReceberEmail_Folder(Regras(nRegras), 0, Nothing, True, "", "", "")
                Else
                    ' Only sent items pass EmailDateSent, together with 1 and False in place of 0
                    ' and True.
                    NewTrata_ReceberEmail_Folder(Regras(nRegras), 1, Nothing, False, EmailDateSent, "", "")
                End If
            Next

        Catch ex As Exception
            ProcessError("VerificaRules Principal", 0, ex.Message, ex.ToString, True, Trim(GetLoginUtilizador))
        Finally
            ' Runs on every path, including the early exits, so the reader is always handed back
            ' to cSQL.
            oSQL.JEndExecuteSQL(dr)
            oSQL = Nothing
        End Try

    End Sub


#End Region

End Module
