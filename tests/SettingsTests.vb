''' <summary>
''' The per-control settings, the Tag keywords, the resize events and the exclusions.
''' </summary>
Public Class SettingsTests

    ''' <summary>
    ''' Six buttons, 40 pixels apart, each get one setting or Tag. After the grow to 600x450, each
    ''' is expected to keep only the aspect its setting names: with size off it gives (15,15,80,24),
    ''' and with location off (10,50,120,36).
    ''' </summary>
    <Fact>
    Public Sub EachSettingKeepsItsAspectOfTheControl()
        Dim oButtons As New List(Of Button)
        Dim oResizer As NetResize = ShowHosted(
            Sub(f, r)
                For i As Integer = 0 To 5
                    oButtons.Add(AddControl(Of Button)(f, 10, 10 + 40 * i, 80, 24))
                Next
                r.SetResizeSize(oButtons(0), False)
                r.SetResizeLocation(oButtons(1), False)
                r.SetResizeFont(oButtons(2), False)
                r.SetResizeControl(oButtons(3), False)
                ' A string Tag keyword; only the font is checked, and it is expected to stay at
                ' its starting size.
                oButtons(4).Tag = "noResizeFont"
                ' A Tag that is not a string is expected to count as no keyword, so the button
                ' scales fully: (10,210,80,24) becomes (15,315,120,36).
                oButtons(5).Tag = New Object()
            End Sub)
        Using oForm As Form = oResizer.ParentForm
            Dim sngFont As Single = oButtons(0).Font.Size
            Assert.False(oResizer.GetResizeSize(oButtons(0)))
            Assert.False(oResizer.GetResizeLocation(oButtons(1)))
            Assert.False(oResizer.GetResizeFont(oButtons(2)))
            Assert.False(oResizer.GetResizeControl(oButtons(3)))
            Assert.True(oResizer.GetResizeControl(oButtons(5)))

            ResizeClient(oForm, 600, 450)
            Assert.Equal(New Rectangle(15, 15, 80, 24), oButtons(0).Bounds)
            Assert.Equal(New Rectangle(10, 50, 120, 36), oButtons(1).Bounds)
            Assert.Equal(sngFont, oButtons(2).Font.Size)
            ' With the control setting off, the bounds are expected to stay put while the font
            ' still grows.
            Assert.Equal(New Rectangle(10, 130, 80, 24), oButtons(3).Bounds)
            Assert.True(oButtons(3).Font.Size > sngFont)
            Assert.Equal(sngFont, oButtons(4).Font.Size)
            Assert.Equal(New Rectangle(15, 315, 120, 36), oButtons(5).Bounds)
            Assert.True(oButtons(5).Font.Size > sngFont)
        End Using
    End Sub

    ''' <summary>
    ''' 600x600 gives a height ratio of 2; the allowed box must turn multiline and double its
    ''' height, and the other must stay single-line.
    ''' </summary>
    <Fact>
    Public Sub AllowedMultilineTextBoxTakesItsScaledHeight()
        Dim oAllowed As TextBox = Nothing, oSingle As TextBox = Nothing
        Dim oResizer As NetResize = ShowHosted(
            Sub(f, r)
                oAllowed = AddControl(Of TextBox)(f, 10, 10, 100, 20)
                oSingle = AddControl(Of TextBox)(f, 10, 50, 100, 20)
                r.SetResizeTextBoxMultiline(oAllowed, True)
            End Sub)
        Using oForm As Form = oResizer.ParentForm
            ' Read after the form is shown, because a single-line TextBox sets its own height from
            ' its font.
            Dim iHeight As Integer = oAllowed.Height
            Assert.True(oResizer.GetResizeTextBoxMultiline(oAllowed))
            ResizeClient(oForm, 600, 600)
            Assert.True(oAllowed.Multiline)
            Assert.Equal(iHeight * 2, oAllowed.Height)
            Assert.False(oSingle.Multiline)
        End Using
    End Sub

    ''' <summary>
    ''' Tries both ways of keeping children: the setting on the first panel and an all-capitals Tag
    ''' keyword on the second. The panels scale from (10,10,180,200) to (15,15,270,300), while the
    ''' children keep (20,20,60,30).
    ''' </summary>
    <Fact>
    Public Sub ChildrenSettingAndTagKeepTheChildren()
        Dim oPanels As New List(Of Panel), oChildren As New List(Of Button)
        Dim oResizer As NetResize = ShowHosted(
            Sub(f, r)
                For i As Integer = 0 To 1
                    oPanels.Add(AddControl(Of Panel)(f, 10 + 190 * i, 10, 180, 200))
                    oChildren.Add(AddControl(Of Button)(oPanels(i), 20, 20, 60, 30))
                Next
                r.SetResizeChildren(oPanels(0), False)
                oPanels(1).Tag = "NORESIZECHILD"
            End Sub)
        Using oForm As Form = oResizer.ParentForm
            Assert.False(oResizer.GetResizeChildren(oPanels(0)))
            ResizeClient(oForm, 600, 450)
            Assert.Equal(New Rectangle(15, 15, 270, 300), oPanels(0).Bounds)
            Assert.Equal(New Rectangle(20, 20, 60, 30), oChildren(0).Bounds)
            Assert.Equal(New Rectangle(20, 20, 60, 30), oChildren(1).Bounds)
        End Using
    End Sub

    ''' <summary>
    ''' The Before handler vetoes one button, yet both are still expected in AfterControlResize, and
    ''' each form event is expected once per resize.
    ''' </summary>
    <Fact>
    Public Sub HandlersSeeEveryResizeAndCanKeepAControl()
        Dim oKept As Button = Nothing, oMoved As Button = Nothing
        Dim oResizer As NetResize = ShowHosted(
            Sub(f, r)
                oKept = AddControl(Of Button)(f, 10, 10, 80, 24)
                oMoved = AddControl(Of Button)(f, 10, 50, 80, 24)
            End Sub)
        Using oForm As Form = oResizer.ParentForm
            Dim oAfter As New List(Of Control)
            Dim iBeforeForm As Integer = 0, iAfterForm As Integer = 0
            AddHandler oResizer.BeforeControlResize,
                Sub(s, e)
                    If e.Control Is oKept Then e.CtrlResize = False
                End Sub
            AddHandler oResizer.AfterControlResize, Sub(s, e) oAfter.Add(e.Control)
            AddHandler oResizer.BeforeFormResize, Sub(s, e) iBeforeForm += 1
            AddHandler oResizer.AfterFormResize, Sub(s, e) iAfterForm += 1

            ResizeClient(oForm, 600, 450)
            Assert.Equal(New Rectangle(10, 10, 80, 24), oKept.Bounds)
            ' (10,50,80,24) times 1.5 gives (15,75,120,36).
            Assert.Equal(New Rectangle(15, 75, 120, 36), oMoved.Bounds)
            Assert.Equal(2, oAfter.Count)
            Assert.Contains(oKept, oAfter)
            Assert.Contains(oMoved, oAfter)
            Assert.Equal(1, iBeforeForm)
            Assert.Equal(1, iAfterForm)
        End Using
    End Sub

    ''' <summary>
    ''' Three panels, 130 pixels apart, each with a child. erAll keeps the first panel and its
    ''' child, and erChildren scales the second panel but not its child. The font exclusion lets the
    ''' third panel and its child scale while the child's font stays.
    ''' </summary>
    <Fact>
    Public Sub ExclusionsKeepWhatTheySay()
        Dim oPanels As New List(Of Panel), oChildren As New List(Of Button)
        Dim oResizer As NetResize = ShowHosted(
            Sub(f, r)
                For i As Integer = 0 To 2
                    oPanels.Add(AddControl(Of Panel)(f, 10 + 130 * i, 10, 120, 200))
                    oChildren.Add(AddControl(Of Button)(oPanels(i), 20, 20, 60, 30))
                Next
            End Sub)
        Using oForm As Form = oResizer.ParentForm
            Dim sngFont As Single = oChildren(2).Font.Size
            oResizer.ExcludedResize(oPanels(0), NetResize.ExcludedResizeEnum.erAll) = True
            oResizer.ExcludedResize(oPanels(1), NetResize.ExcludedResizeEnum.erChildren) = True
            oResizer.ExcludedResizeFont(oPanels(2), NetResize.ExcludedResizeEnum.erAll) = True
            Assert.True(oResizer.ExcludedResize(oPanels(0), NetResize.ExcludedResizeEnum.erAll))
            Assert.False(oResizer.ExcludedResize(oPanels(1), NetResize.ExcludedResizeEnum.erChildren))

            ResizeClient(oForm, 600, 450)
            Assert.Equal(New Rectangle(10, 10, 120, 200), oPanels(0).Bounds)
            Assert.Equal(New Rectangle(20, 20, 60, 30), oChildren(0).Bounds)
            ' The second panel's x of 140 times 1.5 gives 210, and its 120x200 becomes 180x300;
            ' the third panel's 270 gives 405.
            Assert.Equal(New Rectangle(210, 15, 180, 300), oPanels(1).Bounds)
            Assert.Equal(New Rectangle(20, 20, 60, 30), oChildren(1).Bounds)
            Assert.Equal(New Rectangle(405, 15, 180, 300), oPanels(2).Bounds)
            Assert.Equal(New Rectangle(30, 30, 90, 45), oChildren(2).Bounds)
            Assert.Equal(sngFont, oChildren(2).Font.Size)

            ' Clearing the exclusion and calling Refresh rescales from the design bounds, so the
            ' first child reaches (30,30,90,45) without another resize.
            oResizer.ExcludedResize(oPanels(0), NetResize.ExcludedResizeEnum.erAll) = False
            oResizer.Refresh()
            Assert.Equal(New Rectangle(30, 30, 90, 45), oChildren(0).Bounds)
        End Using
    End Sub

End Class
