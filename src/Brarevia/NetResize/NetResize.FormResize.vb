Imports System.ComponentModel
Imports Microsoft.VisualBasic.CompilerServices
Imports [Shared]

Namespace Brarevia.NetResize
Partial Public Class NetResize
    Inherits Component

#Region "Private/Public Methods"

    Private Sub ResizeDataGridColumns(ByVal oDatagrid As DataGridView,
                                      ByVal bSuspendLayout As Boolean,
                                      ByVal dorepeat As Boolean)

        'find out how many columns are visible
        ' Read from each column's Visible property: Mono's column State never holds the Visible
        ' flag, so GetColumnCount and GetFirstColumn find no visible column there.
        Dim nColumnsCount As Integer = oDatagrid.Columns.Cast(Of DataGridViewColumn)().Count(Function(c) c.Visible)
        'no columns, nothing to do
        If nColumnsCount = 0 Then
            ' Exits before SuspendLayout, so there is no Suspend/Resume pair to balance.
            Exit Sub
        End If

        'find if any scrollbar is visible in this DataGridView
        Dim oHscrollbar As HScrollBar = Nothing
        Dim oVscrollbar As VScrollBar = Nothing
        ' Scans the grid's own child controls for its scrollbars and stops as soon as both have
        ' been found.
        For Each ctl As Control In oDatagrid.Controls
            If TypeOf ctl Is HScrollBar Then
                oHscrollbar = CType(ctl, HScrollBar)
                If oVscrollbar IsNot Nothing Then
                    Exit For
                End If
            ElseIf TypeOf ctl Is VScrollBar Then
                oVscrollbar = CType(ctl, VScrollBar)
                If oHscrollbar IsNot Nothing Then
                    Exit For
                End If
            End If
        Next

        ' Visibility is captured before resizing so it can be compared with the state afterwards.
        ' Changing column widths can show or hide a scrollbar, which changes the usable width.
        Dim bHScrollbarIsVisible As Boolean = (oHscrollbar IsNot Nothing AndAlso oHscrollbar.Visible)
        Dim bVScrollbarIsVisible As Boolean = (oVscrollbar IsNot Nothing AndAlso oVscrollbar.Visible)

        'get the actually visible client area width
        Dim nClientWidth As Integer = oDatagrid.ClientSize.Width - If(oDatagrid.RowHeadersVisible, oDatagrid.RowHeadersWidth, 0) - (SystemInformation.BorderSize.Width * 2)

        If oVscrollbar IsNot Nothing Then
            If oVscrollbar.Visible Then
                nClientWidth = nClientWidth - oVscrollbar.Width
            End If
        End If

        'disable repainting
        If bSuspendLayout Then
            oDatagrid.SuspendLayout()
        End If

        'special case: only 1 column
        If nColumnsCount = 1 Then
            Dim oColumn As DataGridViewColumn = oDatagrid.Columns.Cast(Of DataGridViewColumn)().FirstOrDefault(Function(c) c.Visible)
            If oColumn IsNot Nothing Then
                oColumn.Width = Math.Max(nClientWidth, oColumn.MinimumWidth)
            End If
        Else
            'more than 1 column is visible
            Dim oColumnlist As New HashSet(Of Integer)()

            Dim nSumOfAllColumnWidth As Integer = 0
            For nColumnIndex As Integer = 0 To oDatagrid.Columns.Count - 1
                If oDatagrid.Columns(nColumnIndex).Visible Then
                    'add the columnindex
                    oColumnlist.Add(nColumnIndex)
                    'sum up the columnwidths
                    nSumOfAllColumnWidth += oDatagrid.Columns(nColumnIndex).Width
                End If
            Next

            'resize columns according to client area percentage
            Dim nSumOfAdjustedColumnWidths As Integer = 0
            ' Visible columns are never narrower than their MinimumWidth, so the sum is positive
            ' here. Example: client width 600 and columns of 100 and 200 give 2.0, so the widths
            ' become 200 and 400.
            Dim fPercent As Single = CSng(nClientWidth / nSumOfAllColumnWidth)
            Dim nLastResizedColumn As Integer = -1
            For Each nActualColumnIndex As Integer In oColumnlist
                Dim nAdjustedColumnWidth As Integer = Math.Max(CInt(oDatagrid.Columns(nActualColumnIndex).Width * fPercent), oDatagrid.Columns(nActualColumnIndex).MinimumWidth)
                oDatagrid.Columns(nActualColumnIndex).Width = nAdjustedColumnWidth
                nLastResizedColumn = nActualColumnIndex
                nSumOfAdjustedColumnWidths += nAdjustedColumnWidth
            Next

            'if the sum of the adjusted columnwidths is not equal the client area then we have to adjust the last column
            If nLastResizedColumn <> -1 AndAlso nSumOfAdjustedColumnWidths <> nClientWidth Then
                Dim nLastColumnAdjust As Integer = nClientWidth - nSumOfAdjustedColumnWidths

                ' Example: three columns of 100 and a client width of 301 give fPercent of about
                ' 1.0033, each CInt gives 100, the sum is 300, so the last column gets the
                ' remaining 1. A correction that would leave it below its MinimumWidth is skipped.
                If oDatagrid.Columns(nLastResizedColumn).Width + nLastColumnAdjust >= oDatagrid.Columns(nLastResizedColumn).MinimumWidth Then
                    oDatagrid.Columns(nLastResizedColumn).Width += nLastColumnAdjust
                End If
            End If

        End If

        Dim bHScrollbarIsVisible2 As Boolean = (oHscrollbar IsNot Nothing AndAlso oHscrollbar.Visible)
        Dim bVScrollbarIsVisible2 As Boolean = (oVscrollbar IsNot Nothing AndAlso oVscrollbar.Visible)
        'is a scrollbar shown or hidden after the adjust ?
        If dorepeat Then
            ' Recurses with dorepeat False, so at most one extra pass runs, and with
            ' bSuspendLayout False because this call already suspended layout and resumes it
            ' below.
            If bHScrollbarIsVisible2 <> bHScrollbarIsVisible OrElse bVScrollbarIsVisible2 <> bVScrollbarIsVisible Then
                'scrollbar visibility changed, adjust again
                ResizeDataGridColumns(oDatagrid, False, False)
            End If
        End If
        'enable repainting
        If bSuspendLayout Then
            oDatagrid.ResumeLayout()
        End If
    End Sub

    Private Sub UpdateScaleFactor()
        'Get the DPI of the window
        Dim nTargetDpi As UInt32 = NativeMethods.GetWindowDpi(m_ParentForm)

        'Fall back to the base DPI, prevent a divide by 0 error.
        If nTargetDpi = 0 Then
            nTargetDpi = CUInt(_baseDpi)
        End If
        ' Reached only when _baseDpi is also 0, in which case fonts are left unscaled.
        If nTargetDpi = 0 Then
            _fontFactor = 1.0F
        Else
            ' Example: a base DPI of 96 on a 144 DPI window gives a factor of about 0.667.
            _fontFactor = CSng(_baseDpi / nTargetDpi)
        End If

    End Sub

    ''' <summary>
    ''' erAll adds the control and its whole subtree, erChildren the subtree only: children are
    ''' always visited with erAll. The Contains check keeps the list free of duplicates.
    ''' </summary>
    Private Sub AddControlsRecursively(ByVal lst As List(Of Control), ByVal ctl As Control, ByVal mode As ExcludedResizeEnum)
        'adds control and children to list

        If mode <> ExcludedResizeEnum.erChildren Then
            If Not lst.Contains(ctl) Then
                lst.Add(ctl)
            End If
        End If

        If HasChildControls(ctl) Then

            Dim tmpchild As Control = Nothing
            For Each tmpchild In ctl.Controls

                AddControlsRecursively(lst, tmpchild, ExcludedResizeEnum.erAll)
            Next

        End If

    End Sub

    ''' <summary>
    ''' List.Remove drops only the first match. This is enough because AddControlsRecursively
    ''' never adds a control twice.
    ''' </summary>
    Private Sub RemoveControlsRecursively(ByVal lst As List(Of Control), ByVal ctl As Control)

        If lst.Contains(ctl) Then
            lst.Remove(ctl)
        End If

        If HasChildControls(ctl) Then

            Dim tmpchild As Control = Nothing
            For Each tmpchild In ctl.Controls

                RemoveControlsRecursively(lst, tmpchild)
            Next

        End If

    End Sub

    Private Sub PrepareParentForm(ByVal bApply As Boolean, ByVal bDeferred As Boolean)
        If Not DesignMode Then
            If m_ParentForm IsNot Nothing Then
                ' The first call takes the layout snapshot. Later calls only refresh the saved
                ' state, and only apply it when bApply is set.
                If Not _hasSnapshot Then
                    _hasSnapshot = True
                    ResetTrackers(False, False)
                    'the form must not scale or size itself
                    With m_ParentForm
                        ' Built-in autoscaling and autosizing are turned off so the form's own
                        ' scaling is not applied on top of the proportional scaling done here.
                        If .AutoScaleMode <> AutoScaleMode.None Then
                            .AutoScaleMode = AutoScaleMode.None
                        End If
                        If .AutoSize Then
                            .AutoSize = False
                        End If
                        If .AutoSizeMode <> AutoSizeMode.GrowOnly Then
                            .AutoSizeMode = AutoSizeMode.GrowOnly
                        End If
                        If .AutoScroll Then
                            .AutoScroll = False
                        End If
                        ' Layout is resumed without an immediate pass, then performed once after
                        ' all the properties above have been changed.
                        .ResumeLayout(False)
                        .PerformLayout()
                    End With
                    SaveOriginalFormState(True, bApply)
                Else
                    SaveOriginalFormState(True, bApply)
                End If
                If _hasSnapshot AndAlso _isInitialized Then
                    If _isFormLoadDeferred OrElse bDeferred Then
                        If bApply Then
                            If bDeferred Then
                                ' Once set, deferred application stays on for later calls of this
                                ' method.
                                _isFormLoadDeferred = True
                            End If
                            m_ParentForm.SuspendLayout()
                            For Each ctl As Control In m_ParentForm.Controls
                                ApplyToAddedControl(ctl)
                            Next
                            DetectDataGridView()
                            m_ParentForm.ResumeLayout()
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub PerformResize(ByVal bForce As Boolean)
        Dim was_suspended As Boolean = False
        Dim isVisible As Boolean = False
        'Call form resize.
        'Forces a resize refresh of controls in the form, will run as long as window is not minimized.

        UpdateScaleFactor()

        Dim bExtendedMode As Boolean
        Dim r2 As Rectangle

        If CanResizeForm() Then
            If m_ParentForm.WindowState <> FormWindowState.Minimized Then
                If Not DesignMode Then
                    Try
                        ' Redraw messages and handle access are used only for advanced or extended
                        ' mode, after load, on the UI thread and with an existing handle.
                        ' Otherwise isVisible stays False and no WM_SETREDRAW is sent.
                        If (_resizeMode = ResizeModeEnum.rmAdvanced OrElse _resizeMode = ResizeModeEnum.rmExtended) AndAlso _formLoaded AndAlso Not m_ParentForm.InvokeRequired AndAlso m_ParentForm.IsHandleCreated Then
                            isVisible = m_ParentForm.Visible
                        Else
                            isVisible = False
                        End If
                        If (_originalClientArea.IsEmpty) Then
                            _originalClientArea = GetClientArea(m_ParentForm, _originalClientRectangle, False)
                            If (m_ParentForm.ControlBox = False) AndAlso Not m_ParentForm.Location.IsEmpty Then
                                ' Without a control box, the caption height (less one border) is
                                ' taken off the reference height, unless the form sits at the
                                ' origin.
                                _originalClientArea.Height -= (SystemInformation.CaptionHeight - SystemInformation.BorderSize.Height)
                            End If
                        End If

                        bExtendedMode = (_resizeMode = ResizeModeEnum.rmExtended AndAlso m_ParentForm.Visible)
                        ' when resize mode is Extended, resize also not visible controls
                        r2 = GetClientArea(m_ParentForm, m_ParentForm.ClientRectangle, bExtendedMode)
                        ' Example: a reference client area of 800x600 and a current one of
                        ' 1200x900 give vertical 1.5 and width-based 1.5, and the horizontal
                        ' factor takes the smaller of the two. A zero reference dimension yields 0
                        ' instead of dividing by zero.
                        _verticalScaleFactor = If(_originalClientArea.Height <> 0, CSng(r2.Height / _originalClientArea.Height), 0.0F)
                        _horizontalScaleFactor = If(_originalClientArea.Width <> 0, CSng(r2.Width / _originalClientArea.Width), 0.0F)
                        _fontScaleFactor = Math.Min(_verticalScaleFactor, _horizontalScaleFactor)
                        _propertiesScaled = False
                        ' Unless forced, a resize whose three factors equal the stored ones skips
                        ' child rescaling. Only grid columns and pending hidden controls are
                        ' refreshed.
                        If bForce = False AndAlso
                            _verticalScaleFactor = _lastVerticalScaleFactor AndAlso
                            _horizontalScaleFactor = _lastHorizontalScaleFactor AndAlso
                            _fontScaleFactor = _lastFontScaleFactor Then
                            'dimension changes are insignificant
                            If _hasDataGridView AndAlso _isDataGridResizeEnabled AndAlso _autoResizeColsClientWidth Then
                                For Each tmp_dg As ControlResizeInfo In _controlInfos.Values
                                    If TypeOf tmp_dg.OriginalControl Is DataGridView Then
                                        Dim tmp_fix_dg As DataGridView = CType(tmp_dg.OriginalControl, DataGridView)
                                        ResizeDataGridColumns(tmp_fix_dg, True, True)
                                    End If
                                Next
                            End If
                            ' In extended mode, controls queued while hidden are handled once and
                            ' the queue is cleared, so each is processed only once.
                            If bExtendedMode Then
                                'resize also controls which are not visible
                                For Each ctl As Control In _pendingControls
                                    SetCompositedStyle(ctl, False, False, True)
                                Next
                                _pendingControls.Clear()
                            End If
                            Exit Sub
                        End If
                        If _resizeEnabled Then
                            RaiseEvent BeforeFormResize(Me, EventArgs.Empty)
                            m_ParentForm.SuspendLayout()
                            was_suspended = True
                            'WM_SETREDRAW off
                            If isVisible Then NativeMethods.SendMessage(m_ParentForm.Handle, NativeMethods.WmSetRedraw, IntPtr.Zero, IntPtr.Zero)
                            RaiseEvent BeforeFormResizing(Me, EventArgs.Empty)
                            If (m_ParentForm.Controls IsNot Nothing) Then
                                If (m_ParentForm.Controls.Count > 0) Then
                                    ' resize control
                                    ResizeChildControls(m_ParentForm, _verticalScaleFactor, _horizontalScaleFactor, _fontScaleFactor, _originalClientArea, r2, False, False)
                                End If
                            End If
                        End If
                        ' These are stored even when _resizeEnabled is False. A later call with
                        ' the same size then takes the early exit above.
                        _lastVerticalScaleFactor = _verticalScaleFactor
                        _lastHorizontalScaleFactor = _horizontalScaleFactor
                        _lastFontScaleFactor = _fontScaleFactor
                        If was_suspended Then
                            RaiseEvent AfterFormResizing(Me, EventArgs.Empty)
                            m_ParentForm.ResumeLayout(False)
                            If isVisible Then
                                Dim hWnd As IntPtr = m_ParentForm.Handle
                                'WM_SETREDRAW on
                                NativeMethods.SendMessage(hWnd, NativeMethods.WmSetRedraw, New IntPtr(1), IntPtr.Zero)
                                NativeMethods.RedrawFrameAndChildren(hWnd)
                                If bExtendedMode Then
                                    'resize also controls which are not visible
                                    For Each ctl As Control In _pendingControls
                                        SetCompositedStyle(ctl, False, False, True)
                                    Next
                                    _pendingControls.Clear()
                                End If
                            End If
                            ' Cleared on the normal path, so the Finally block restores redraw and
                            ' layout and raises AfterFormResize only when an exception left the
                            ' form suspended.
                            was_suspended = False
                            RaiseEvent AfterFormResize(Me, EventArgs.Empty)
                        End If

                    Finally
                        If (m_ParentForm IsNot Nothing) Then
                            If (was_suspended = True) Then
                                If isVisible Then
                                    Dim hWnd As IntPtr = m_ParentForm.Handle
                                    NativeMethods.SendMessage(hWnd, NativeMethods.WmSetRedraw, New IntPtr(1), IntPtr.Zero)
                                    NativeMethods.RedrawFrameAndChildren(hWnd)
                                End If
                                m_ParentForm.ResumeLayout()
                                was_suspended = False
                                RaiseEvent AfterFormResize(Me, EventArgs.Empty)
                            End If
                        End If
                    End Try
                End If
            End If
        End If

    End Sub

    Private Sub SaveOriginalFormState(ByVal bForce As Boolean, ByVal bApply As Boolean)
        If m_ParentForm IsNot Nothing Then
            If _hasSnapshot AndAlso _isInitialized Then
                If Not _originalStateSaved OrElse bForce Then
                    If Not _isFormLoadDeferred OrElse bApply Then
                        ' A call without force sets _originalStateSaved, after which only forced
                        ' calls update the saved state.
                        If Not bForce Then
                            _originalStateSaved = True
                        End If
                        With m_ParentForm
                            _originalFormLeft = .Left
                            _originalFormTop = .Top
                            _originalFormWidth = .RestoreBounds.Width
                            _originalFormHeight = .RestoreBounds.Height
                            _originalWindowState = .WindowState
                            _originalClientRectangle = m_ParentForm.ClientRectangle
                            ' PerformResize measures its reference area anew from this one.
                            _originalClientArea = Rectangle.Empty
                            ' All factors are reset to 1, making the current client rectangle the
                            ' new reference for PerformResize.
                            _lastFontScaleFactor = 1.0F
                            _lastVerticalScaleFactor = 1.0F
                            _lastHorizontalScaleFactor = 1.0F
                            _fontScaleFactor = 1.0F
                            _verticalScaleFactor = 1.0F
                            _horizontalScaleFactor = 1.0F
                            ' When OriginalMinimumSize is on, MinimumSize is fixed to the
                            ' restore-bounds width and height captured above. Otherwise any
                            ' minimum and maximum size is cleared so the form can be resized
                            ' freely.
                            If _originalMinimumSize Then
                                .MinimumSize = New Size(_originalFormWidth, _originalFormHeight)
                            ElseIf Not .MinimumSize.Equals(Size.Empty) Then
                                .MinimumSize = New Size(0, 0)
                            End If
                            If Not .MaximumSize.Equals(Size.Empty) Then
                                .MaximumSize = New Size(0, 0)
                            End If
                        End With
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Walks a dotted path such as "Font.Size": every segment but the last is read in turn, then
    ''' the last one is assigned with CallType.Let.
    ''' </summary>
    Private Sub AssignNestedProperty(ByVal objectName As Object, ByVal propertyName As String, ByVal NewValue As Object)

        'Initialize Loop Variables
        Dim propertyLevels() As String = New String() {}  'Used to load values from propertyName parameter
        Dim levels As Integer = -1      '# of levels in propertyName, used when cycling
        Dim cntLevels As Object = Nothing 'Loops thru # of levels in propertyName

        Try

            'Split individual property levels from propertyName
            propertyLevels = Split(propertyName, ".")
            'Get number of levels, used in loop below
            levels = propertyLevels.GetUpperBound(0)
            'Initialize cntLevels to the controlname
            cntLevels = objectName
            'Drill down thru all levels except the last one
            If levels > -1 Then
                For i As Integer = 0 To (levels - 1)
                    cntLevels = InvokePropertyMember(cntLevels, propertyLevels(i))
                Next
            End If

            'Set the last property level of the last cntLevels
            Versioned.CallByName(cntLevels, propertyLevels(levels), CallType.Let, NewValue)
        Finally
            If cntLevels IsNot Nothing Then
                cntLevels = Nothing
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Same walk as AssignNestedProperty, but the final assignment uses CallType.Set.
    ''' </summary>
    Private Sub SetNestedProperty(ByVal objectName As Object, ByVal propertyName As String, ByVal NewValue As Object)
        'Initialize Loop Variables
        Dim propertyLevels() As String = New String() {}  'Used to load values from propertyName parameter
        Dim levels As Integer = -1      '# of levels in propertyName
        Dim cntLevels As Object = Nothing 'Loops thru number of levels in propertyName


        Try
            'Split individual property levels from propertyName
            propertyLevels = Split(propertyName, ".")
            'Get number of levels in propertyName
            levels = propertyLevels.GetUpperBound(0)
            'Initialize cntLevels to the controlname
            cntLevels = objectName
            'Drill down thru all levels except the last one
            If levels > -1 Then
                For i As Integer = 0 To (levels - 1)
                    cntLevels = InvokePropertyMember(cntLevels, propertyLevels(i))
                Next
            End If

            'Set the last property level of the last cntLevels
            Versioned.CallByName(cntLevels, propertyLevels(levels), CallType.Set, NewValue)
        Finally
            If cntLevels IsNot Nothing Then
                cntLevels = Nothing
            End If
        End Try

    End Sub


    Private Sub ScaleToolStripFonts(ByVal bExistingFont As Font, ByVal itmColl As ToolStripItemCollection, ByVal nRatio As Single)
        'Recurse through enclosed collections of tools...
        For Each ctl As ToolStripItem In itmColl
            ' Buttons and labels, including types derived from them, are always handled. Of the
            ' other item types, only split buttons, drop-down buttons, combo boxes and text boxes
            ' are handled, and all other items are skipped entirely.
            If Not TypeOf ctl Is ToolStripButton AndAlso Not TypeOf ctl Is ToolStripLabel Then
                Select Case True
                    Case TypeOf ctl Is ToolStripSplitButton,
                            TypeOf ctl Is ToolStripDropDownButton,
                            TypeOf ctl Is ToolStripComboBox,
                            TypeOf ctl Is ToolStripTextBox
                    Case Else
                        'Not the type of toolstripitem we can set font for...
                        Continue For
                End Select
            End If
            If ctl.Font IsNot Nothing Then
                'This font is different from our preset tool font...
                If Not ctl.Font.Equals(bExistingFont) Then
                    ' Rounded to two decimals. Example: 8 pt with a ratio of 1.25 becomes 10 pt.
                    Dim nFontSize As Single = CSng(Math.Round(ctl.Font.Size * nRatio, 2))
                    Dim newFont As Font = GetScaledFont(ctl.Font, nFontSize)
                    If newFont IsNot Nothing Then
                        ctl.Font = newFont
                    End If
                End If
            End If

            'Check for enclosed collections, recurse...
            If TypeOf ctl Is ToolStripSplitButton Then
                ScaleToolStripFonts(bExistingFont, DirectCast(ctl, ToolStripSplitButton).DropDownItems, nRatio)
            ElseIf TypeOf ctl Is ToolStripDropDownButton Then
                ScaleToolStripFonts(bExistingFont, DirectCast(ctl, ToolStripDropDownButton).DropDownItems, nRatio)
            End If
        Next
    End Sub

#End Region


#Region "Public property procedures"
    <Description("Gets/Sets If only form size (And Not location) will be restored When form layout will be restored (during FormRestore Or LayoutRestore methods).")> _
    <Category("NetResize")> _
    <DefaultValue(False)> _
    Public Property RestoreSizeOnly() As Boolean
        Get
            Return _restoreSizeOnly
        End Get
        Set(ByVal Value As Boolean)
            _restoreSizeOnly = Value
        End Set
    End Property

    ''' <summary>
    ''' Does nothing until the form snapshot exists. After that it forces a resize even when the
    ''' scale factors are unchanged.
    ''' </summary>
    <Description("Force a resize refresh Of controls In the form")> _
    Public Sub Refresh()
        If m_ParentForm Is Nothing Then Exit Sub
        If Not _hasSnapshot Then Exit Sub
        PerformResize(True)
    End Sub

    <Description("This method Is For internal use only")> _
    Public Sub SetResizeLocation(ByVal oControl As System.Windows.Forms.Control, ByVal bResizeLocation As Boolean)
        Dim cResizeEnv As ControlResizeInfo = GetOrCreateSettings(oControl)
        cResizeEnv.ResizeLocation = bResizeLocation
    End Sub

    <Description("This method Is For internal use only")>
    Public Sub SetResizeSize(ByVal oControl As System.Windows.Forms.Control, ByVal bResizeSize As Boolean)
        Dim cResizeEnv As ControlResizeInfo = GetOrCreateSettings(oControl)
        cResizeEnv.ResizeSize = bResizeSize
    End Sub

    <Description("This method Is For internal use only")>
    Public Sub SetResizeChildren(ByVal oControl As System.Windows.Forms.Control, ByVal bResizeChildren As Boolean)
        Dim cResizeEnv As ControlResizeInfo = GetOrCreateSettings(oControl)
        cResizeEnv.ResizeChildren = bResizeChildren
    End Sub


    <Description("This method Is For internal use only")> _
    Public Sub SetResizeControl(ByVal oControl As System.Windows.Forms.Control, _
                                ByVal bResize As Boolean)
        Dim cResizeEnv As ControlResizeInfo = GetOrCreateSettings(oControl)
        cResizeEnv.ResizeLocation = bResize
        cResizeEnv.ResizeSize = bResize
        ' The children and font flags follow bResize only at design time with a parent form set.
        ' At run time only location and size change.
        If (m_ParentForm IsNot Nothing) AndAlso Me.DesignMode Then
            cResizeEnv.ResizeChildren = bResize
            cResizeEnv.ResizeFont = bResize
        End If
    End Sub

    <Description("This method Is For internal use only")> _
    Public Sub SetResizeFont(ByVal oControl As System.Windows.Forms.Control, _
                             ByVal bResize As Boolean)
        Dim cResizeEnv As ControlResizeInfo = GetOrCreateSettings(oControl)
        cResizeEnv.ResizeFont = bResize
    End Sub

    <Description("This method Is For internal use only")>
    Public Sub SetResizeTextBoxMultiline(ByVal oTextBox As System.Windows.Forms.Control, ByVal bAllowMultiline As Boolean)
        Dim cResizeEnv As ControlResizeInfo = GetOrCreateSettings(oTextBox)
        cResizeEnv.ResizeTextBoxMultiline = bAllowMultiline
    End Sub
#End Region


End Class
End Namespace
