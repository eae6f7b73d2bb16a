' Reads type lists and single records through clsTDiligencias_DAL and passes their description
' fields through Cifrar with False before returning them. SQLConnectionString and LogPath are
' copied onto a new DAL instance on each call. Any exception is written to LogPath, and the
' function returns whatever it had already assigned.
Imports MileVex.o.VO
Imports MileVex.o.DAL
Imports Util.o.Log

Public Class clsTDiligencias_BLL

#Region "Properties"

    Private _SQLConnectionString As String
    Public Property SQLConnectionString() As String
        Get
            Return _SQLConnectionString
        End Get
        Set(ByVal value As String)
            _SQLConnectionString = value
        End Set
    End Property

    Private _LogPath As String
    Public Property LogPath() As String
        Get
            Return _LogPath
        End Get
        Set(ByVal value As String)
            _LogPath = value
        End Set
    End Property

#End Region

#Region "READ Transacional"

    ''' <summary>
    ''' Builds a list for selection. Each kept row gets its description passed through Cifrar and
    ''' trimmed, plus a REF_DES column holding the reference, " - " and the description. An optional
    ''' placeholder row with id 0 is put first, and passing an empty FirstItem leaves it out.
    ''' </summary>
    Public Function Get_TDiligescias_Lst(ByVal ctDlgFind As clsTDiligencias_VO.clsTDiligenciasFind_VO, Optional ByVal FirstItem As String = " -- todos --") As DataTable
        Dim MyDal As New clsTDiligencias_DAL
        Get_TDiligescias_Lst = Nothing
        Try
            MyDal.SQLConnectionString = _SQLConnectionString
            MyDal.logPath = _LogPath
            Get_TDiligescias_Lst = MyDal.Read_TDiligencias_Lst(ctDlgFind)
            Get_TDiligescias_Lst.Columns.Add("REF_DES")
            For Each dr As DataRow In Get_TDiligescias_Lst.Rows
                Dim R As Boolean = False
                Dim DES As String = Trim(Cifrar(dr("T_DET_DES"), False))
                ' The filter applies only when a description text is given. A row is kept if its
                ' description contains that text, ignoring case, or if a REF text is also given
                ' and the row's reference contains it. With an empty description every row is
                ' kept, whatever REF holds.
                If ctDlgFind.Des <> "" Then
                    If InStr(UCase(DES), UCase(ctDlgFind.Des), CompareMethod.Text) > 0 Or (ctDlgFind.REF <> "" AndAlso InStr(UCase(dr("T_DET_REF")), UCase(ctDlgFind.REF), CompareMethod.Text) > 0) Then
                        R = True
                    Else
                        ' Rows that do not match are only marked deleted and keep their stored
                        ' values, because the rewrite below runs only for kept rows.
                        dr.Delete()
                    End If
                Else
                    R = True
                End If
                If R Then
                    dr("T_DET_DES") = DES
                    dr("REF_DES") = Trim(dr("T_DET_REF")) & " - " & DES
                End If
            Next
            If FirstItem <> "" Then
                Dim dr As DataRow
                dr = Get_TDiligescias_Lst.NewRow
                dr("T_DET_ID_T_DET") = 0
                dr("T_DET_REF") = ""
                dr("T_DET_DES") = FirstItem
                dr("REF_DES") = FirstItem
                Get_TDiligescias_Lst.Rows.InsertAt(dr, 0)
            End If
        Catch ex As Exception
            WriteLog(_LogPath, ex.ToString, clsMain.eLogtype.Erro, False)
        Finally
            MyDal = Nothing
        End Try
    End Function

    Public Function Get_TDiligencia(ByVal IdTDet As Long) As DataTable
        Dim MyDal As New clsTDiligencias_DAL
        Dim MyDalDiligencia As New clsDiligencias_DAL
        Get_TDiligencia = Nothing
        Try
            MyDal.SQLConnectionString = _SQLConnectionString
            MyDal.logPath = _LogPath
            Get_TDiligencia = MyDal.Read_TDiligencia(IdTDet)
            ' Only the first row is converted. With no rows, Rows(0) throws after the table was
            ' already assigned, so the empty table is returned and the error logged.
            Get_TDiligencia.Rows(0)("DES") = Cifrar(Get_TDiligencia.Rows(0)("DES"), False)
        Catch ex As Exception
            WriteLog(_LogPath, ex.ToString, clsMain.eLogtype.Erro, False)
        Finally
            MyDal = Nothing
        End Try
    End Function

    Public Function Get_TDiligencias_Valores(ByVal IdTDlg As Long) As DataTable
        Dim MyDal As New clsTDiligencias_DAL
        Get_TDiligencias_Valores = Nothing
        Try
            MyDal.SQLConnectionString = _SQLConnectionString
            MyDal.logPath = _LogPath
            Get_TDiligencias_Valores = MyDal.Read_TDiligencias_Valores(IdTDlg)
            For Each dr As DataRow In Get_TDiligencias_Valores.Rows
                dr("des") = Cifrar(dr("DES"), False)
            Next
        Catch ex As Exception
            WriteLog(_LogPath, ex.ToString, clsMain.eLogtype.Erro, False)
        Finally
            MyDal = Nothing
        End Try
    End Function

#End Region

End Class
