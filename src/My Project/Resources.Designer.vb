Namespace My.Resources

    'Imágenes del programa y textos de cada idioma (MultiLenguaje), de Resources.resx y sus
    'variantes por cultura.
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("Datatransfer2.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Private Function Imagen(ByVal nombre As String) As Bitmap
            Return CType(ResourceManager.GetObject(nombre), Bitmap)
        End Function

        Friend ReadOnly Property Logo() As Bitmap
            Get
                Return Imagen("Logo")
            End Get
        End Property

        Friend ReadOnly Property GifEspera() As Bitmap
            Get
                Return Imagen("GifEspera")
            End Get
        End Property

        Friend ReadOnly Property fondo() As Bitmap
            Get
                Return Imagen("fondo")
            End Get
        End Property

        Friend ReadOnly Property fondo2() As Bitmap
            Get
                Return Imagen("fondo2")
            End Get
        End Property

        Friend ReadOnly Property Esp() As Bitmap
            Get
                Return Imagen("Esp")
            End Get
        End Property

        Friend ReadOnly Property UK() As Bitmap
            Get
                Return Imagen("UK")
            End Get
        End Property

        Friend ReadOnly Property Fra() As Bitmap
            Get
                Return Imagen("Fra")
            End Get
        End Property

        Friend ReadOnly Property Deu() As Bitmap
            Get
                Return Imagen("Deu")
            End Get
        End Property

        Friend ReadOnly Property PT() As Bitmap
            Get
                Return Imagen("PT")
            End Get
        End Property
    End Module
End Namespace
