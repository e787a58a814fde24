''' <summary>
''' Hosts a NetResize on a new form of client 400x300 the way the designer writes it: BeginInit,
''' the controls, ParentControl, EndInit; then shows the form.
''' </summary>
Friend Module FormHost

    Friend Function ShowHosted(ByVal addControls As Action(Of Form, NetResize)) As NetResize
        Dim oForm As New Form With {.Name = "HostForm", .ClientSize = New Size(400, 300), .StartPosition = FormStartPosition.Manual}
        Dim oResizer As New NetResize(New System.ComponentModel.Container())
        oResizer.BeginInit()
        addControls(oForm, oResizer)
        oResizer.ParentControl = oForm
        oResizer.EndInit()
        oForm.Show()
        Application.DoEvents()
        Return oResizer
    End Function

    Friend Sub ResizeClient(ByVal oForm As Form, ByVal iWidth As Integer, ByVal iHeight As Integer)
        oForm.ClientSize = New Size(iWidth, iHeight)
        Application.DoEvents()
    End Sub

    Friend Function AddControl(Of T As {Control, New})(ByVal oParent As Control, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer) As T
        Dim oControl As New T With {.Bounds = New Rectangle(x, y, w, h)}
        oParent.Controls.Add(oControl)
        Return oControl
    End Function

End Module
