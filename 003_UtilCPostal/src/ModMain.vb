Imports System.Data
Imports System.Windows.Forms

''' <summary>
''' The postcode dialog's state (ClsMain's settings and results, and the three tables 033 reads)
''' and its helpers: the municipalities of the chosen district, the tables as arrays, the check and
''' import of new postcode files, and help.
''' </summary>
Module ModMain

    Public pv_FilesDBPath, pv_UserName, pv_Distrito, pv_Concelho, pv_FiltroCP, pv_RemotePath, pv_LogFilePath As String
    Public pv_UserAdmin As Boolean
    Public pv_IdUser As Long
    Public pv_CODPOSTAL, pv_MORADA, pv_CLIENTE, pv_LOCALIDADE As String
    Public dtDistritos, dtConcelhos, dtCodigosPostais As DataTable

    ''' <summary>The files 033 reads and the fields of each of their lines.</summary>
    Private ReadOnly Ficheiros As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase) From {
        {"distritos.txt", 2}, {"concelhos.txt", 3}, {"todos_CP.txt", 17}}

    ''' <summary>Refills the municipalities with a blank first entry and those of the chosen district.</summary>
    Public Sub Go_FillCmbConcelhosFromDistritos(ByVal cmbConcelhos As ComboBox, ByVal cmbDistritos As ComboBox)
        cmbConcelhos.Items.Clear()
        cmbConcelhos.Items.Add(New clsItem With {.DisplayText = String.Empty, .ItemData = "00"})
        If cmbDistritos.SelectedIndex <= 0 Then Exit Sub
        Dim DD As String = CType(cmbDistritos.SelectedItem, clsItem).ItemData
        For Each Row As DataRow In dtConcelhos.Select("DD = '" & Replace(DD, "'", "''") & "'")
            cmbConcelhos.Items.Add(New clsItem With {.DisplayText = Row("DESIG"), .ItemData = Row("CC")})
        Next
    End Sub

    ''' <summary>The districts as rows of (DD, DESIG).</summary>
    Public Function Get_DataTable2Array_Distritos() As String(,)
        Return Get_Array(dtDistritos.Select(), "DD", "DESIG")
    End Function

    ''' <summary>The municipalities of district DD as rows of (CC, DESIG).</summary>
    Public Function Get_DataTable2Array_Concelhos(ByVal Distrito As String) As String(,)
        Return Get_Array(dtConcelhos.Select("DD = '" & Replace(Distrito, "'", "''") & "'"), "CC", "DESIG")
    End Function

    Private Function Get_Array(ByVal Rows() As DataRow, ByVal Col1 As String, ByVal Col2 As String) As String(,)
        Dim Result(Rows.Length - 1, 1) As String
        For i As Integer = 0 To Rows.Length - 1
            Result(i, 0) = Rows(i)(Col1)
            Result(i, 1) = Rows(i)(Col2)
        Next
        Return Result
    End Function

    ''' <summary>0 when the file is one of the three postcode files and each line has its fields;
    ''' 1 for another file name, 2 for a line with another field count, -1 when it cannot be read.</summary>
    Public Function Go_ValidateFile(ByVal FilePath As String) As Integer
        Try
            Dim Campos As Integer
            If Not Ficheiros.TryGetValue(IO.Path.GetFileName(FilePath), Campos) Then Return 1
            For Each Linha As String In IO.File.ReadAllLines(FilePath, Text.Encoding.GetEncoding(1252))
                If Linha <> "" AndAlso Split(Linha, ";").Length <> Campos Then Return 2
            Next
            Return 0
        Catch ex As Exception
            Util.Log.ModLog.Writelog_AA(ex.ToString, Util.Log.clsMain.eLogtype.Erro, Util.Log.clsMain.eRegShowLogInfo.RegistarLog)
            Return -1
        End Try
    End Function

    ''' <summary>Puts the file in place of its namesake under DBPath and reloads its table; 0 when done.</summary>
    Public Function Go_ImportFile(ByVal FilePath As String, ByVal DBPath As String) As Integer
        Try
            Dim Nome As String = Ficheiros.Keys.First(Function(k) k.Equals(IO.Path.GetFileName(FilePath), StringComparison.OrdinalIgnoreCase))
            IO.File.Copy(FilePath, DBPath & "\" & Nome, True)
            Dim DAL As New Util.CPostal.DAL.clsUtilCPostalDAL With {.DBPath = DBPath}
            Select Case Nome
                Case "distritos.txt" : dtDistritos = DAL.Get_DB2DataTable_Distritos(Nothing)
                Case "concelhos.txt" : dtConcelhos = DAL.Get_DB2DataTable_Concelhos(Nothing)
                Case Else : dtCodigosPostais = DAL.Get_DB2DataTable_CodigosPostais(Nothing)
            End Select
            Return 0
        Catch ex As Exception
            Util.Log.ModLog.Writelog_AA(ex.ToString, Util.Log.clsMain.eLogtype.Erro, Util.Log.clsMain.eRegShowLogInfo.RegistarLog)
            Return -1
        End Try
    End Function

    ''' <summary>Opens RemotePath\JHLP\&lt;name&gt;.PDF, or says it is missing.</summary>
    Public Sub Go_JHLP(ByVal FILE2OPEN As String)
        Dim Ficheiro As String = pv_RemotePath & "JHLP\" & FILE2OPEN & ".PDF"
        If IO.File.Exists(Ficheiro) Then
            Process.Start(Ficheiro)
        Else
            MsgBox("Ficheiro de ajuda não encontrado!" & vbNewLine & "«" & Ficheiro & "»", MsgBoxStyle.Exclamation, "Atenção")
        End If
    End Sub

End Module
