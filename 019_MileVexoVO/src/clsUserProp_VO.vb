''' <summary>
''' Describes a user record: ids, login, contact and admission data, four rates, directory-domain
''' fields, and arrays of privileges, general flags and groups, each Nothing until assigned.
''' INACTIVO is exposed as a String but stored in the Integer _INACTIVO, and it relies on implicit
''' conversion both ways. Setting "1" stores 1, which reads back as "1", while non-numeric text
''' fails inside the setter. The nested clsUserFind_VO keeps Inactivo as a plain Integer.
''' </summary>
Public Class clsUserProp_VO
    Structure sGroups
        Dim Nome As String
        Dim ID As Long
    End Structure
    Class clsUserFind_VO
        Public Property Inactivo As Integer
        Public Property Id_Utiliza As Long
    End Class
    Public Property Id_Utiliza As Long
    Public Property Id_Pessoa As Long
    Public Property Privilegios As Boolean()
    Public Property DefGerais As Boolean()
    Public Property Groups As sGroups()
    Public Property LOGIN As String
    Private _INACTIVO As Integer
    Public Property INACTIVO As String
        Get
            Return _INACTIVO
        End Get
        Set(value As String)
            _INACTIVO = value
        End Set
    End Property
    Public Property NomeProfissional As String
    Public Property Email1 As String
    Public Property Email2 As String
    Public Property Data_Admissao As String
    Public Property Tarifa_NI As Double
    Public Property Tarifa_NC As Double
    Public Property Tarifa_EI As Double
    Public Property Tarifa_EC As Double
    Public Property Iniciais As String
    Public Property IS_AD As Integer
    Public Property Dominio_AD As String
    Public Property Escalao_Numero As Integer
    Public Property No_WorkFlow As Integer
End Class
