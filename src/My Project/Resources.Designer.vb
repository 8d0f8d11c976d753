Namespace My.Resources

    '''<summary>
    '''  The images of the window's collapse, expand and minimize buttons.
    '''</summary>
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("ZoneDial_Status_Window.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property expand() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("expand"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property minimize() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("minimize"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property shrink1() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("shrink1"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
