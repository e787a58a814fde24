Namespace Brarevia.NetResize

    ''' <summary>
    ''' Tells a handler which control has been resized. Clearing both CtrlResize and FontResize
    ''' keeps the control's children as they are.
    ''' </summary>
    Public Class AfterControlResizeEventArgs
        Inherits BeforeControlResizeEventArgs

        Public Sub New(ByVal oControl As Control, ByVal bCtrlResize As Boolean, ByVal bFontResize As Boolean, ByVal sngRatioHeight As Single, ByVal sngRatioWidth As Single, ByVal sngRatioFont As Single)
            MyBase.New(oControl, bCtrlResize, bFontResize, sngRatioHeight, sngRatioWidth, sngRatioFont)
        End Sub

    End Class

End Namespace
