'============================================================
'Module     : mLogProcess
'============================================================
Imports Util.o.Log

''' <summary>
''' Collects the errors and warnings raised during processing in LogProcessResult.
''' </summary>
Module mLogProcessMileVex2Saft104

#Region "Declarations"

    Enum eLogProcessType
        elpt_Error
        elpt_Warning
    End Enum

    ''' <summary>
    ''' After a reset, LstErrorWarning holds one empty element at index 0. Entries start at
    ''' index 1, so Length - 1 equals ErrorCtr + WarningCtr.
    ''' </summary>
    Structure tLogProcess
        Dim ErrorCtr As Integer
        Dim WarningCtr As Integer
        Dim LstErrorWarning() As String
    End Structure

    Public LogProcessResult As tLogProcess
#End Region

    '==================================================
    ' Function ResetLogProcessResult(ErrorWarning As eLogProcessType, LogDesc As String) As Boolean
    ' Purpose : This function makes the reset value of the log process var to the initial values
    ' Parameters : ErrorWarning (eLogProcessType) - Type of line to be wrote: Error or Worning
    '                LogDesc (string) - String to be wrote
    ' Return (boolean) - True if the function runs with sucess or false in other case
    ' Date : 2010/11/22
    '==================================================
    Function Go_ResetLogProcessResult(ByVal ErrorWarning As eLogProcessType, ByVal LogDesc As String) As Boolean
        ' Must run before the first Go_WriteLogProcessJ2S104 call. Until then LstErrorWarning
        ' is Nothing, and appending fails after the counter has already been incremented.
        Try

            LogProcessResult.ErrorCtr = 0
            LogProcessResult.WarningCtr = 0
            LogProcessResult.LstErrorWarning = New String(0) {}

        Catch ex As Exception
            M_Log.WriteLog(ex.ToString, clsMain.eLogtype.ErrorLog, False)
        End Try
    End Function

    '==================================================
    ' Function WriteLogProcess(ErrorWarning As eLogProcessType, LogDesc As String) As Boolean
    ' Purpose : This function writes in the log process var the desired String with an id of type Error or Warning
    ' Parameters : ErrorWarning (eLogProcessType) - Type of line to be wrote: Error or Worning
    '                LogDesc ( string) - String to be wrote
    ' Return (boolean) - True if the function runs with sucess or false in other case
    ' Date : 2010/11/22
    '==================================================
    Function Go_WriteLogProcessJ2S104(ByVal ErrorWarning As eLogProcessType, ByVal LogDesc As String) As Boolean

        Try


            Dim TSLen As Integer

            ' Any other value increments neither counter, but the text is still appended.
            Select Case ErrorWarning
                Case eLogProcessType.elpt_Error
                    LogProcessResult.ErrorCtr += 1
                Case eLogProcessType.elpt_Warning
                    LogProcessResult.WarningCtr += 1
            End Select

            'Make the array dimension have +1 lines
            TSLen = LogProcessResult.LstErrorWarning.Length
            ' ReDim Preserve copies the whole array on every call, so each append costs time
            ' proportional to the list size.
            ReDim Preserve LogProcessResult.LstErrorWarning(TSLen)

            'Add the new line to the élements of the array
            LogProcessResult.LstErrorWarning(TSLen) = LogDesc

        Catch ex As Exception
            M_Log.WriteLog(ex.ToString, clsMain.eLogtype.ErrorLog, False)
        End Try

    End Function

End Module
