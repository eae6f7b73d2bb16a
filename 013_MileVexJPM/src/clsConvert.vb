' Copies settings from the local machine registry into the two Tag=Value property files kept by
' clsMain. Each tag is read first under the plain key path and then under its Wow6432Node
' counterpart. The first non-empty value that Set_CnnProp or Set_GenericProp writes wins. A tag
' whose reads report an error or warning on both paths is appended to ErrLog. Both conversions
' share that log, so each result depends on what earlier calls on the same instance recorded.
Imports Util.o.GenericLib

Public Class clsConvert
    Inherits clsMain

#Region "Declaraciones"
    ''' <summary>
    ''' Starts as a zero-length array, so Length = 0 means no failures have been recorded. It is
    ''' never cleared here, so entries pile up across conversion calls.
    ''' </summary>
    Private _ErrLog(-1) As String
    Private errCtr As Integer
#End Region
#Region "Properties"

    Public Property ErrLog As String()
        Get
            Return Me._ErrLog
        End Get
        Set(value As String())
            Me._ErrLog = value
        End Set
    End Property
    Public Function ConvertReg2JCnnPropFile() As Boolean

        Dim RegHive(2 - 1) As String
        Dim RegTags(9 - 1) As String
        Dim Regvalue As String
        Dim CtrThisTag As Integer
        ' Stays False if an exception is caught below, because the result is assigned only after
        ' the loop finishes.
        ConvertReg2JCnnPropFile = False
        Dim objReg As New Util.o.GenericLib.Registry
        Try
            RegHive(0) = "\software\selnefen\milevex"
            RegHive(1) = "\software\wow6432node\selnefen\milevex"
            RegTags(0) = "ConnectionString"
            RegTags(1) = "RemotePath"
            RegTags(2) = "RemoteServerName"
            RegTags(3) = "SQLRolesDisabled"
            RegTags(4) = "SQLLoginEnabled"
            RegTags(5) = "RawCnnStrJ"
            RegTags(6) = "SQL2005READY"
            RegTags(7) = "SQLProtocol"
            RegTags(8) = "RawCnnStrJ"
            For i = 0 To RegTags.Length - 1
                CtrThisTag = 0
                For ctr = 0 To RegHive.Length - 1
                    Regvalue = objReg.Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, RegHive(ctr), RegTags(i))
                    ' A read that reports an error or warning counts as a miss for this tag. An
                    ' empty value with no error or warning neither counts nor writes anything.
                    If objReg.ErrDesc <> "" Or objReg.WarnDesc <> "" Then
                        CtrThisTag += 1
                    ElseIf Regvalue <> "" Then
                        ' ForceCreate lets the first value create the file when it does not exist
                        ' yet. A successful write skips the second path.
                        If Set_CnnProp(RegTags(i), Regvalue, True) Then Exit For
                    End If
                Next
                ' The tag is logged only when both paths failed, and the text comes from the
                ' descriptions left by the second read.
                If CtrThisTag = 2 Then
                    Go_ErrLog(objReg.ErrDesc & objReg.WarnDesc)
                End If
            Next
            ConvertReg2JCnnPropFile = (_ErrLog.Length = 0)
        Catch ex As Exception
            WriteLog(_LogPath, ex.ToString, 1, False)
        Finally
            objReg = Nothing
        End Try
    End Function
    Public Function ConvertReg2JGenericPropFile() As Boolean

        Dim RegHive(2 - 1) As String
        Dim RegTags(1 - 1) As String
        Dim Regvalue As String
        Dim CtrThisTag As Integer
        ConvertReg2JGenericPropFile = False
        Dim objReg As New Util.o.GenericLib.Registry
        Try
            RegHive(0) = "\software\selnefen\milevex"
            RegHive(1) = "\software\wow6432node\selnefen\milevex"
            RegTags(0) = "Login"
            For i = 0 To RegTags.Length - 1
                CtrThisTag = 0
                For ctr = 0 To RegHive.Length - 1
                    Regvalue = objReg.Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, RegHive(ctr), RegTags(i))
                    If objReg.ErrDesc <> "" Or objReg.WarnDesc <> "" Then
                        CtrThisTag += 1
                    ElseIf Regvalue <> "" Then
                        If Set_GenericProp(RegTags(i), Regvalue, True) Then Exit For
                    End If
                Next
                ' Same rule as the connection conversion: both paths must fail before anything is
                ' logged.
                If CtrThisTag = 2 Then
                    Go_ErrLog(objReg.ErrDesc & objReg.WarnDesc)
                End If
            Next
            ConvertReg2JGenericPropFile = (_ErrLog.Length = 0)
        Catch ex As Exception
            WriteLog(_LogPath, ex.ToString, 1, False)
        Finally
            objReg = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Grows the log by one slot. With 2 entries, errCtr is 2, ReDim Preserve makes indexes 0 to 2,
    ''' and the new text lands at index 2.
    ''' </summary>
    Private Sub Go_ErrLog(info As String)
        Try
            errCtr = _ErrLog.Length
            ReDim Preserve _ErrLog(errCtr)
            _ErrLog(errCtr) = info
        Catch ex As Exception
            WriteLog(_LogPath, ex.ToString, 1, False)
        End Try
    End Sub

#End Region
End Class
