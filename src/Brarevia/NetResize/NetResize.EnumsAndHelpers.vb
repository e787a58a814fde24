' Helpers of the NetResize component that size controls, toggle a window's composited extended
' style, raise focus-change notifications and move the hosted form between screens. A control is
' sized either to a master control found through a late-bound property or to its parent's client
' area. SetCompositedStyle and OnControlHandleCreated work together so that a style requested
' before a window exists is applied once its handle is created. OnFormHandleDestroyed tears down
' the shared _controlInfos and _fontCache state, and DetectDataGridView reads _controlInfos, so it
' must run while that collection is populated.
Option Explicit On
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing
Imports System.Windows.Forms
Imports [Shared]

Namespace Brarevia.NetResize
Partial Public Class NetResize
    Inherits Component

    <Description("Enumeration constants of resizing method used by the component")>
    Public Enum ResizeModeEnum
        ''' <summary>
        ''' The component use a standard resizing method
        ''' </summary>
        <Description("The component use a standard resizing method")>
        rmStandard = 0
        ''' <summary>
        ''' The component uses an advanced resizing method more faster than Standard method
        ''' </summary>
        <Description("The component uses an advanced resizing method more faster than Standard method")>
        rmAdvanced = 1
        ''' <summary>
        ''' The component uses an extended resizing method more faster than Advanced method
        ''' </summary>
        <Description("The component uses an extended resizing method more faster than Advanced method")>
        rmExtended = 2
    End Enum
    ''' <summary>
    ''' Enumeration constants of excluded control resize
    ''' </summary>
    <Description("Enumeration constants of excluded control resize")>
    Public Enum ExcludedResizeEnum
        ''' <summary>
        ''' The control and its children is not included in the resize process
        ''' </summary>
        <Description("The control and its children is not included in the resize process")>
        erAll = 0
        ''' <summary>
        ''' The control's children are not included in the resize process
        ''' </summary>
        <Description("The control's children are not included in the resize process")>
        erChildren = 1
    End Enum


    ''' <summary>
    ''' One handler signature per event: the form-level before and after notifications carry plain
    ''' EventArgs, while the control-level and focus events carry their own argument types.
    ''' </summary>
    Public Delegate Sub AfterControlResizeEventHandler(sender As Object, e As AfterControlResizeEventArgs)
    Public Delegate Sub AfterFormResizeEventHandler(sender As Object, e As EventArgs)
    Public Delegate Sub AfterFormResizingEventHandler(sender As Object, e As EventArgs)
    Public Delegate Sub BeforeControlResizeEventHandler(sender As Object, e As BeforeControlResizeEventArgs)
    Public Delegate Sub BeforeFormResizeEventHandler(sender As Object, e As EventArgs)
    Public Delegate Sub BeforeFormResizingEventHandler(sender As Object, e As EventArgs)
    Public Delegate Sub ControlChangeFocusEventHandler(sender As Object, e As ControlChangedFocusEventArgs)


#Region "privates"

    ''' <summary>
    ''' Groups a target object, the name of one of its properties held as text, and an integer value
    ''' for that property.
    ''' </summary>
    Private Structure ControlProperty
        Public Target As Object
        Public PropertyName As String
        Public OriginalValue As Integer
    End Structure

#End Region 'privates


#Region "EventManager"

    Friend Sub MatchSizeToHost(ByVal ctrlToResize As Control)
        ' The property name comes from a resource string, so this read is late-bound and returns
        ' Object; ControlMaster on the result is also resolved at run time.
        Dim oCtrlMaster As Object = CallByName(ctrlToResize, StringResources.GetString(609), CallType.Get)
        If Not oCtrlMaster Is Nothing Then
            Dim ctrMaster As Control = oCtrlMaster.ControlMaster
            ' A control is never resized to itself, and only width and height are copied, so its
            ' location is unchanged.
            If Not ctrMaster Is Nothing AndAlso Not ctrlToResize Is ctrMaster Then ctrlToResize.Size = New Size(ctrMaster.Width, ctrMaster.Height)
        End If
    End Sub
    Friend Sub FitToParentClient(ctrlcontainer As Control)
        Dim parent As Control = ctrlcontainer.Parent


        If Not parent Is Nothing Then
            Dim nuovasize As Size = parent.ClientSize
            ' The size is assigned only when it differs; a control without a parent is left
            ' untouched.
            If Not nuovasize.Equals(ctrlcontainer.Size) Then
                ctrlcontainer.Size = New Size(nuovasize.Width, nuovasize.Height)
            End If
        End If

    End Sub

    Friend Sub RaiseControlChangedFocus(ByVal ctrl As Control)
        ' The event's delegate is copied to a local so the null check and the invoke see the same
        ' value; with no subscribers nothing is raised.
        Dim handler As ControlChangeFocusEventHandler = ControlChangeFocusEvent
        If Not handler Is Nothing Then
            handler.Invoke(Me, New ControlChangedFocusEventArgs(ctrl))
        End If
    End Sub

