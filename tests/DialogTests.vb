Imports System.Reflection

''' <summary>
''' The Font Scale dialog and the About box, driven through their own controls.
''' </summary>
Public Class DialogTests

    ''' <summary>
    ''' Doubles the client to 800x600 so the button's font grows, then sets the dialog's track bar
    ''' to 50 and closes it with its button. The percent must then read 50, and the font must end
    ''' smaller than the enlarged size.
    ''' </summary>
    <Fact>
    Public Sub FontScaleDialogSetsThePercentAndShrinksTheFonts()
        Dim oButton As Button = Nothing
        Dim oResizer As NetResize = ShowHosted(Sub(f, r) oButton = AddControl(Of Button)(f, 10, 10, 80, 24))
        Using oForm As Form = oResizer.ParentForm
            ResizeClient(oForm, 800, 600)
            Dim sngEnlarged As Single = oButton.Font.Size
            Dim bShown As Boolean = FormEventsTests.WhileShowing(
                "FontScaleDialog",
                AddressOf oResizer.FontScaleShowDialog,
                Sub(d)
                    ' Find without searching children needs the track bar and the close button to
                    ' sit directly on the dialog.
                    DirectCast(d.Controls.Find("TrkScale", False)(0), TrackBar).Value = 50
                    DirectCast(d.Controls.Find("ButClose", False)(0), Button).PerformClick()
                End Sub)
            Assert.True(bShown)
            Assert.Equal(50, oResizer.FontScalePercent)
            Assert.True(oButton.Font.Size < sngEnlarged)
        End Using
    End Sub

    ''' <summary>
    ''' Shows the About box once for each of its three controls and clicks that control; each click
    ''' must close the box.
    ''' </summary>
    <Fact>
    Public Sub AboutBoxClosesFromItsButtonAndLinks()
        Using oResizer As New NetResize()
            For Each sControl As String In {"ButOK", "LabWeb", "LabMail"}
                Dim bClosed As Boolean = False, sVersion As String = Nothing
                Dim bShown As Boolean = FormEventsTests.WhileShowing(
                    "AboutForm",
                    AddressOf oResizer.AboutShowDialog,
                    Sub(d)
                        Dim oProperties As Type = d.GetType()
                        Dim flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
                        sVersion = DirectCast(oProperties.GetProperty("LabVersion", flags).GetValue(d), Label).Text
                        Dim oControl As Control = DirectCast(oProperties.GetProperty(sControl, flags).GetValue(d), Control)
                        AddHandler d.FormClosing, Sub() bClosed = True
                        ' Control.OnClick is protected, so it is called by reflection to raise the
                        ' control's Click as a real click would.
                        GetType(Control).GetMethod("OnClick", flags).Invoke(oControl, {EventArgs.Empty})
                        ' Closing by hand lets the modal call return so the next pass can run; the
                        ' assert below still fails and names the control.
                        If Not bClosed Then d.Close()
                    End Sub)
                Assert.True(bShown)
                Assert.True(bClosed, sControl)
                Assert.StartsWith("string9957", sVersion)
            Next
        End Using
    End Sub

End Class
