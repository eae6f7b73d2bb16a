' Passes user-related lookups from callers to clsUsers_DAL and returns the results, running some
' text fields through Cifrar with False on the way. Each method builds its own clsUsers_DAL and
' copies SQLConnectionString into it, so that property must be set first. No other state is shared
' between calls. Exceptions are caught and logged, and a fixed fallback value is returned instead.
Imports MileVex.o.DAL
Imports MileVex.o.VO
Imports MileVex.o.VO.clsUserProp_VO
Imports Util.o.Log

Public Class clsUsers_BLL

#Region "Propriedades"

    ''' <summary>
    ''' Passed to every clsUsers_DAL created by this class.
    ''' </summary>
    Private _SQLConnectionString As String

    Public Property SQLConnectionString As String
        Get
            Return _SQLConnectionString
        End Get

        Set(ByVal value As String)
            _SQLConnectionString = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Returns the flag array from Read_DefinicoesGeraisUser, or Nothing on failure.
    ''' </summary>
    Public Function Get_DefinicoesGeraisUser(ByVal Id_Utiliza As Long) As Boolean()
        Dim obj_DAO As clsUsers_DAL
        obj_DAO = New clsUsers_DAL

        Get_DefinicoesGeraisUser = Nothing
        Try
            obj_DAO.SQLConnectionString = Me._SQLConnectionString
            Get_DefinicoesGeraisUser = obj_DAO.Read_DefinicoesGeraisUser(Id_Utiliza)
        Catch ex As Exception
            WriteLog("", ex.ToString, clsMain.eLogtype.Erro, False)
        Finally
            obj_DAO = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns -1 on failure, so callers can tell an error apart from any count the data layer
    ''' returns.
    ''' </summary>
    Public Function Get_CtrRegUserConnected() As Long
        Dim obj_DAO As clsUsers_DAL
        obj_DAO = New clsUsers_DAL
        Get_CtrRegUserConnected = -1
        Try
            obj_DAO.SQLConnectionString = Me._SQLConnectionString
            Get_CtrRegUserConnected = obj_DAO.Read_CtrRegUserConnected()
        Catch ex As Exception
            WriteLog("", ex.ToString, clsMain.eLogtype.Erro, False)
        End Try
    End Function

    ''' <summary>
    ''' Returns the privilege flags for the user, or Nothing if the read throws.
    ''' </summary>
    Public Function Get_UserPrivilegios(ByVal Id_Utiliza As Long) As Boolean()
        Dim obj_DAO As clsUsers_DAL
        obj_DAO = New clsUsers_DAL

        Get_UserPrivilegios = Nothing
        Try
            obj_DAO.SQLConnectionString = Me._SQLConnectionString
            Get_UserPrivilegios = obj_DAO.Read_UserPriv(Id_Utiliza)
        Catch ex As Exception
            WriteLog("", ex.ToString, clsMain.eLogtype.Erro, False)
        Finally
            obj_DAO = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Group names from Read_UserGroup are passed through Cifrar before the array is returned. Any
    ''' exception yields Nothing.
    ''' </summary>
    Public Function Get_UsertGroups(ByVal Id_Utiliza As Long) As clsUserProp_VO.sGroups()
        Dim i As Integer
        Dim obj_DAO As clsUsers_DAL
        Get_UsertGroups = Nothing
        obj_DAO = New clsUsers_DAL

        Dim aux() As clsUserProp_VO.sGroups
        Try
            obj_DAO.SQLConnectionString = Me._SQLConnectionString
            aux = obj_DAO.Read_UserGroup(Id_Utiliza)
            For i = 1 To aux.Length - 1
                aux(i).Nome = Cifrar(aux(i).Nome, False)
            Next i
            Get_UsertGroups = aux
        Catch ex As Exception
            WriteLog("", ex.ToString, clsMain.eLogtype.Erro, False)
        Finally
            obj_DAO = Nothing
        End Try
    End Function

    Public Function Get_Utilizadores_Lst(ByVal cUserFind As clsUserFind_VO, ByVal AddRowTodos As Boolean) As DataTable
        Dim rsResults As DataTable
        Dim Linha As DataRow
        Dim obj_UsersDAO As clsUsers_DAL
        obj_UsersDAO = New clsUsers_DAL
        Get_Utilizadores_Lst = Nothing
        Try
            obj_UsersDAO.SQLConnectionString = Me._SQLConnectionString

            rsResults = obj_UsersDAO.Read_Utilizadores_Lst(cUserFind)
            ' The result is assigned before the loop. If a later row throws (for example a DBNull
            ' NOME in CStr), the caller gets a partly converted table instead of Nothing.
            Get_Utilizadores_Lst = rsResults

            For Each Linha In rsResults.Rows
                Linha.Item("NOME") = Cifrar(CStr(Linha.Item("NOME")), False)
            Next

            If AddRowTodos Then
                ' The new row is built from the table's own schema and inserted at index 0 so it
                ' shows first. Columns not set here stay DBNull.
                Linha = rsResults.NewRow
                Linha.Item("ID_UTILIZA") = 0
                Linha.Item("INACTIVO") = 0
                Linha.Item("ID_PESSOA") = 0
                Linha.Item("NOME") = " - Todos - "
                rsResults.Rows.InsertAt(Linha, 0)
            End If
        Catch ex As Exception
            WriteLog("", ex.ToString, clsMain.eLogtype.Erro, False)
        Finally
            obj_UsersDAO = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns 0 when the lookup throws.
    ''' </summary>
    Public Function Get_IdUtilizaFromLogin(ByVal Login As String) As Long
        Dim obj_UsersDAO As clsUsers_DAL
        obj_UsersDAO = New clsUsers_DAL
        Get_IdUtilizaFromLogin = 0
        Try
            obj_UsersDAO.SQLConnectionString = Me._SQLConnectionString
            Get_IdUtilizaFromLogin = obj_UsersDAO.Read_IdUtilizaFromLogin(Login)
        Catch ex As Exception
            WriteLog("", ex.ToString, clsMain.eLogtype.Erro, False)
        Finally
            obj_UsersDAO = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns 0 when the lookup throws.
    ''' </summary>
    Public Function Get_IdPessoaFromIdUtiliza(ByVal Id_Utiliza As Long) As Long
        Dim obj_UsersDAO As clsUsers_DAL
        obj_UsersDAO = New clsUsers_DAL
        Get_IdPessoaFromIdUtiliza = 0
        Try
            obj_UsersDAO.SQLConnectionString = Me._SQLConnectionString
            Get_IdPessoaFromIdUtiliza = obj_UsersDAO.Read_IdPessoaFromIdUtiliza(Id_Utiliza)
        Catch ex As Exception
            WriteLog("", ex.ToString, clsMain.eLogtype.Erro, False)
        Finally
            obj_UsersDAO = Nothing
        End Try
    End Function

    Public Function Get_EmailFromIdUtiliza(ByVal Id_Utiliza As Long) As String
        Dim obj_UsersDAO As clsUsers_DAL
        obj_UsersDAO = New clsUsers_DAL
        Get_EmailFromIdUtiliza = Nothing
        Try
            obj_UsersDAO.SQLConnectionString = Me._SQLConnectionString
            ' The stored value is run through Cifrar and then trimmed. Nothing is returned on any
            ' exception.
            Get_EmailFromIdUtiliza = Trim(Cifrar(obj_UsersDAO.Read_EmailFromIdUtiliza(Id_Utiliza), False))
        Catch ex As Exception
            WriteLog("", ex.ToString, clsMain.eLogtype.Erro, False)
        Finally
            obj_UsersDAO = Nothing
        End Try

    End Function


End Class
