Namespace Brarevia.NetResize

    ''' <summary>
    ''' The bounds a child control had when its container's layout was recorded.
    ''' </summary>
    Friend Class BoundsSnapshot

        Public ReadOnly Control As Control
        Public ReadOnly Left As Integer
        Public ReadOnly Top As Integer
        Public ReadOnly Width As Integer
        Public ReadOnly Height As Integer

        Public Sub New(ByVal oControl As Control)
            Control = oControl
            Left = oControl.Left
            Top = oControl.Top
            Width = oControl.Width
            Height = oControl.Height
        End Sub

    End Class

End Namespace
