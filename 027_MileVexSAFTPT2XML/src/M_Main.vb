Module M_Main

    Public FormMain As Form_MainS2X
    Public PP As ProgramProperties              'Program Properties
    ''' <summary>
    ''' Set by the caller before Fill_ProgramProperties_SAFTPT2XML, which copies them into PP.
    ''' </summary>
    Public _JRemotePath As String
    Public _JIdUtiliza As Long


    ''' <summary>
    ''' Its fields are empty until Fill_ProgramProperties_SAFTPT2XML succeeds.
    ''' </summary>
    Public Structure ProgramProperties
        Dim AppPath As String                   'Caminho para o Programa
        Dim ModelosPath As String               'Caminho para os Modelos
        Dim OutputFiles As String               'Caminho para os Ficheirs de Output
        Dim LogPath As String                   'Caminho para os Logs
        Dim OutputFilesSAFTPT As String
        Dim XSDFileName As String               'Nome do Ficheiro XSD - Schema SAF-T (PT)
        Dim XSDFileName_3 As String               'Nome do Ficheiro XSD - Schema SAF-T (PT)
        Dim XMLOutputName As String

        Dim ErrorProcess As eTipoErrorProcess   'Maneira como é pedido para tratar as mensangens de erro
        Dim IdUtiliza As Long
    End Structure

    Public Enum eTipoErrorProcess
        ShowMessage                             'O Procedimento mostra um Message Box
        WriteLog                                'O Procedimento envia a mensagem para Log
    End Enum

    Public FilePath2Export As String
    Public FileName2Export As String

    ''' <summary>
    ''' Only "1.03" and "1.04" set XSDFileName; any other value leaves it unchanged, which is empty
    ''' on a first call, yet the function still returns True.
    ''' </summary>
    Public Function Fill_ProgramProperties_SAFTPT2XML(ByVal SAFTv As String) As Boolean
        '-- Preenchimento das Propriedades do Programa
        Try
            ' -- Inicializações
            Fill_ProgramProperties_SAFTPT2XML = False


            ' The trailing backslash lets folder names be appended directly.
            PP.AppPath = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\"

            ' -- Aceitar a difícil tarefa de idenftificar o Path correcto
            Dim WPath As String = ""

            WPath = _JRemotePath
            PP.IdUtiliza = _JIdUtiliza

            ' A blank remote path falls back to the application folder; any path given must end
            ' with "\" because subfolders are concatenated onto it.
            If Trim(WPath) = "" Then WPath = PP.AppPath

            ' For example, "D:\Share\" gives "D:\Share\Modelos\SAFTPT\".
            PP.ModelosPath = WPath & "Modelos\SAFTPT\"
            PP.OutputFiles = WPath & "OutputFiles\"
            PP.OutputFilesSAFTPT = PP.OutputFiles & "SAFTPT\"
            PP.LogPath = WPath & "Log\SAFTPT\"
            PP.XMLOutputName = "SAF-T-PT.XML"

            If SAFTv = "1.03" Then
                PP.XSDFileName = "SAFTPT1.03_01.XSD"

            ElseIf SAFTv = "1.04" Then
                PP.XSDFileName = "SAFTPT1.04_01.XSD"
            End If

            PP.ErrorProcess = eTipoErrorProcess.WriteLog

            Fill_ProgramProperties_SAFTPT2XML = True
        Catch ex As Exception
            ' On any exception the function returns False.
            M_Log.WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Erros, False)

        End Try
    End Function

    ''' <summary>
    ''' Same rules as M_Generic.MakeDirectory; calls from inside this module use this copy.
    ''' </summary>
    Public Function MakeDirectory(ByVal strDirectory) As Boolean ' Corpo da Função
        '------------------------------------------------------------------------------------------------
        '-- Funcão para criar directoria
        '------------------------------------------------------------------------------------------------
        Try
            ' Inicializações
            MakeDirectory = False

            Dim strMakeDir As String = ""

            Dim Drive As String = Left(strDirectory, 2)
            strDirectory = Mid(strDirectory, 3)
            Do While InStr(2, strDirectory, "\") > 1
                strMakeDir = strMakeDir _
                    & Left(strDirectory, InStr(2, strDirectory, "\") - 1)
                strDirectory = Mid(strDirectory, InStr(2, strDirectory, "\"))

                If Dir(Drive & strMakeDir, FileAttribute.ReadOnly Or FileAttribute.Hidden Or FileAttribute.System Or FileAttribute.Directory) = "" Then
                    MkDir(Drive & strMakeDir)
                End If
            Loop

            Return True
        Catch ex As Exception
            Return (False)
        End Try
    End Function

    ''' <summary>
    ''' Returns the full path of the saved file on success and "" on failure.
    ''' </summary>
    Public Function Write_XmlFile(ByVal DocXml As System.Xml.XmlDocument) As String
        '----------------------------------------------------------------------------------------------------------
        'objdoc = elemento de documento xml a escrever
        '----------------------------------------------------------------------------------------------------------
        Write_XmlFile = ""
        Dim xmlout As String = ""
        ' The MakeDirectory result is ignored, and FilePath2Export needs a trailing "\" so its
        ' last folder is created; for example "C:\Out\SAFT\" plus "SAF-T-PT.XML" gives
        ' "C:\Out\SAFT\SAF-T-PT.XML".
        Try
            ' Se não existir o Directorio de Trabalho Criar 
            MakeDirectory(FilePath2Export)

            '==========================================================================================================
            ' Alteração do nome dos Ficheiros e respectiva directoria
            ' Alteração é relativa à Pasta das Recepções @SAFT_XML_1.02
            xmlout = FilePath2Export & FileName2Export
            '==========================================================================================================

            ' Gravação do Ficheiro XML
            DocXml.Save(xmlout)

            ' Sucesso na criação do Ficheiro
            Write_XmlFile = xmlout
        Catch ex As Exception
            ' Escrita do Ficheiro de Erro
            M_Log.WriteLog(ex.ToString, Util.o.Log.clsMain.eLogtype.Erros, False)

        End Try
    End Function
End Module
