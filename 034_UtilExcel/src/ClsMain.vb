Option Explicit On

''' <summary>
''' Holds the export settings. Every export goes through Go_ExcelIO, and New supplies defaults for
''' each setting.
''' </summary>
Public Class ClsMain

    ' # ESTRUTURA COMUM
    ' Array onde devem ser armazendos os dados a exportar
    ' (1)- Nome do conjunto de dados a exportar
    ' (2)- Titulo do ficheiro Excel
    ' (3)- Subtitulo do ficheiro Excel
    ' (4)- Data de exportação dos dados
    ' (5)- Array que contém toda a informação a exportar

    Public Structure tDadosExport
        Public descricao As String
        Public Titulo As String
        Public SubTitulo As String
        Public Data As String
        ''' <summary>
        ''' Cell values to export, already converted to text.
        ''' </summary>
        Public Dados(,) As String
    End Structure

#Region "Propriedades Exportação"
#Region "Propriedades do Ficheiro"
    ''' <summary>
    ''' Caminho da pasta do ficheiro Excel
    ''' </summary>
    Public Property FilePath() As String
        Get
            Return xls_FilePath
        End Get
        Set(ByVal value As String)
            xls_FilePath = value
        End Set
    End Property
    ''' <summary>
    ''' Nome do ficheiro Excel
    ''' </summary>
    Public Property FileName() As String
        Get
            Return xls_FileName
        End Get
        Set(ByVal value As String)
            xls_FileName = value
        End Set
    End Property
    ''' <summary>
    ''' Orientação do ficheiro Excel
    ''' </summary>
    Public Property Orientation() As Integer
        Get
            Return xls_Orientation
        End Get
        Set(ByVal value As Integer)
            xls_Orientation = value
        End Set
    End Property
#End Region

#Region "Outras Propriedades"
    ''' <summary>
    ''' Número da linha onde devem começar os dados
    ''' </summary>
    Public Property StartLine() As Integer
        Get
            Return xls_StartLine
        End Get
        Set(ByVal value As Integer)
            xls_StartLine = value
        End Set
    End Property
    ''' <summary>
    ''' Número da Coluna onde devem começar os dados
    ''' </summary>
    Public Property StartColumn() As Integer
        Get
            Return xls_StartColumn
        End Get
        Set(ByVal value As Integer)
            xls_StartColumn = value
        End Set
    End Property
    ''' <summary>
    ''' Descrição da entidade que efetuou o processamento
    ''' </summary>
    Public Property PoweredByText() As String
        Get
            Return xls_PoweredByText
        End Get
        Set(ByVal value As String)
            xls_PoweredByText = value
        End Set
    End Property
#End Region

#Region "Propriedades Log"
    ''' <summary>
    ''' Nome da pasta para o Log
    ''' </summary>
    Public Property Log_LogPath() As String
        Get
            Return xls_Log_LogPath
        End Get
        Set(ByVal value As String)
            xls_Log_LogPath = value
        End Set
    End Property
    ''' <summary>
    ''' Codificação do utilizador
    ''' </summary>
    Public Property Log_IdUser() As Long
        Get
            Return xls_Log_IdUser
        End Get
        Set(ByVal value As Long)
            xls_Log_IdUser = value
        End Set
    End Property
    ''' <summary>
    ''' Login do utilizador
    ''' </summary>
    Public Property Log_LoginUser() As String
        Get
            Return xls_Log_LoginUser
        End Get
        Set(ByVal value As String)
            xls_Log_LoginUser = value
        End Set
    End Property
#End Region
#End Region

