' Reads host details: the computer name, the first resolved IP address, the host name and the
' process bitness. Each helper shows any exception in a message box and returns "" or False.
Imports System.Net

Module modutil

    Public Function Get_Comp_Name() As String
        Dim nome As String = ""
        Try
            nome = My.Computer.Name.ToString
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Atenção")
        End Try
        Return nome
    End Function

    Public Function GetIPAddress() As String
        GetIPAddress = ""
        Try
            ' Takes whichever address the resolver lists first, which may be IPv6 or IPv4.
            GetIPAddress = Dns.GetHostEntry(Dns.GetHostName).AddressList(0).ToString()
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Atenção")
        End Try
    End Function

    Public Function GetComputerName() As String
        GetComputerName = ""
        Try
            GetComputerName = Dns.GetHostName()
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Atenção")
        End Try
    End Function

    Public Function Is64Bit() As Boolean
        Is64Bit = False
        Try
            ' Reports the bitness of this process, not of the operating system.
            Is64Bit = (IntPtr.Size = 8)
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Atenção")
        End Try
    End Function
End Module