#End Region

#Region "PUBLIC"
#Region "Fields"
    Private _controlChangeFocusHandler As ControlChangeFocusEventHandler

#End Region 'Fields

#End Region

    Private Sub OnFormHandleDestroyed(sender As Object, e As EventArgs)
        Dim frm As Form = CType(sender, Form)
        ' The handler unsubscribes itself first, so this cleanup runs once per subscription.
        RemoveHandler frm.HandleDestroyed, AddressOf OnFormHandleDestroyed
        _formClosed = False
        If Not _controlInfos Is Nothing Then
            ResetTrackers(True, True)
            _controlInfos = Nothing
        End If
        If Not _fontCache Is Nothing Then
            ' Each Font holds an unmanaged GDI+ font, so every cached one is disposed before the
            ' cache is cleared and set to Nothing.
            For Each F As Font In _fontCache.Values
                F.Dispose()
            Next
            _fontCache.Clear()
            _fontCache = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Sets the composited bit when abilita is True and clears it otherwise, returning True only
    ''' when the bit actually changed; updateframe requests a frame and child redraw after a change.
    ''' </summary>
    Private Function SetCompositedStyle(control As Control, abilita As Boolean, stoppropagationstyle As Boolean, updateframe As Boolean) As Boolean
        Dim fatto As Boolean = False

        ' Without a handle nothing changes and False is returned; when enabling with
        ' stoppropagationstyle True, the request is deferred to HandleCreated.
        If Not control.IsHandleCreated Then
            If abilita Then
                If stoppropagationstyle Then
                    AddHandler control.HandleCreated, New EventHandler(AddressOf OnControlHandleCreated)
                End If
            End If
            Return fatto
        End If

        Dim hctrl As IntPtr = control.Handle
        Dim wExStyle As Integer = NativeMethods.GetWindowLongW(hctrl, NativeMethods.GwlExStyle).ToInt32()
        ' The bit counts as present only when every bit of the mask is set in the current extended
        ' style.
        Dim currentstyle As Boolean = (wExStyle And NativeMethods.WsExComposited) = NativeMethods.WsExComposited
        If abilita Then
            ' Setting a bit that is already set, or clearing one that is already clear, writes
            ' nothing and returns False.
            If currentstyle Then Return fatto
            wExStyle = wExStyle Or NativeMethods.WsExComposited
            NativeMethods.SetWindowLongW(hctrl, NativeMethods.GwlExStyle, wExStyle)
            If updateframe Then
                NativeMethods.RedrawFrameAndChildren(hctrl)
            End If
            fatto = True
        Else
            If currentstyle Then
                wExStyle = wExStyle And Not NativeMethods.WsExComposited
                NativeMethods.SetWindowLongW(hctrl, NativeMethods.GwlExStyle, wExStyle)

                If updateframe Then
                    NativeMethods.RedrawFrameAndChildren(hctrl)
                End If

                fatto = True
            End If
        End If


        Return fatto


    End Function

    Private Sub OnControlHandleCreated(sender As Object, e As EventArgs)
        Dim c As Control = CType(sender, Control)
        ' The handler detaches before reapplying, and it passes stoppropagationstyle False, so a
        ' deferred request fires once and cannot subscribe again.
        RemoveHandler c.HandleCreated, AddressOf OnControlHandleCreated
        SetCompositedStyle(c, True, False, True)
    End Sub

    Friend Sub DetectDataGridView()
        _hasDataGridView = False
        ' Requires _controlInfos to be non-Nothing; the loop stops at the first DataGridView, and
        ' an empty collection leaves the flag False.
        For Each c In _controlInfos.Values

            If TypeOf c.OriginalControl Is DataGridView Then
                _hasDataGridView = True
                Exit For
            End If
        Next

    End Sub

    <Category("NetResize"), DefaultValue(True),
              Description("Move hosted form to specified screen")>
    Public Sub MoveFormToScreen(ByVal targetScreenIndex As Integer)
        If m_ParentForm Is Nothing Then Return

        ' Get active screen list
        Dim screens() As Screen = System.Windows.Forms.Screen.AllScreens
        If targetScreenIndex < 0 OrElse targetScreenIndex >= screens.Length Then Return

        ' Get target screen
        Dim targetScreen As Screen = screens(targetScreenIndex)
        ' Compare with current screen
        Dim currentScreen As Screen = Screen.FromControl(m_ParentForm)
        ' The form is not moved when it is already on the target screen or is minimized.
        If currentScreen Is targetScreen Then Return

        ' Get screen bounds
        If m_ParentForm.WindowState = FormWindowState.Minimized Then Return
        Dim currentScreenBounds As Rectangle = System.Windows.Forms.Screen.FromRectangle(m_ParentForm.Bounds).WorkingArea
        Dim targetScreenBounds As Rectangle = targetScreen.WorkingArea

        ' A maximized form is restored, placed at the target working area's top-left with its size
        ' capped to that area, then maximized again, so it maximizes on the target screen.
        If m_ParentForm.WindowState = FormWindowState.Maximized Then
            ' Restore temporary window state and move form
            m_ParentForm.WindowState = FormWindowState.Normal
            m_ParentForm.Bounds = New Rectangle(targetScreenBounds.Left, targetScreenBounds.Top,
                                                 Math.Min(m_ParentForm.Width, targetScreenBounds.Width),
                                                 Math.Min(m_ParentForm.Height, targetScreenBounds.Height))
            ' Restore maximized window state
            m_ParentForm.WindowState = FormWindowState.Maximized
        Else
            Dim newBounds As Rectangle
            ' When the working areas are the same size, the form keeps its size and its offset
            ' from the area's top-left corner.
            If currentScreenBounds.Size = targetScreenBounds.Size Then
                newBounds = New Rectangle(targetScreenBounds.Left + (m_ParentForm.Left - currentScreenBounds.Left),
                                          targetScreenBounds.Top + (m_ParentForm.Top - currentScreenBounds.Top),
                                          m_ParentForm.Width, m_ParentForm.Height)
            Else
                ' Otherwise position and size scale with the area ratios. Example: source area
                ' 1920x1040 at 0,0 and form 960x520 at 480,260; target 1280x680 at 1920,0 gives
                ' left 2240, top 170 and size 640x340.
                Dim relativeLeft As Double = CDbl(m_ParentForm.Left - currentScreenBounds.Left) / currentScreenBounds.Width
                Dim relativeTop As Double = CDbl(m_ParentForm.Top - currentScreenBounds.Top) / currentScreenBounds.Height
                Dim relativeWidth As Double = CDbl(m_ParentForm.Width) / currentScreenBounds.Width
                Dim relativeHeight As Double = CDbl(m_ParentForm.Height) / currentScreenBounds.Height
                Dim newWidth As Integer = CInt(targetScreenBounds.Width * relativeWidth)
                Dim newHeight As Integer = CInt(targetScreenBounds.Height * relativeHeight)
                Dim newLeft As Integer = targetScreenBounds.Left + CInt(targetScreenBounds.Width * relativeLeft)
                Dim newTop As Integer = targetScreenBounds.Top + CInt(targetScreenBounds.Height * relativeTop)
                newBounds = New Rectangle(newLeft, newTop, newWidth, newHeight)
            End If

            ' Ensure new bounds are inside target screen working area (the screen could have different resolution)
            newBounds = ClampRectangleToBounds(newBounds, targetScreenBounds)
            ' Move the form
            m_ParentForm.Bounds = newBounds
        End If

    End Sub

    ''' <summary>
    ''' Size is capped first and the corner is then pushed inside. Because width never exceeds the
    ''' area, a right-edge shift stays within the area. Example: area 0,0 1920x1040 and input
    ''' 1800,-20 400x300 give 1520,0 400x300.
    ''' </summary>
    Private Function ClampRectangleToBounds(ByVal inputBounds As Rectangle, ByVal screenWorkingArea As Rectangle) As Rectangle
        ' Get window client width and height, can't be bigger than screen working area
        Dim width As Integer = Math.Min(inputBounds.Width, screenWorkingArea.Width)
        Dim height As Integer = Math.Min(inputBounds.Height, screenWorkingArea.Height)

        ' Get window top-left location respecting bounds
        Dim left As Integer = inputBounds.Left
        Dim top As Integer = inputBounds.Top
        If left < screenWorkingArea.Left Then left = screenWorkingArea.Left
        If top < screenWorkingArea.Top Then top = screenWorkingArea.Top
        If left + width > screenWorkingArea.Right Then left = screenWorkingArea.Right - width
        If top + height > screenWorkingArea.Bottom Then top = screenWorkingArea.Bottom - height

        Return New Rectangle(left, top, width, height)
    End Function


End Class
End Namespace
