' Holds the single shared state behind ClsMain's properties and frmMain's cancel handler, so every
' instance uses the same splash form and values.
Option Explicit On
Module modMain

    Public _Caption As String
    Public _LabTitle As String
    Public _LabSubTitle As String
    Public _ProgBarMax_Main As Long
    Public _ProgBarVal_Main As Long
    Public _ProgBarMax_SubMain As Long
    Public _ProgBarVal_SubMain As Long
    Public _frmSplash As frmMain
    Public _LockForm As System.Windows.Forms.Form
    Public _StopProcess As Boolean
    Public _AllowStopProcess As Boolean
End Module
