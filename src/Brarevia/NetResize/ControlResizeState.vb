Namespace Brarevia.NetResize

    ''' <summary>
    ''' The resize rule of one control type: which of font, children, size and location may change.
    ''' </summary>
    Friend Class ControlResizeState

        Public Property CanResizeFont As Boolean
        Public Property CanResizeChildren As Boolean
        Public Property CanResizeSize As Boolean
        Public Property CanResizeLocation As Boolean

        Public Sub New(ByVal fontEnabled As Boolean, ByVal childrenEnabled As Boolean, ByVal sizeEnabled As Boolean, ByVal locationEnabled As Boolean)
            CanResizeFont = fontEnabled
            CanResizeChildren = childrenEnabled
            CanResizeSize = sizeEnabled
            CanResizeLocation = locationEnabled
        End Sub

    End Class

End Namespace