#Region "Rotina de Exportação"
    ''' <summary>
    ''' Exportar Dados
    ''' </summary>
    ''' <example>
    ''' Dimensionar o array de dados a exportar na forma:
    ''' Dim Exportar(1) As tDadosExport
    ''' Preencher o array bidimensional Dados com a informação:
    ''' Exportar(0).Dados(a, b)
    ''' </example>
    ''' <param name="Array2Export">Informação a exportar</param>
    ''' <returns>Mensagem de confirmação com o termino da operação e o caminho do ficheiro , ou de erro</returns>
    Public Function Go_ExcelIO(ByRef Array2Export() As tDadosExport) As String
        ' Stays empty when a check fails or an exception is handled, so an empty result means
        ' nothing was reported as exported.
        Dim XlsMainAct As String = ""
        Try
            ' The progress window opens before the checks, so it appears briefly even when one of
            ' them rejects the call.
            f = New Frm_Main
            f.Text = My.Application.Info.AssemblyName & " v" & CStr(Reflection.Assembly.GetExecutingAssembly().GetName().Version.Major) & "." & CStr(Reflection.Assembly.GetExecutingAssembly().GetName().Version.Minor) & "." & CStr(Reflection.Assembly.GetExecutingAssembly().GetName().Version.Build)
            f.Show()
            ' Forces the window to paint before the export starts on the same thread.
            f.Refresh()
            LabProgress = f.LabProgress

            ' Checks run in order: path, then name, then data. Only the first failure is reported.
            ' New gives path and name non-empty defaults, so these checks fail only when the
            ' caller sets them to "" or Nothing, which compares equal to "".
            If xls_FilePath <> "" Then
                If xls_FileName <> "" Then
                    If Not Array2Export Is Nothing Then
                        XlsMainAct = ExportArray2Excel(Array2Export)
                    Else
                        MsgBox("Estrutura de informação a exportar não definida!", MsgBoxStyle.Critical, "Atenção")
                    End If
                Else
                    MsgBox("Nome do Ficheiro não definido!", MsgBoxStyle.Critical, "Atenção")
                End If
            Else
                MsgBox("Caminho do Ficheiro não definido!", MsgBoxStyle.Critical, "Atenção")
            End If
            ' Close is reached only when no exception is thrown. On the exception path the window
            ' is disposed below.
            f.Close()
            Me.Finalize()

        Catch ex As Exception
            ' usar a rotina de erro
            ProcessError(ex.ToString)
        Finally
            If f IsNot Nothing Then f.Dispose()
            f = Nothing
        End Try
        Return XlsMainAct
    End Function

    ''' <summary>
    ''' Exportar Dados
    ''' </summary>
    ''' <param name="DataGridView">Informação a exportar</param>
    ''' <param name="Titulo">Titulo do ficheiro Excel</param>
    ''' <param name="SubTitulo">Sub-Titulo do ficheiro Excel</param>
    ''' <param name="Data">Data</param>
    ''' <returns>Mensagem de confirmação com o termino da operação e o caminho do ficheiro , ou de erro</returns>
    Public Function Go_ExcelIO(ByRef DataGridView As DataGridView, ByVal Titulo As String, ByVal SubTitulo As String, ByVal Data As String) As String
        ' No caption is set here, so the window keeps the designer text " Excel IO".
        Dim XlsMainAct As String = ""
        Try
            f = New Frm_Main
            f.Show()
            f.Refresh()
            LabProgress = f.LabProgress

            If xls_FilePath <> "" Then
                If xls_FileName <> "" Then
                    If Not DataGridView Is Nothing Then
                        XlsMainAct = ExportDataGridView2Excel(DataGridView, Titulo, SubTitulo, Data)
                    Else
                        MsgBox("Estrutura de informação a exportar não definida!", MsgBoxStyle.Critical, "Atenção")
                    End If
                Else
                    MsgBox("Nome do Ficheiro não definido!", MsgBoxStyle.Critical, "Atenção")
                End If
            Else
                MsgBox("Caminho do Ficheiro não definido!", MsgBoxStyle.Critical, "Atenção")
            End If
            f.Close()
            Me.Finalize()

        Catch ex As Exception
            ' usar a rotina de erro
            ProcessError(ex.ToString)
        Finally
            If f IsNot Nothing Then f.Dispose()
            f = Nothing
        End Try
        Return XlsMainAct
    End Function
#End Region

#Region "Definição Inicial"

    ''' <summary>
    ''' Defaults that apply until the caller overrides them.
    ''' </summary>
    Public Sub New()
        ' inicialização de Variáveis
        Try

            ' Valores por Defeito
            AbortExport = False
            Orientation = 1
            StartLine = 1
            StartColumn = 1
            FileName = "UndefinedName"
            ' Folder of the executing assembly, ending in a backslash.
            FilePath = System.IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location) & "\"

            xls_Log_IdUser = 0
            xls_Log_LoginUser = ""
            xls_Log_LogPath = ""

        Catch e As Exception
            ' A failure here is only shown, not rethrown, so the instance is still created.
            MsgBox("Erro : " & e.ToString, MsgBoxStyle.Critical, "Atenção")
        End Try
    End Sub

#End Region

End Class
