Namespace Infragistics.Win
''' <summary>
''' Lets a filter adjust a text element once its children exist.
''' </summary>
Friend Interface IUIElementCreationFilter

    ''' <summary>
    ''' Called after the child elements for the primary text element
    ''' have been created.
    ''' </summary>
    ''' <param name="parent">Primary text element</param>
    Sub AfterCreateChildElements(ByVal parent As TextUIElement)

End Interface
End Namespace
