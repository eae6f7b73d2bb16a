Namespace My.Resources

    ''' <summary>The images the forms use (My.Resources.Resources.*).</summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("Milevex.ElsaTix.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property ok_28x28() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ok_28x28"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property apagar28x28() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("apagar28x28"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PREVIOUS_28x28() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PREVIOUS_28x28"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property NEXT_28x28() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("NEXT_28x28"), Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
