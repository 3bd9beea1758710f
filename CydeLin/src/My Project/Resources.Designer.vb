' Images of CydeLin (My Project/Resources.resx).
Namespace My.Resources
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("CydeLin.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property fire_16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fire_16x16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property metal_tiling_64x64() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("metal_tiling_64x64"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
