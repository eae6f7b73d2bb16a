''' <summary>
''' Offers two file-system helpers that return a Boolean instead of throwing: one creates each
''' missing folder along a drive-rooted path, and the other writes or appends a text line after
''' making sure its folder exists. Exceptions are caught and reported only as False.
''' </summary>
Module M_Generic
    Public Function MakeDirectory(ByVal strDirectory) As Boolean
        '------------------------------------------------------------------------------------------------
        '-- Funcão para criar directoria
        '------------------------------------------------------------------------------------------------
        Try
            ' Inicializações
            MakeDirectory = False

            Dim strMakeDir As String = ""

            ' The first two characters are taken as the drive, for example "C:", so the path must
            ' be drive-rooted.
            Dim Drive As String = Left(strDirectory, 2)
            strDirectory = Mid(strDirectory, 3)
            ' Only segments followed by a backslash are created: for "C:\A\B\" the loop creates
            ' "C:\A" and then "C:\A\B" and stops on "\", but with "C:\A\B" the folder B is not
            ' made.
            Do While InStr(2, strDirectory, "\") > 1
                strMakeDir = strMakeDir _
                    & Left(strDirectory, InStr(2, strDirectory, "\") - 1)
                strDirectory = Mid(strDirectory, InStr(2, strDirectory, "\"))

                ' Dir returns an empty string when no such entry exists, so MkDir runs only for
                ' missing levels.
                If Dir(Drive & strMakeDir, FileAttribute.ReadOnly Or FileAttribute.Hidden Or FileAttribute.System Or FileAttribute.Directory) = "" Then
                    MkDir(Drive & strMakeDir)
                End If
            Loop

            Return True
        Catch ex As Exception
            Return (False)
        End Try
    End Function

    Public Function WriteFile(ByVal PathFile As String, ByVal StrToWrite As String, Optional OverWriteFile As Boolean = False) As Boolean
        '----------------------------------------------------------------------------------------------------------------
        '-- Rotina para Escrita de registos em Ficheiro (PathFile) (StrToWrite)
        '----------------------------------------------------------------------------------------------------------------
        Try
            ' Inicializações
            WriteFile = False

            ' Validação se Existe a Directoria de Destino
            Dim Pth As String = System.IO.Path.GetDirectoryName(PathFile)
            If IO.Directory.Exists(Pth) = False Then
                IO.Directory.CreateDirectory(Pth)
            End If

            ' Escrita do Log
            If OverWriteFile Then
                ' Both branches add a CRLF, so each call leaves the file ending in a complete
                ' line.
                System.IO.File.WriteAllText(PathFile, StrToWrite & vbCrLf)
            Else
                System.IO.File.AppendAllText(PathFile, StrToWrite & vbCrLf)
            End If

            ' Comando executado com sucesso
            WriteFile = True
        Catch ex As Exception
            ' Endereçamento de Erros
            WriteFile = False
        End Try
    End Function
End Module
