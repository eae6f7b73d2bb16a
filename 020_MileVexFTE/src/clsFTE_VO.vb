''' <summary>
''' Holds the settings for building an XML billing document: the document type, the XML declaration
''' fields, a processing-instruction string and the attributes of the root Invoice node. Only
''' DocumentType is reached through a property; callers set the other members directly as public
''' fields.
''' </summary>
Public Class clsFTE_VO

    Public Enum eBillingReference
        DebitNoteDocumentReference = 0
        CreditNoteDocumentReference = 1
        InvoiceDocumentReference = 2
    End Enum

    Public Enum eDocumentType
        edt_NaoDefinido = 0
        edt_Factura = 1
        edt_NotaCredito = 2
        edt_NotaDebito = 3
    End Enum

    Public Property DocumentType() As eDocumentType
        Get
            Return Me._DocumentType
        End Get
        Set(ByVal value As eDocumentType)
            Me._DocumentType = value
        End Set
    End Property

    Private _DocumentType As eDocumentType

    Public Structure sXMLDeclaration
        Dim Version As String
        Dim Encoding As String
        Dim StandAlone As String '("yes" or "no")
    End Structure
    Public XMLDeclaration As sXMLDeclaration

    Public XMLProcessingInstruction As String

    Public Structure sBaseAttributes
        Dim Name As String
        Dim Value As String
    End Structure

    Public Structure sInvoice
        ''' <summary>
        ''' Const members of a structure are shared, so every sInvoice has the same root node name.
        ''' </summary>
        Public Const MainNode As String = "Invoice"
        ''' <summary>
        ''' The array stays Nothing until a caller sizes it. Each entry is one name/value attribute
        ''' pair.
        ''' </summary>
        Dim BaseAttributes() As sBaseAttributes

    End Structure
    Public Invoice As sInvoice

End Class
