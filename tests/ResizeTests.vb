''' <summary>
''' Grows the client to 600x450 and back to 400x300, on the example MainForm and on a hosted form
''' with a panel and a group box. Each bound is expected to be its design value times 1.5: Button1's
''' (10,10,80,24) becomes (15,15,120,36), and the anchored child of the panel, (100,150,70,30),
''' becomes (150,225,105,45). Going back to the design size must return every bound and font size
''' exactly, with no rounding drift.
''' </summary>
Public Class ResizeTests

    <Fact>
    Public Sub ExampleFormScalesItsControlsAndRestoresThem()
        Using oForm As New MainForm()
            oForm.Show()
            Application.DoEvents()
            Dim oButton As Control = oForm.Controls.Find("Button1", True)(0)
            Dim oLabel As Control = oForm.Controls.Find("Label1", True)(0)
            Dim oCheck As Control = oForm.Controls.Find("CheckBox1", True)(0)
            Dim sngFont As Single = oButton.Font.Size
            Dim rCheck As Rectangle = oCheck.Bounds
            Assert.Equal(New Rectangle(10, 10, 80, 24), oButton.Bounds)

            ResizeClient(oForm, 600, 450)
            Assert.Equal(New Rectangle(15, 15, 120, 36), oButton.Bounds)
            Assert.InRange(oButton.Font.Size / sngFont, 1.45F, 1.55F)
            ' Label1 is expected to keep the starting font size while the button's font grows.
            Assert.Equal(sngFont, oLabel.Font.Size)
            Assert.Equal(New Rectangle(30, 30, 225, 36), oCheck.Bounds)

            ResizeClient(oForm, 400, 300)
            Assert.Equal(New Rectangle(10, 10, 80, 24), oButton.Bounds)
            Assert.Equal(rCheck, oCheck.Bounds)
            Assert.Equal(sngFont, oButton.Font.Size)
        End Using
    End Sub

    <Fact>
    Public Sub AnchoredChildrenOfContainersComeBackExactly()
        Dim oPanel As Panel = Nothing, oGroup As GroupBox = Nothing
        Dim oInPanel As Button = Nothing, oInGroup As Button = Nothing
        Dim oResizer As NetResize = ShowHosted(
            Sub(f, r)
                oPanel = AddControl(Of Panel)(f, 10, 10, 180, 200)
                oInPanel = AddControl(Of Button)(oPanel, 100, 150, 70, 30)
                ' Anchored right and bottom, the button is still expected to scale from its own
                ' design bounds rather than follow the panel's edges.
                oInPanel.Anchor = AnchorStyles.Right Or AnchorStyles.Bottom
                oGroup = AddControl(Of GroupBox)(f, 200, 10, 180, 200)
                oInGroup = AddControl(Of Button)(oGroup, 20, 30, 60, 30)
            End Sub)
        Using oForm As Form = oResizer.ParentForm
            Dim rPanel As Rectangle = oPanel.Bounds, rInPanel As Rectangle = oInPanel.Bounds
            Dim rGroup As Rectangle = oGroup.Bounds, rInGroup As Rectangle = oInGroup.Bounds

            ResizeClient(oForm, 600, 450)
            Assert.Equal(New Rectangle(15, 15, 270, 300), oPanel.Bounds)
            Assert.Equal(New Rectangle(150, 225, 105, 45), oInPanel.Bounds)
            Assert.Equal(New Rectangle(300, 15, 270, 300), oGroup.Bounds)

            ResizeClient(oForm, 400, 300)
            Assert.Equal(rPanel, oPanel.Bounds)
            Assert.Equal(rInPanel, oInPanel.Bounds)
            Assert.Equal(rGroup, oGroup.Bounds)
            Assert.Equal(rInGroup, oInGroup.Bounds)
        End Using
    End Sub

End Class
