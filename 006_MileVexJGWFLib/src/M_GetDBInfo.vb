Public Module M_GetDBInfo

  Public INTEGRATEDSECURITY As Boolean

  ''' <summary>
  ''' Creates each missing folder of a drive-letter path, one level at a time. The last segment is
  ''' taken as a file name and is not created. Example: "C:\A\B\f.txt" creates C:\A and then C:\A\B.
  ''' Errors are swallowed and give False.
  ''' </summary>
  Private Function MakeDirectory(ByVal strDirectory) As Boolean
    Dim ret As Boolean

    Try
      ret = False
      'Procedimento para criar um path caso ainda não exista
      'O procedimento distingue os paths Drive_Letter(Example = C: ou D: ou E:...)
      'Drive_Letter e os paths de UNC
      Dim aux_dirname As String = ""
      Dim aux_drive_letter As String = Left(strDirectory, 2)

      'Lê o CLS.Directory completo, remove o drive Ex. c:\ e verifica as diferentes pastas
      'que constituem esse CLS.Directory individualmente

      strDirectory = Mid(strDirectory, 3)
      Do While InStr(2, strDirectory, "\") > 1
        aux_dirname = aux_dirname & Left(strDirectory, InStr(2, strDirectory, "\") - 1)
        strDirectory = Mid(strDirectory, InStr(2, strDirectory, "\"))
        If Dir(aux_drive_letter & aux_dirname, vbDirectory Or vbHidden Or vbReadOnly Or vbSystem) = "" Then MkDir(aux_drive_letter & aux_dirname)
      Loop
      ret = True
    Catch ex As Exception
    End Try
    Return ret
  End Function

  ''' <summary>
  ''' Appends one line, or replaces the file when OverWriteFile is set, after creating its parent
  ''' folders. Returns False on any error.
  ''' </summary>
  Private Function WriteFile(ByVal PathFile As String, ByVal StrToWrite As String, Optional OverWriteFile As Boolean = False) As Boolean
    Dim ret As Boolean

    Try
      ret = False
      MakeDirectory(PathFile)

      Dim iFile As Short = FreeFile()

      If OverWriteFile = False Then
        FileOpen(iFile, PathFile, OpenMode.Append)
      Else
        FileOpen(iFile, PathFile, OpenMode.Output)
      End If
      PrintLine(iFile, StrToWrite)
      FileClose(iFile)
      ret = True
    Catch ex As Exception
    End Try
    Return ret

  End Function

  ''' <summary>
  ''' Returns the trimmed FULLPATH of the first row, or "" when the query reports an error, no row
  ''' matches, or an exception occurs.
  ''' </summary>
  Function GetFilePathFromDB(ByVal IdDoc As Long) As String
    Dim sSQL As String
    Dim Readers As SqlClient.SqlDataReader = Nothing
    Dim oSQL As cSQL = New cSQL

    GetFilePathFromDB = ""
    Try

      oSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)
      sSQL = "SELECT FULLPATH FROM DOC WHERE ID_DOC = " & IdDoc

      Readers = oSQL.JExecuteSQL(sSQL, True, False)

      If oSQL.ErrorNumber = 0 Then
        Readers.Read()
        If Readers.HasRows Then
          GetFilePathFromDB = Trim(Readers("FULLPATH"))
        End If
      End If

    Catch ex As Exception
    Finally
      If Readers IsNot Nothing Then Readers.Close()
      oSQL.SqlCloseConnection()
      oSQL = Nothing
      Readers = Nothing
    End Try

  End Function


  ''' <summary>
  ''' True only when the SQL-login attempt fails and the integrated-security attempt succeeds. False
  ''' when the SQL login works or both attempts fail.
  ''' </summary>
  Function Get_IntegratedSecurity() As Boolean
    'passa a verificar (NOVO DE 06-12-2013) em sent de existir um erro na Ligação 
    'verifica se a ligação é possível 
    'com um server SQL ou integrado na maquina
    Dim sSQL As String
    Dim oSQL As cSQL = New cSQL

    Get_IntegratedSecurity = False
    Try

      oSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, False)
      sSQL = "SELECT * FROM ESCRITOR"
      oSQL.JExecuteSQL(sSQL, True, False)
      If oSQL.ErrorNumber <> 0 Then
        'Neste ponto, a o utilizador pode ter especificado uma instancia indevida/inexistente 
        'pelo USE INTEGRATED SECURITY a instancia não interessa

        oSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, True)
        sSQL = "SELECT * FROM ESCRITOR"
        oSQL.JExecuteSQL(sSQL, True, False)
        If oSQL.ErrorNumber = 0 Then

          Get_IntegratedSecurity = True
        End If
      End If

      oSQL.SqlCloseConnection()

    Catch ex As Exception
    Finally
      oSQL = Nothing
    End Try

  End Function


  Public Function GetExtensionFromFilename(ByVal theFilename As String) As String
    GetExtensionFromFilename = ""
    Dim ilocal As Long = InStrRev(theFilename, ".")
    ' An extension is accepted only when the last "." has at most 5 characters after it. "a.docx"
    ' gives "docx", "a.backup1" gives "", and a trailing "." gives "".
    If ilocal > 0 And Len(theFilename) - ilocal <= 5 Then
      GetExtensionFromFilename = Mid(theFilename, ilocal + 1)
    End If
  End Function

  Public Function GetNameFromFilename(ByVal theFilename As String) As String
    GetNameFromFilename = ""
    Dim ilocal As Long = InStrRev(theFilename, ".")
    ' Same rule as above: "report.pdf" gives "report". A name without an accepted extension gives
    ' "", not the whole name.
    If ilocal > 0 And Len(theFilename) - ilocal <= 5 Then
      GetNameFromFilename = Left(theFilename, ilocal - 1)
    End If
  End Function

End Module
