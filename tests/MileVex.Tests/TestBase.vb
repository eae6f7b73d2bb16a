Imports NUnit.Framework

' Gives each test a fresh folder under the system's temporary folder.
Public MustInherit Class TestBase

    Protected WorkDir As String

    <SetUp>
    Public Sub MakeWorkDir()
        WorkDir = IO.Path.Combine(IO.Path.GetTempPath(), "milevex-tests", Guid.NewGuid().ToString("N")) & IO.Path.DirectorySeparatorChar
        IO.Directory.CreateDirectory(WorkDir)
    End Sub

    Protected Shared Function DatedFolder(root As String) As String
        Return IO.Path.Combine(root, Format(Today, "yyyy"), Format(Today, "MM"))
    End Function

End Class

' The stand-in database, reached with the registry's connection string as the programs reach it.
Public Module TestDb

    Public Function ConnectionString() As String
        Return New Util.o.GenericLib.Registry().Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\SELNEFEN\MILEVEX", "ConnectionString")
    End Function

    Public Function Cnn() As System.Data.SqlClient.SqlConnection
        Dim cn As New System.Data.SqlClient.SqlConnection(ConnectionString())
        cn.Open()
        Return cn
    End Function

    Public Function Exec(sql As String) As Integer
        Using cn = Cnn(), cmd As New System.Data.SqlClient.SqlCommand(sql, cn)
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    Public Function Scalar(sql As String) As Object
        Using cn = Cnn(), cmd As New System.Data.SqlClient.SqlCommand(sql, cn)
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>The first column of every row, as text.</summary>
    Public Function Column(sql As String) As List(Of String)
        Dim values As New List(Of String)
        Using cn = Cnn(), cmd As New System.Data.SqlClient.SqlCommand(sql, cn), r = cmd.ExecuteReader()
            While r.Read() : values.Add(r.GetString(0)) : End While
        End Using
        Return values
    End Function

    ''' <summary>Text as M_Cifrar enciphers it, quoted for SQL, as the programs keep names.</summary>
    Public Function Cifra(text As String) As String
        Return "'" & MileVex.JGWFLib.M_Cifrar.Cifrar(text).Replace("'", "''") & "'"
    End Function

    Public Function DataFolder() As String
        Return New Util.o.GenericLib.Registry().Get_RegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\SELNEFEN\MILEVEX", "RemotePath")
    End Function

End Module

' Answers the message boxes that the code under test opens, as a user would, and cancels its
' file dialogs and the log's error window.
Public Module Dialogs

    Public Function AnswerMessageBoxes(result As Windows.Forms.DialogResult) As Windows.Forms.Timer
        Dim t As New Windows.Forms.Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each f As Windows.Forms.Form In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).ToList()
                                   If f.GetType().Name.Contains("MessageBox") Then
                                       f.DialogResult = result
                                   ElseIf f.Modal AndAlso (f.GetType().Assembly Is GetType(Windows.Forms.Form).Assembly OrElse f.GetType().Name = "frmLogInfo") Then
                                       f.DialogResult = Windows.Forms.DialogResult.Cancel
                                   End If
                               Next
                           End Sub
        t.Start()
        Return t
    End Function

    ''' <summary>Answers the message boxes with OK, as a user reading them would, and keeps their texts.</summary>
    Public Function ReadMessageBoxes(texts As List(Of String)) As Windows.Forms.Timer
        Dim t As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each box In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).Where(Function(x) x.GetType().Name = "MessageBoxForm" AndAlso x.DialogResult = Windows.Forms.DialogResult.None).ToList()
                                   texts.Add(CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)))
                                   box.DialogResult = Windows.Forms.DialogResult.OK
                               Next
                           End Sub
        t.Start()
        Return t
    End Function

    ''' <summary>Runs a form's own event handler, as the click on its control would.</summary>
    Public Sub Handle(form As Object, handler As String)
        form.GetType().GetMethod(handler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).Invoke(form, {form, EventArgs.Empty})
    End Sub

    ''' <summary>Calls a form's own private member, as its other handlers do.</summary>
    Public Function CallMember(obj As Object, name As String, ParamArray args() As Object) As Object
        Return obj.GetType().GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).Invoke(obj, args)
    End Function

    Public Function Ctl(form As Windows.Forms.Control, name As String) As Windows.Forms.Control
        Return form.Controls.Find(name, True)(0)
    End Function

End Module
