Namespace My.Resources

    ''' <summary>The images the ribbon, the menus and the windows use (My.Resources.* and My.Resources.Resources.*).</summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("PribeTec.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property tools16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tools16x16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property classificar_email_16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("classificar_email_16x16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property regras_16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("regras_16x16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property calendario_16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("calendario_16x16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property partilhar_calendario_16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("partilhar_calendario_16x16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property consultar_16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("consultar_16x16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property JG() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("JG"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property outlook_16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("outlook_16x16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Accao_OK() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Accao_OK"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Apagar() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Apagar"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Encontrar() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Encontrar"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property cancelar() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("cancelar"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property clienteColectivo() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("clienteColectivo"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property documento() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("documento"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property exportar_28x28() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("exportar_28x28"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property novo_28x28() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("novo_28x28"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property refresh_28x28() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("refresh_28x28"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property salvar_28x28() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("salvar_28x28"), Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
