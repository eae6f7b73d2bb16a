' Value-object classes that 010 and 025 name only in their Imports and that hold nothing.
Public Class clsCnnString_VO
End Class

Public Class clsEscritor_VO
End Class

Public Class clsFacturas_VO
End Class

Public Class clsGeneric_VO
End Class

Public Module ModGeneric
End Module
