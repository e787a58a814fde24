Namespace Brarevia.NetResize
''' <summary>
''' Shows the FontScalePercent of a NetResize component and sets it, from 0 to 100, while the user
''' moves the slider, so the fonts of the form rescale as it changes.
''' </summary>
Partial Class FontScaleDialog

    Private _resizeComponent As NetResize = Nothing

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Property ResizeComponent As NetResize
        Get
            Return _resizeComponent
        End Get
        Set(ByVal value As NetResize)
            _resizeComponent = value
            If (value IsNot Nothing) Then
                Me.TrkScale.Value = value.FontScalePercent
            End If
        End Set
    End Property

    Private Sub TrkScale_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrkScale.ValueChanged
        Me.LabScale.Text = Me.TrkScale.Value.ToString() & " %"
        If (_resizeComponent IsNot Nothing) Then
            _resizeComponent.FontScalePercent = Me.TrkScale.Value
        End If
    End Sub
End Class
End Namespace
