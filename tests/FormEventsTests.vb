Imports System.Reflection

''' <summary>
''' What the component does on the host form's load, show, close, paint and key events.
''' </summary>
Public Class FormEventsTests

    ''' <summary>
    ''' Runs the action on the first open form of the type name once it shows, from a timer that
    ''' also ticks inside a modal loop. Returns whether one was found.
    ''' </summary>
    Friend Shared Function WhileShowing(ByVal sTypeName As String, ByVal show As Action, ByVal action As Action(Of Form)) As Boolean
        ' Set by the timer's Tick handler and read by the wait loop after show returns; both run
        ' on the UI thread.
        Dim bFound As Boolean = False
        ' A Windows Forms timer ticks on the UI thread and keeps ticking inside a modal dialog's
        ' message loop, so the action runs while ShowDialog has not yet returned; it polls every
        ' 50 ms.
        Using oTimer As New Timer With {.Interval = 50}
            AddHandler oTimer.Tick,
                Sub()
                    For Each oOpen As Form In Application.OpenForms
                        If oOpen.GetType().Name = sTypeName AndAlso oOpen.Visible Then
                            ' Stopped before the action, so a tick inside a nested modal loop
                            ' started by the action cannot run the action a second time.
                            oTimer.Stop()
                            bFound = True
                            action(oOpen)
                            Return
                        End If
                    Next
                End Sub
            oTimer.Start()
            ' For a modal show this call returns only after the action has closed the form, so
            ' bFound is already True and the loop below is skipped.
            show()
            ' A non-modal show, or one that opens no matching form, gets at most one second of
            ' message pumping before False is returned.
            Dim dtEnd As Date = Date.Now.AddSeconds(1)
            While Not bFound AndAlso Date.Now < dtEnd
                Application.DoEvents()
            End While
        End Using
        Return bFound
    End Function

    ''' <summary>
    ''' Seeds a saved scale of 60 under the form's name and expects it applied when the form loads,
    ''' then expects 70 written back when the form closes. The section is deleted afterwards so
    ''' later runs start clean.
    ''' </summary>
    <Fact>
    Public Sub FontScaleIsSavedOnCloseAndRestoredOnLoad()
        ' The VB registry settings use "System.Windows.Forms" as the application name and the
        ' form's name as the section, so the form is named ScaleForm before it loads.
        SaveSetting("System.Windows.Forms", "ScaleForm", "FontsScale", "60")
        Try
            Dim oResizer As NetResize = ShowHosted(Sub(f, r) f.Name = "ScaleForm")
            Assert.Equal(60, oResizer.FontScalePercent)
            oResizer.FontScalePercent = 70
            oResizer.ParentForm.Close()
            Assert.Equal("70", GetSetting("System.Windows.Forms", "ScaleForm", "FontsScale"))
        Finally
            DeleteSetting("System.Windows.Forms", "ScaleForm")
        End Try
    End Sub

    ''' <summary>
    ''' The first form saves its bounds on close and the second form of the same name gets them
    ''' back. With RestoreSizeOnly the third keeps its own location (5,6) and takes only the saved
    ''' 500x400 size.
    ''' </summary>
    <Fact>
    Public Sub AutoSaveLayoutBringsBackTheFormLayout()
        Try
            Dim oFirst As NetResize = ShowHosted(
                Sub(f, r)
                    f.Name = "LayoutForm"
                    r.AutoSaveLayout = True
                End Sub)
            oFirst.ParentForm.Bounds = New Rectangle(30, 40, 500, 400)
            oFirst.ParentForm.Close()

            Dim oSecond As NetResize = ShowHosted(
                Sub(f, r)
                    f.Name = "LayoutForm"
                    r.AutoSaveLayout = True
                End Sub)
            Using oForm As Form = oSecond.ParentForm
                Assert.Equal(New Rectangle(30, 40, 500, 400), oForm.Bounds)
            End Using

            Dim oSizeOnly As NetResize = ShowHosted(
                Sub(f, r)
                    f.Name = "LayoutForm"
                    f.Location = New Point(5, 6)
                    r.AutoSaveLayout = True
                    r.RestoreSizeOnly = True
                End Sub)
            Using oForm As Form = oSizeOnly.ParentForm
                Assert.Equal(New Rectangle(5, 6, 500, 400), oForm.Bounds)
            End Using
        Finally
            DeleteSetting("System.Windows.Forms", "LayoutForm")
        End Try
    End Sub

    ''' <summary>
    ''' The host sets a manual start position, so any centring here comes from the override; the
    ''' expected point is computed on the working area with integer division.
    ''' </summary>
    <Fact>
    Public Sub StartPositionOverrideCentersTheForm()
        Dim oResizer As NetResize = ShowHosted(Sub(f, r) r.FormStartPositionOverride = True)
        Using oForm As Form = oResizer.ParentForm
            Dim rArea As Rectangle = Screen.FromControl(oForm).WorkingArea
            Assert.Equal(New Point(rArea.X + (rArea.Width - oForm.Width) \ 2, rArea.Y + (rArea.Height - oForm.Height) \ 2), oForm.Location)
        End Using
    End Sub

    <Fact>
    Public Sub FadeEffectEndsOpaqueWhenShownAndClearWhenClosed()
        ' With speed 1 the fade is expected to finish before ShowHosted returns, leaving opacity
        ' 1, and Close is expected to leave it at 0.
        Dim oResizer As NetResize = ShowHosted(
            Sub(f, r)
                r.FormFadeEffect = True
                r.FormFadeSpeed = 1
            End Sub)
        Dim oForm As Form = oResizer.ParentForm
        Assert.Equal(1.0, oForm.Opacity)
        oForm.Close()
        Assert.Equal(0.0, oForm.Opacity)
    End Sub

    <Fact>
    Public Sub GradientPaintsTheBackground()
        Dim oResizer As NetResize = ShowHosted(
            Sub(f, r)
                r.GradientStartColor = Color.Red
                r.GradientEndColor = Color.Blue
                r.GradientEnabled = True
            End Sub)
        Using oForm As Form = oResizer.ParentForm, oBitmap As New Bitmap(400, 300)
            ' Refresh paints at once; the client area is then copied from the screen, so the form
            ' must be visible and uncovered.
            oForm.Refresh()
            Using oGraphics As Graphics = Graphics.FromImage(oBitmap)
                oGraphics.CopyFromScreen(oForm.PointToScreen(Point.Empty), Point.Empty, oBitmap.Size)
            End Using
            ' One pixel near the top and one near the bottom of the 400x300 client: mostly red
            ' above and mostly blue below means the gradient runs from the start colour at the top
            ' to the end colour at the bottom.
            Dim oTop As Color = oBitmap.GetPixel(200, 2)
            Dim oBottom As Color = oBitmap.GetPixel(200, 297)
            Assert.True(oTop.R > 200 AndAlso oTop.B < 50, oTop.ToString())
            Assert.True(oBottom.B > 200 AndAlso oBottom.R < 50, oBottom.ToString())
        End Using
    End Sub

    <Fact>
    Public Sub ShortcutOpensTheFontScaleDialogOnlyWhenEnabled()
        Dim oResizer As NetResize = ShowHosted(Sub(f, r) AddControl(Of Button)(f, 10, 10, 80, 24))
        Using oForm As Form = oResizer.ParentForm
            Dim oKeyDown As MethodInfo = GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance)
            ' Calls the form's protected OnKeyDown by reflection with Ctrl+Shift+Z, the shortcut
            ' expected to open the Font Scale dialog.
            Dim press As Action = Sub() oKeyDown.Invoke(oForm, {New KeyEventArgs(Keys.Control Or Keys.Shift Or Keys.Z)})
            Assert.True(WhileShowing("FontScaleDialog", press, Sub(d) d.Close()))
            oResizer.FontScaleDialogEnabled = False
            ' Once the dialog is disabled, no dialog appears within WhileShowing's one second, so
            ' it returns False.
            Assert.False(WhileShowing("FontScaleDialog", press, Sub(d) d.Close()))
        End Using
    End Sub

End Class
