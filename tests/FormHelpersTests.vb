''' <summary>
''' The component's form-level calls and properties, each on a shown form.
''' </summary>
Public Class FormHelpersTests

    <Fact>
    Public Sub FormPlacementCalls()
        Dim oResizer As NetResize = ShowHosted(Sub(f, r) f.Location = New Point(3, 4))
        Using oForm As Form = oResizer.ParentForm
            ' Index 99 serves as a screen beyond those present; the form is expected to stay at
            ' (3,4).
            oResizer.MoveFormToScreen(99)
            Assert.Equal(New Point(3, 4), oForm.Location)

            oResizer.FormCenter()
            Dim rArea As Rectangle = Screen.FromControl(oForm).WorkingArea
            Assert.Equal(New Point(rArea.X + (rArea.Width - oForm.Width) \ 2, rArea.Y + (rArea.Height - oForm.Height) \ 2), oForm.Location)

            Dim oSize As Size = oForm.Size
            Dim rScreen As Rectangle = Screen.FromControl(oForm).Bounds
            ' Passing half the screen's width and height is expected to double the form's size,
            ' the actual resolution over the given one; 1920 over 960, for example, gives 2.
            oResizer.ChangeFormResolution(rScreen.Width \ 2, rScreen.Height \ 2)
            Assert.Equal(New Size(oSize.Width * 2, oSize.Height * 2), oForm.Size)
        End Using
    End Sub

    <Fact>
    Public Sub ShowFormAndSelectFormHandleMdiChildren()
        ' Disposing the MDI parent at the end of the Using takes its child forms with it.
        Using oParent As New Form With {.IsMdiContainer = True, .ClientSize = New Size(600, 400)}
            oParent.Show()
            Dim oFirst As New Form With {.MdiParent = oParent}, oSecond As New Form With {.MdiParent = oParent}
            NetResize.ShowForm(oFirst)
            NetResize.ShowForm(oSecond)
            ' ShowForm and SelectForm take effect through window messages, so DoEvents runs before
            ' each check.
            Application.DoEvents()
            Assert.True(oFirst.Visible AndAlso oSecond.Visible)
            NetResize.SelectForm(oFirst)
            Application.DoEvents()
            Assert.Same(oFirst, oParent.ActiveMdiChild)
        End Using
    End Sub

    ''' <summary>
    ''' After the grow to 600x450 the button is moved by hand. Refresh reapplies the scale to the
    ''' design bounds (10,10,80,24), giving (15,15,120,36) again, and once Enabled is False the
    ''' shrink leaves the button there.
    ''' </summary>
    <Fact>
    Public Sub RefreshAndEnabledDecideWhenControlsMove()
        Dim oButton As Button = Nothing
        Dim oResizer As NetResize = ShowHosted(Sub(f, r) oButton = AddControl(Of Button)(f, 10, 10, 80, 24))
        Using oForm As Form = oResizer.ParentForm
            ResizeClient(oForm, 600, 450)
            oButton.Bounds = New Rectangle(0, 0, 10, 10)
            oResizer.Refresh()
            Assert.Equal(New Rectangle(15, 15, 120, 36), oButton.Bounds)

            oResizer.Enabled = False
            ResizeClient(oForm, 400, 300)
            Assert.Equal(New Rectangle(15, 15, 120, 36), oButton.Bounds)
        End Using
    End Sub

    ''' <summary>
    ''' 600x375 against the 400x300 design gives 1.5 across and 1.25 down; the font ratio is
    ''' expected to take the smaller, 1.25.
    ''' </summary>
    <Fact>
    Public Sub CurrentRatiosFollowTheClientArea()
        Dim oResizer As NetResize = ShowHosted(Sub(f, r) AddControl(Of Button)(f, 10, 10, 80, 24))
        Using oForm As Form = oResizer.ParentForm
            ResizeClient(oForm, 600, 375)
            Assert.Equal(1.5F, oResizer.CurrentRatioWidth)
            Assert.Equal(1.25F, oResizer.CurrentRatioHeight)
            Assert.Equal(1.25F, oResizer.CurrentRatioFont)
        End Using
    End Sub

    <Fact>
    Public Sub DesignDpiAndFontScaleChangeTheFontGrowth()
        Dim oButton As Button = Nothing
        Dim oResizer As NetResize = ShowHosted(Sub(f, r) oButton = AddControl(Of Button)(f, 10, 10, 80, 24))
        Using oForm As Form = oResizer.ParentForm
            Dim sngFont As Single = oButton.Font.Size
            ' The shared native helper is called by reflection; the DPI checks below rely on it
            ' reporting Windows 8.1 or later.
            Dim oVersionQuery = GetType(NetResize).Assembly.GetType("Shared.NativeMethods").GetMethod("IsWindows8Point1OrGreater")
            Assert.True(CBool(oVersionQuery.Invoke(Nothing, Nothing)))
            ' A design DPI of 144 is expected to give a font factor of 1.5 and to grow the
            ' button's font, rounded to two places, by that factor; 96 is set back before the next
            ' step.
            oResizer.DPIDesignValue = 144
            Assert.Equal(1.5F, oResizer.DPIFontFactor)
            Assert.Equal(CSng(Math.Round(sngFont, 2)) * 1.5F, oButton.Font.Size, 2)
            oResizer.DPIDesignValue = 96

            oResizer.FontScalePercent = 50
            ' 150 is expected to be refused, leaving 50 in place.
            oResizer.FontScalePercent = 150
            Assert.Equal(50, oResizer.FontScalePercent)
            ResizeClient(oForm, 600, 450)
            ' At ratio 1.5 with the font scale at 50 percent, half of the 0.5 growth applies, so
            ' the font is expected at 1.25 times its starting size.
            Assert.Equal(CSng(Math.Round(sngFont * 1.25F, 2)), oButton.Font.Size, 2)
        End Using
    End Sub

    ''' <summary>
    ''' Two buttons with equal fonts are expected to share one scaled Font object, and to get
    ''' separate objects once the cache is disabled.
    ''' </summary>
    <Fact>
    Public Sub DisabledFontCacheGivesEachControlItsOwnFont()
        Dim oButtons As New List(Of Button)
        Dim oResizer As NetResize = ShowHosted(
            Sub(f, r)
                oButtons.Add(AddControl(Of Button)(f, 10, 10, 80, 24))
                oButtons.Add(AddControl(Of Button)(f, 10, 50, 80, 24))
            End Sub)
        Using oForm As Form = oResizer.ParentForm
            ResizeClient(oForm, 600, 450)
            Assert.Same(oButtons(0).Font, oButtons(1).Font)
            oResizer.DisableFontsCache = True
            ResizeClient(oForm, 800, 600)
            Assert.NotSame(oButtons(0).Font, oButtons(1).Font)
        End Using
    End Sub

    <Fact>
    Public Sub MinimumAndMaximumSizes()
        ' OriginalMinimumSize is expected to make the form's shown size its minimum size.
        Dim oResizer As NetResize = ShowHosted(Sub(f, r) r.OriginalMinimumSize = True)
        Using oForm As Form = oResizer.ParentForm
            Assert.Equal(oForm.Size, oForm.MinimumSize)
            oResizer.MaximumSize = New Size(900, 700)
            oResizer.MinimumSize = New Size(300, 200)
            Assert.Equal(New Size(900, 700), oForm.MaximumSize)
            Assert.Equal(New Size(300, 200), oResizer.MinimumSize)
        End Using
    End Sub

End Class
