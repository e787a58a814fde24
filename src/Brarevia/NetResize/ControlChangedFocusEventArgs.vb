Namespace Brarevia.NetResize

    ''' <summary>
    ''' Names the control of the hosted form that received the focus.
    ''' </summary>
    Public Class ControlChangedFocusEventArgs
        Inherits EventArgs

        Public Sub New(ByVal oControl As Control)
            Control = oControl
        End Sub

        Public ReadOnly Property Control As Control

    End Class

End Namespace
