Namespace Brarevia.NetResize

    ''' <summary>
    ''' Tells a handler which control is about to be resized and with which ratios. Clearing
    ''' CtrlResize keeps the control's bounds, clearing FontResize keeps its font.
    ''' </summary>
    Public Class BeforeControlResizeEventArgs
        Inherits EventArgs

        Public Sub New(ByVal oControl As Control, ByVal bCtrlResize As Boolean, ByVal bFontResize As Boolean, ByVal sngRatioHeight As Single, ByVal sngRatioWidth As Single, ByVal sngRatioFont As Single)
            Control = oControl
            CtrlResize = bCtrlResize
            FontResize = bFontResize
            RatioHeight = sngRatioHeight
            RatioWidth = sngRatioWidth
            RatioFont = sngRatioFont
        End Sub

        Public ReadOnly Property Control As Control
        Public Property CtrlResize As Boolean
        Public Property FontResize As Boolean
        Public ReadOnly Property RatioHeight As Single
        Public ReadOnly Property RatioWidth As Single
        Public ReadOnly Property RatioFont As Single

    End Class

End Namespace
