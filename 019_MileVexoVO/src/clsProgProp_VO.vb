''' <summary>
''' Holds program-wide settings as nested structures, covering currency definitions, SMTP data,
''' machine identity, version parts kept as text, and file paths, next to plain name and path
''' strings. Each of Paths, Version, MachineInfo and SMTPServerData is a structure-typed property,
''' so reading it returns a copy. An assignment like obj.Paths.App = x is therefore rejected; read
''' the value into a variable, change it, then assign it back. sDefRegionais nests two sMoeda
''' values, one for the current currency and one for conversion. DefGeraisSrv is a Boolean array
''' that stays Nothing until assigned.
''' </summary>
Public Class clsProgProp_VO
    Structure sDefRegionais
        Dim pais As String
        Dim MoedaCorrente As sMoeda
        Dim MoedaConversao As sMoeda
    End Structure
    Structure sSMTPServerData
        Dim SMTPServer As String
        Dim Login As String
        Dim Password As String
        Dim FromName As String
        Dim FromEmail As String
        Dim ToEmail As String
        Dim Porta As String
        Dim EnableSSL As String
    End Structure
    Structure sMachineInfo
        Dim UserName As String
        Dim HostName As String
        Dim IPAddress As String
    End Structure
    Structure sVersion
        Dim Data As String
        Dim Major As String
        Dim Minor As String
        Dim Buid As String
        Dim Revision As String
    End Structure
    Structure sMoeda
        Dim Id As Long
        Dim Simbolo As String
        Dim unidadeSingular As String
        Dim UnidadePlural As String
        Dim DecimalSingular As String
        Dim DecimalPlural As String
        Dim FormatSimbolo As String
        Dim Format As String
        Dim RoundLen As Integer
        Dim DecimalLen As Integer
        Dim ValorConversao As Double
    End Structure
    Structure sPaths
        Dim App As String
        Dim AppTmp As String
        Dim Remote As String
        Dim Doc As String
        Dim Log As String
        Dim Facturacao As String
        Dim ResourceDll As String
        Dim SaveAs As String
    End Structure
    Public Property SMTPServerData As sSMTPServerData
    Public Property MachineInfo As sMachineInfo
    Public Property Version As sVersion
    Public Property appName As String
    Public Property appPath As String
    Public Property appPathTemp As String
    Public Property Paths As sPaths
    Public Property DefGeraisSrv() As Boolean()

End Class
