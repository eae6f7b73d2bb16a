''' <summary>
''' Applies a one-time database correction whose completion is marked by an ESCRITOR row named
''' 'JENT_2012'. If that row is absent, it takes a new ID_CAMPO, copies J_ENT, PROC and
''' CONTEXECUCOES into date-suffixed backup tables, negates each ID_ENT above 10000 and inserts the
''' marker, running all seven statements in one transaction. Connection, command and transaction
''' calls go through shared clsSQLT members, and the clsJinfor instance is used only to get the next
''' value. The function returns True only when every statement and the commit succeed, and it
''' reports errors in message boxes.
''' </summary>
Public Class clsSelnefenMilevexEntidadesCorrec


	Public Property ConnectionString() As String
		Get
			ConnectionString = _ConnectionString
		End Get
		Set(value As String)
			_ConnectionString = value
		End Set
	End Property

	''' <summary>
	''' The function returns False when the marker already exists, because Id_Escritor then stays 0
	''' and nothing runs. ConnectionString must be set before calling it.
	''' </summary>
	Public Function Go_CorrecEntidades() As Boolean
		Dim sSQL As String()
		Dim RsTmp As SqlClient.SqlDataReader
		Dim bNovaCampo As Boolean = False
		Dim Id_Escritor As Integer

		Dim clsJinfor As clsSQLT = New clsSQLT
		Dim i As Integer
		Dim bEmTransaccao As Boolean = False
		Try
			Go_CorrecEntidades = False

			If clsSQLT.Go_SqlOpenConnection(_ConnectionString) Then

				'Verifica se já houve/existe actualização
				If clsSQLT.Go_SqlCreateCommand(False) Then

					' This is the marker check: HasRows tells whether any ESCRITOR row already
					' carries the name 'JENT_2012'.
					RsTmp = clsSQLT.Go_ExecuteCommand("SELECT NOME from escritor where nome = 'JENT_2012'", clsSQLT.sExecuteType.ExecuteReader)
					If clsSQLT.ErrorNumber = 0 Then
						RsTmp.Read()
						If Not RsTmp.HasRows Then
							bNovaCampo = True
						End If
						RsTmp.Close()

						If bNovaCampo Then
							'cria registos de fecho de actualização
							Id_Escritor = clsJinfor.Go_GetNextValue("ESCRITOR", "ID_CAMPO", "+")
						End If

						' The reading command is closed before a transactional one is opened with
						' Go_SqlCreateCommand(True).
						clsSQLT.Go_SqlCloseCommand(False)

						If Id_Escritor > 0 Then
							ReDim sSQL(6)
							' Each backup table name ends in an eight-digit year, month and day.
							' SELECT INTO creates the table, so no table of that name may already
							' exist.
							sSQL(0) = "select * into J_ENT_BCK_BEFOREUPDATENEWVER" & Format(Date.Today.Year, "0000") & Format(Date.Today.Month, "00") & Format(Date.Today.Day, "00") & " FROM J_ENT"
							' Multiplying by -1 turns 10001 into -10001, while IDs of 10000 or
							' less are left unchanged. Negated rows no longer pass the > 10000
							' test.
							sSQL(1) = "UPDATE J_ENT SET ID_ENT = ID_ENT * -1 WHERE ID_ENT > 10000"
							sSQL(2) = "select * into PROC_BCK_BEFOREUPDATENEWVER" & Format(Date.Today.Year, "0000") & Format(Date.Today.Month, "00") & Format(Date.Today.Day, "00") & " FROM [PROC]"
							sSQL(3) = "UPDATE [PROC] SET ID_ENT = ID_ENT * -1 WHERE ID_ENT > 10000"
							sSQL(4) = "select * into CONTEXECUCOES_BCK_BEFOREUPDATENEWVER" & Format(Date.Today.Year, "0000") & Format(Date.Today.Month, "00") & Format(Date.Today.Day, "00") & " FROM CONTEXECUCOES"
							sSQL(5) = "UPDATE CONTEXECUCOES SET ID_ENT = ID_ENT * -1 WHERE ID_ENT > 10000"
							' The marker is inserted last, inside the same transaction, so it is
							' committed only together with the backups and updates.
							sSQL(6) = "INSERT INTO ESCRITOR (ID_CAMPO,NOME,VALOR,DES) VALUES (" & Id_Escritor & ",'JENT_2012',0,'Correcção à DB endereços e contacto + de 10000')"

							If clsSQLT.Go_SqlCreateCommand(True) Then
								bEmTransaccao = True

								' The loop stops at the first statement whose call returns
								' Nothing. That sets the result to False, which leads to a
								' rollback.
								For i = 0 To 6
									If clsSQLT.Go_ExecuteCommand(sSQL(i), clsSQLT.sExecuteType.ExecuteNoReader) IsNot Nothing Then
										Go_CorrecEntidades = True
									Else
										MsgBox("Erro na actualização do registo!" & vbNewLine & clsSQLT.ErrorDescription, MsgBoxStyle.Critical, "Atenção")
										Go_CorrecEntidades = False
										Exit For
									End If
								Next
								If Go_CorrecEntidades Then
									' The function's result becomes whatever the commit returns.
									Go_CorrecEntidades = clsSQLT.Go_SqlCommitTransaction()
								Else
									Call clsSQLT.Go_SqlRollBackTransaction()
								End If
								' The flag is cleared before the command is closed, so an
								' exception from closing does not cause a second rollback in the
								' Catch block.
								bEmTransaccao = False

								Call clsSQLT.Go_SqlCloseCommand(True)
							Else
								MsgBox("Erro no acesso aos dados!" & vbNewLine & clsSQLT.ErrorDescription, MsgBoxStyle.Critical, "Atenção")
							End If
						End If
					End If
				Else
					MsgBox("Erro no acesso aos dados!" & vbNewLine & clsSQLT.ErrorDescription, MsgBoxStyle.Critical, "Atenção")
				End If
			Else
				MsgBox("Erro no acesso aos dados!" & vbNewLine & clsSQLT.ErrorDescription, MsgBoxStyle.Critical, "Atenção")
			End If

		Catch ex As Exception
			' An open transaction is rolled back and the result is False.
			If bEmTransaccao Then
				Call clsSQLT.Go_SqlRollBackTransaction()
				Call clsSQLT.Go_SqlCloseCommand(True)
			End If
			Go_CorrecEntidades = False
			MsgBox(ex.ToString)
		Finally
			clsJinfor = Nothing
		End Try
	End Function


End Class
