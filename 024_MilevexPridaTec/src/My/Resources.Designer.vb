Namespace My.Resources

    ''' <summary>The images the form uses (My.Resources.Resources.*).</summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("Milevex.PridaTec.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property ajuda16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ajuda16x16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property cancelar_28x28() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("cancelar_28x28"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Copy_of_export() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Copy_of_export"), Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
