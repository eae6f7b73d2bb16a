Namespace Infragistics.Win

''' <summary>
''' Lets a filter adjust a text element after its children are created.
''' </summary>
Friend Interface IUIElementCreationFilter

	''' <summary>
	''' Invoked after the child elements of the given element have been created.
	''' </summary>
	''' <param name="parent">The element whose child elements were created.</param>
	Sub AfterCreateChildElements(parent As TextUIElement)

End Interface

End Namespace
