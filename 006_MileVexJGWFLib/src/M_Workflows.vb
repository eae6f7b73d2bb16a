Imports System.Data.SqlClient
Imports System.Threading

''' <summary>
''' The workflow engine of the Workflow Manager (012). Each row of WF_WORKFLOWS is one workflow,
''' kept in lstWFs (1-based, totWFs of them): a started workflow runs its class, named by
''' WF_CLASSNAME and made with CreateObject (008's clsWorkFlow4Documents, clsWorkFlow4Export), by
''' calling its public Go_ pass (Go_NewDocuments, Go_ExportProcessos) at once and then every
''' WF_INTERVAL_SECONDS, on a thread of its own. OnWork is True while that thread runs; each start
''' and stop is logged in WF_STATUS. Passes of different workflows never overlap, because they share
''' this library's module state.
''' </summary>
Public Module M_Workflows

  Public Structure structWF
    Dim theID_WF As Long
    Dim theName As String
    Dim theClassName As String
    ''' <summary>Set to run: the manager's watchdog restarts a started workflow that is not OnWork.</summary>
    Dim started As Boolean
    ''' <summary>Its class was created and its thread started at least once.</summary>
    Dim initialized As Boolean
    ''' <summary>Its thread is running passes.</summary>
    Dim OnWork As Boolean
  End Structure

  Public lstWFs() As structWF
  Public totWFs As Long
  Public WF_INTERVAL_SECONDS As Integer = 60

  Private ReadOnly passLock As New Object
  Private wfThreads() As Thread
  Private wfStop() As ManualResetEvent
  Private wfStatus() As Long

  ''' <summary>
  ''' Reads WF_WORKFLOWS into lstWFs, every workflow flagged started (the manager runs them all
  ''' at launch), and lists their names in the form's lstWorkflows.
  ''' </summary>
  Public Sub LoadWorkflows(ByVal theForm As Windows.Forms.Form)
    Dim ClsSQL As New cSQL
    Dim dbReader As SqlDataReader
    totWFs = 0
    ReDim lstWFs(0)
    Try
      ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)
      dbReader = ClsSQL.JExecuteSQL("SELECT ID_WF, WF_DES, WF_CLASSNAME FROM WF_WORKFLOWS ORDER BY ID_WF")
      If ClsSQL.ErrorNumber = 0 Then
        Do While dbReader.Read
          totWFs = totWFs + 1
          ReDim Preserve lstWFs(totWFs)
          lstWFs(totWFs).theID_WF = dbReader.Item("ID_WF")
          lstWFs(totWFs).theName = Trim(dbReader.Item("WF_DES"))
          lstWFs(totWFs).theClassName = Trim(dbReader.Item("WF_CLASSNAME"))
          lstWFs(totWFs).started = True
        Loop
        dbReader.Close()
      Else
        ProcessError("LoadWorkflows", ClsSQL.ErrorNumber, ClsSQL.ErrorDescription, "", "JalvoRa")
      End If
      ClsSQL.SqlCloseConnection()
      ReDim wfThreads(totWFs)
      ReDim wfStop(totWFs)
      ReDim wfStatus(totWFs)
      If theForm IsNot Nothing Then
        Dim lst As Windows.Forms.ListBox = CType(theForm.Controls.Find("lstWorkflows", True)(0), Windows.Forms.ListBox)
        lst.Items.Clear()
        For i As Long = 1 To totWFs
          lst.Items.Add(lstWFs(i).theName)
        Next
      End If
    Catch ex As Exception
      ProcessError("LoadWorkflows", 0, ex.Message, ex.ToString, "JalvoRa")
    End Try
  End Sub

  ''' <summary>Starts the workflow's thread unless it is already working.</summary>
  Public Sub StartWorkflow(ByVal idx As Long, ByVal theForm As Windows.Forms.Form)
    Try
      If lstWFs(idx).OnWork Then Exit Sub
      Dim theWorkflow As Object = CreateObject(lstWFs(idx).theClassName)
      Dim thePass As Reflection.MethodInfo = theWorkflow.GetType().GetMethods().First(Function(m) m.Name.StartsWith("Go_") AndAlso m.GetParameters().Length = 0)
      wfStop(idx) = New ManualResetEvent(False)
      lstWFs(idx).initialized = True
      lstWFs(idx).OnWork = True
      wfStatus(idx) = AddWF_Status(lstWFs(idx).theID_WF)
      Go_Log("StartWorkflow", lstWFs(idx).theName & " (" & lstWFs(idx).theClassName & ")", "JalvoRa")
      Dim theStop As ManualResetEvent = wfStop(idx)
      wfThreads(idx) = New Thread(Sub() RunWorkflow(idx, theWorkflow, thePass, theStop)) With {.IsBackground = True}
      wfThreads(idx).Start()
    Catch ex As Exception
      lstWFs(idx).OnWork = False
      ProcessError("StartWorkflow", 0, ex.Message, ex.ToString, "JalvoRa")
    End Try
  End Sub

  Private Sub RunWorkflow(ByVal idx As Long, ByVal theWorkflow As Object, ByVal thePass As Reflection.MethodInfo, ByVal theStop As ManualResetEvent)
    Try
      Do
        SyncLock passLock
          If theStop.WaitOne(0) Then Exit Do
          thePass.Invoke(theWorkflow, Nothing)
        End SyncLock
      Loop Until theStop.WaitOne(WF_INTERVAL_SECONDS * 1000)
    Catch ex As Exception
      ProcessError("RunWorkflow", 0, ex.Message, ex.ToString, "JalvoRa")
    Finally
      lstWFs(idx).OnWork = False
    End Try
  End Sub

  ''' <summary>
  ''' Stops the workflow's passes; on closing it also waits for a pass under way to end. The
  ''' started flag is the caller's.
  ''' </summary>
  Public Sub StopWorkflow(ByVal idx As Long, ByVal isClosing As Boolean)
    Try
      If wfStop(idx) Is Nothing Then Exit Sub
      wfStop(idx).Set()
      If isClosing AndAlso wfThreads(idx) IsNot Nothing Then wfThreads(idx).Join(30000)
      If wfStatus(idx) > 0 Then StopWF_Status(wfStatus(idx))
      wfStatus(idx) = 0
      Go_Log("StopWorkflow", lstWFs(idx).theName, "JalvoRa")
    Catch ex As Exception
      ProcessError("StopWorkflow", 0, ex.Message, ex.ToString, "JalvoRa")
    End Try
  End Sub

  ''' <summary>Number of WF_ACTIVITIES rows, or of those not yet classified.</summary>
  Public Function GetTotalActivities(ByVal onlyNaoClassificadas As Boolean) As Long
    GetTotalActivities = 0
    Try
      Using cn As SqlConnection = OpenConnection(), cmd As New SqlCommand("SELECT COUNT(*) FROM WF_ACTIVITIES" & IIf(onlyNaoClassificadas, " WHERE CLASSIFICADO = 0", ""), cn)
        GetTotalActivities = CLng(cmd.ExecuteScalar())
      End Using
    Catch ex As Exception
      ProcessError("GetTotalActivities", 0, ex.Message, ex.ToString, "JalvoRa")
    End Try
  End Function

  Private Function OpenConnection() As SqlConnection
    Dim ClsSQL As New cSQL
    ClsSQL.SetSQLServer(PP.DataSource, PP.Database, PP.UserName, PP.Password, INTEGRATEDSECURITY)
    ClsSQL.jdbConnectionString = ""
    OpenConnection = New SqlConnection(ClsSQL.jdbConnectionString)
    OpenConnection.Open()
  End Function

  Private Function AddWF_Status(ByVal theID_WF As Long) As Long
    AddWF_Status = 0
    Try
      Using cn As SqlConnection = OpenConnection()
        Dim cmd As New SqlCommand("SELECT COALESCE(MAX(ID_WF_STATUS),0) + 1 FROM WF_STATUS", cn)
        Dim theID As Long = CLng(cmd.ExecuteScalar())
        cmd = New SqlCommand("INSERT INTO WF_STATUS (ID_WF_STATUS, ID_WF, ID_UTILIZA, START_DATAHORA, STOP_DATAHORA, ACTIVO, ID_REPORT) VALUES (@ID, @ID_WF, 0, @START, 0.0, 1, 0)", cn)
        cmd.Parameters.AddWithValue("@ID", theID)
        cmd.Parameters.AddWithValue("@ID_WF", theID_WF)
        cmd.Parameters.AddWithValue("@START", DateParts2DataHora(Now.Year, Now.Month, Now.Day, Now.Hour, Now.Minute, Now.Second))
        cmd.ExecuteNonQuery()
        AddWF_Status = theID
      End Using
    Catch ex As Exception
      ProcessError("AddWF_Status", 0, ex.Message, ex.ToString, "JalvoRa")
    End Try
  End Function

  Private Sub StopWF_Status(ByVal theID_WF_STATUS As Long)
    Try
      Using cn As SqlConnection = OpenConnection(), cmd As New SqlCommand("UPDATE WF_STATUS SET STOP_DATAHORA = @STOP, ACTIVO = 0 WHERE ID_WF_STATUS = @ID", cn)
        cmd.Parameters.AddWithValue("@STOP", DateParts2DataHora(Now.Year, Now.Month, Now.Day, Now.Hour, Now.Minute, Now.Second))
        cmd.Parameters.AddWithValue("@ID", theID_WF_STATUS)
        cmd.ExecuteNonQuery()
      End Using
    Catch ex As Exception
      ProcessError("StopWF_Status", 0, ex.Message, ex.ToString, "JalvoRa")
    End Try
  End Sub

End Module
