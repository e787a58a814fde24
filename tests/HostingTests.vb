''' <summary>
''' Hosting at run time, as the constructors' descriptions offer it.
''' </summary>
Public Class HostingTests

    ''' <summary>
    ''' Hosts its NetResize from its constructor, or with bFromLoad from its Load handler.
    ''' </summary>
    Private Class RuntimeHostedForm
        Inherits Form
        ''' <summary>
        ''' Its design bounds (10,10,80,24) scale to (15,15,120,36) at the 600x450 client.
        ''' </summary>
        Public ReadOnly Button1 As New Button With {.Bounds = New Rectangle(10, 10, 80, 24)}
        Public Resizer As NetResize

        Public Sub New(ByVal bFromLoad As Boolean)
            ClientSize = New Size(400, 300)
            Controls.Add(Button1)
            If bFromLoad Then
                ' Created in the Load handler with the second argument True; the constructor path
                ' uses the one-argument overload.
                AddHandler Load, Sub() Resizer = New NetResize(Me, True)
            Else
                Resizer = New NetResize(Me)
            End If
        End Sub
    End Class

    <Fact>
    Public Sub RuntimeHostingScalesLikeTheDesigner()
        ' Each hosting path is expected to leave the button unscaled at show, scale it by 1.5, and
        ' return it exactly to its design bounds.
        For Each oForm As RuntimeHostedForm In {New RuntimeHostedForm(False), New RuntimeHostedForm(True)}
            Using oForm
                oForm.Show()
                Application.DoEvents()
                Assert.Equal(New Rectangle(10, 10, 80, 24), oForm.Button1.Bounds)
                ResizeClient(oForm, 600, 450)
                Assert.Equal(New Rectangle(15, 15, 120, 36), oForm.Button1.Bounds)
                ResizeClient(oForm, 400, 300)
                Assert.Equal(New Rectangle(10, 10, 80, 24), oForm.Button1.Bounds)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub RuntimeHostingCanSetTheFormSize()
        Using oForm As New Form()
            ' The size overload is expected to set the form's outer Size, not its client size, to
            ' 800x600.
            Dim oResizer As New NetResize(oForm, 800, 600)
            Assert.Equal(New Size(800, 600), oForm.Size)
        End Using
    End Sub

    <Fact>
    Public Sub DisposedComponentLetsGoOfItsForm()
        Dim oButton As Button = Nothing
        Dim oResizer As NetResize = ShowHosted(Sub(f, r) oButton = AddControl(Of Button)(f, 10, 10, 80, 24))
        Using oForm As Form = oResizer.ParentForm
            ' After Dispose, a resize is expected to leave the button at its design bounds.
            oResizer.Dispose()
            Assert.True(oResizer.IsDisposed)
            ResizeClient(oForm, 600, 450)
            Assert.Equal(New Rectangle(10, 10, 80, 24), oButton.Bounds)
        End Using
    End Sub

End Class
