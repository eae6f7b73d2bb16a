''' <summary>
''' Groups database connection settings as two nested structures. sCnnStrProp holds the parts of a
''' connection string, and sSQLCnnProp holds a full string, text flags and an embedded sCnnStrProp
''' that is copied along with it.
''' </summary>
Public Class clsCnnProp_VO
    Structure sCnnStrProp
        Dim Provider As String
        Dim Server As String
        Dim Database As String
        Dim Login As String
        Dim Password As String
        Dim NetworkLib As String
    End Structure
    Structure sSQLCnnProp
        Dim ConnectionString As String
        Dim SQLProtocol As String
        Dim SQLLoginEnabled As String
        Dim SQL2005READY As String
        Dim SQLRolesDisabled As String
        Dim RawCnnStrJ As String
        Dim RemoteServerName As String
        Dim CnnStrProp As sCnnStrProp
    End Structure
End Class
