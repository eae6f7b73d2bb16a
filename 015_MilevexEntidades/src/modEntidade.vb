''' <summary>
''' Saving and deleting an entity. The user's entities are rows of ENT with positive ids; the
''' super-user (999999) keeps the shared ones, rows of J_ENT with negative ids. A failure is shown
''' and gives 0 or False.
''' </summary>
Module modEntidade

    ''' <summary>
    ''' The order of these 17 column names must match Valores in GravarEntidade index by index, and
    ''' each parameter is named "@" plus its column.
    ''' </summary>
    Private ReadOnly Campos() As String = {"ID_T_ENT", "NOME", "MORADA", "LOCALIDADE", "CPOSTAL", "TELEFONE1", "TELEFONE2", "FAX", "CONTACTO", "EMAIL",
        "EXTINTO", "OBSERVA", "EMAIL2", "LOCALMORADA", "DATAINSERCAO", "DATAALTERACAO", "WEBPAGE"}

    ''' <summary>Inserts (IdEnt 0, into ENT when UserEnt, else J_ENT) or updates the entity; returns its id.</summary>
    Public Function GravarEntidade(ByVal IdEnt As Long, ByVal IdTEnt As Long, ByVal Nome As String, ByVal Morada As String, ByVal Localidade As String,
                                   ByVal CPostal As String, ByVal Telefone1 As String, ByVal Telefone2 As String, ByVal Fax As String, ByVal Contacto As String,
                                   ByVal Email As String, ByVal Extinto As Integer, ByVal Observa As String, ByVal Email2 As String, ByVal LocalMorada As String,
                                   ByVal DataInsercao As String, ByVal DataAlteracao As String, ByVal WebPage As String, ByVal UserEnt As Boolean) As Long
        ' Valores(i) is the value for Campos(i), e.g. Valores(0), IdTEnt, goes to ID_T_ENT.
        Dim Valores() As Object = {IdTEnt, Nome, Morada, Localidade, CPostal, Telefone1, Telefone2, Fax, Contacto, Email, Extinto, Observa, Email2, LocalMorada, DataInsercao, DataAlteracao, WebPage}
        ' A positive id saves to ENT and a negative one to J_ENT; id 0 inserts into ENT when
        ' UserEnt, else into J_ENT.
        Dim Tabela As String = IIf(IdEnt > 0 OrElse (IdEnt = 0 AndAlso UserEnt), "ENT", "J_ENT")
        Dim SQLStr As String
        GravarEntidade = 0
        Try
            ' Only the save ends in Go_SqlCommitTransaction or Go_SqlRollBackTransaction;
            ' ApagarEntidade opens its command with False and calls neither.
            If clsSQLT.Go_SqlOpenConnection(_ConnectionString) AndAlso clsSQLT.Go_SqlCreateCommand(True) Then
                If IdEnt = 0 Then
                    IdEnt = (New clsSQLT).Go_GetNextValue(Tabela, "ID_ENT", IIf(Tabela = "ENT", "+", "-"))
                    ' The sign sent to Go_GetNextValue and these clamps keep ENT ids at 1 or more
                    ' and J_ENT ids at -1 or less, e.g. a result of 0 becomes 1 for ENT and -1 for
                    ' J_ENT.
                    If Tabela = "ENT" AndAlso IdEnt < 1 Then IdEnt = 1
                    If Tabela = "J_ENT" AndAlso IdEnt > -1 Then IdEnt = -1
                    SQLStr = "INSERT INTO " & Tabela & " (ID_ENT, " & String.Join(", ", Campos) & ") VALUES (@ID_ENT, @" & String.Join(", @", Campos) & ")"
                Else
                    ' The update rewrites all 17 columns; ID_ENT is only matched, never changed.
                    SQLStr = "UPDATE " & Tabela & " SET " & String.Join(", ", Campos.Select(Function(c) c & " = @" & c)) & " WHERE ID_ENT = @ID_ENT"
                End If
                ' @ID_ENT is added for both statements: the new id for the insert, the WHERE key
                ' for the update.
                clsSQLT.dbcommand.Parameters.AddWithValue("@ID_ENT", IdEnt)
                For i As Integer = 0 To Campos.Length - 1
                    clsSQLT.dbcommand.Parameters.AddWithValue("@" & Campos(i), Valores(i))
                Next
                clsSQLT.Go_ExecuteCommand(SQLStr, clsSQLT.sExecuteType.ExecuteNoReader)
                ' The id is returned only when the statement had no error and the commit
                ' succeeded; otherwise the error is shown, the work is rolled back and 0 stays the
                ' result.
                If clsSQLT.ErrorNumber = 0 AndAlso clsSQLT.Go_SqlCommitTransaction() Then
                    GravarEntidade = IdEnt
                Else
                    MsgBox("Erro na gravação da entidade!" & vbNewLine & clsSQLT.ErrorDescription, MsgBoxStyle.Critical, "Atenção")
                    clsSQLT.Go_SqlRollBackTransaction()
                End If
            Else
                MsgBox("Erro no acesso aos dados!" & vbNewLine & clsSQLT.ErrorDescription, MsgBoxStyle.Critical, "Atenção")
            End If
        Catch ex As Exception
            ' An exception is only logged, not shown, and the result stays 0; Finally closes the
            ' command and connection on every path.
            Writelog(ex.ToString, eLogType.ErrorApp)
        Finally
            clsSQLT.Go_SqlCloseCommand()
            clsSQLT.Go_SqlCloseConnection()
        End Try
    End Function

    Public Function ApagarEntidade(ByVal IdEnt As Long) As Boolean
        ApagarEntidade = False
        Try
            If clsSQLT.Go_SqlOpenConnection(_ConnectionString) AndAlso clsSQLT.Go_SqlCreateCommand(False) Then
                clsSQLT.dbcommand.Parameters.AddWithValue("@ID_ENT", IdEnt)
                ' Id 0 and negative ids delete from J_ENT; the result is True only when
                ' Go_ExecuteCommand returns more than 0.
                ApagarEntidade = clsSQLT.Go_ExecuteCommand("DELETE FROM " & IIf(IdEnt > 0, "ENT", "J_ENT") & " WHERE ID_ENT = @ID_ENT", clsSQLT.sExecuteType.ExecuteNoReader) > 0
            End If
        Catch ex As Exception
            Writelog(ex.ToString, eLogType.ErrorApp)
        Finally
            clsSQLT.Go_SqlCloseCommand()
            clsSQLT.Go_SqlCloseConnection()
        End Try
    End Function

End Module
