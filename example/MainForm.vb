''' <summary>
''' A form with a NetResize dropped on it: drag it larger and its controls grow in proportion.
''' </summary>
Public Class MainForm

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
