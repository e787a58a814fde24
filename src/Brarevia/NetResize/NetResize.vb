' This component hosts one form and scales that form's controls when the form resizes. It also
' appears in the designer as an extender that adds per-control resize properties to each control.
' At runtime, the Form constructors attach the form, mark the component initialized, call
' UpdateScaleFactor and PrepareParentForm, and run a first PerformResize. After that, the form's
' own events drive everything: Load retakes the reference state and restores saved settings,
' Resize reruns the resize, Paint draws an optional gradient, KeyDown opens the font scale dialog,
' ControlAdded and ControlRemoved pass the child on, and FormClosed saves settings. Every handler
' hangs off the WithEvents field m_ParentForm, so assigning that field rebinds or detaches all of
' them at once.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports [Shared]

Namespace Brarevia.NetResize
<ToolboxBitmap(GetType(NetResize), "NetResize.bmp"), _
    DefaultProperty("Enabled"), _
    DefaultEvent("BeforeControlResize"), _
    ProvideProperty("ResizeControl", GetType(Control)), _
    ProvideProperty("ResizeFont", GetType(Control)), _
    ProvideProperty("ResizeLocation", GetType(Control)), _
    ProvideProperty("ResizeChildren", GetType(Control)), _
    ProvideProperty("ResizeSize", GetType(Control)), _
    ProvideProperty("ResizeTextBoxMultiline", GetType(TextBox))> _
Partial Public Class NetResize
    Inherits System.ComponentModel.Component
    Implements ISupportInitialize, IExtenderProvider

    ''' <summary>
    ''' Holds the designer-created child components; it is built in InitializeComponent and disposed
    ''' only on a Dispose(True) call.
    ''' </summary>
    Private _components As System.ComponentModel.IContainer

#Region "Public Events"
    <Description("This event is fired after a control is resized")> Public Event AfterControlResize As AfterControlResizeEventHandler
    <Description("This event is fired after a Form is resized.")> Public Event AfterFormResize As AfterFormResizeEventHandler
    <Description("This event is fired after a Form is resized.")> Public Event AfterFormResizing As AfterFormResizingEventHandler
    <Description("This event is fired before a control need to be resized.")> Public Event BeforeControlResize As BeforeControlResizeEventHandler
    <Description("This event is fired before a Form will be resized.")> Public Event BeforeFormResize As BeforeFormResizeEventHandler
    <Description("This event is fired before a Form will be resized.")> Public Event BeforeFormResizing As BeforeFormResizingEventHandler
    <Description("This event is fired every time a control in the hosted form receive focus.")> Public Event ControlChangeFocus As ControlChangeFocusEventHandler
#End Region

    Private _autoSaveLayout As Boolean = False
    ''' <summary>
    ''' Keyed by the Control instance itself, so each control has at most one resize record.
    ''' </summary>
    Private _controlInfos As New Dictionary(Of Control, ControlResizeInfo)
    Private _originalClientArea As Rectangle = Rectangle.Empty
    Private _fontScaleFactor As Single = 1
    Private _verticalScaleFactor As Single = 1
    Private _horizontalScaleFactor As Single = 1
    Private _isDataGridResizeEnabled As Boolean = False
    Private _columnsAutoSizeMode As DataGridViewAutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
    Private _autoResizeHeaders As Boolean = True
    Private _rowsAutoSizeMode As DataGridViewAutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
    Private _autoResizeColsClientWidth As Boolean = False
    Private _listViewAutoResize As Boolean = False
    Private _columnHeaderResizeStyle As ColumnHeaderAutoResizeStyle = ColumnHeaderAutoResizeStyle.ColumnContent
    Private _hasDataGridView As Boolean = False
    Private _disposeStarted As Boolean = False
    Private _dpiAutoResize As Boolean = True
    Private _baseDpi As Integer = 96
    Private _fontFactor As Single = 1
    Private _bypassFontCache As Boolean = False
    Private _resizeEnabled As Boolean = True
    Private _excludedControls As New List(Of Control)
    Private _excludedFontControls As New List(Of Control)
    Private _controlSettings As New Dictionary(Of String, ControlResizeState)
    Private _pendingControls As New List(Of Control)
    Private _fontScaleEnabled As Boolean = True
    Private _dialogTransparent As Boolean = True
    Private _fontScalePercent As Integer = 100
    Private _fontScaleSaveRestore As Boolean = True
    ''' <summary>
    ''' KeyDown compares the full KeyData, so only exactly Ctrl+Shift+Z matches by default;
    ''' Ctrl+Alt+Shift+Z or a plain Z does not.
    ''' </summary>
    Private _fontScaleHotKey As Keys = Keys.Z Or Keys.Shift Or Keys.Control
    Private _fadeEffect As Boolean = False
    ''' <summary>
    ''' Milliseconds slept per fade step; with the 11 steps of FadeParentForm, the default 15 gives
    ''' about 165 ms of blocking per fade.
    ''' </summary>
    Private _formFadeSpeed As Integer = 15
    Private _formStartPositionOverride As Boolean = False
    Private _drawGradient As Boolean = False
    Private _gradientEndColor As Color = SystemColors.Control
    Private _gradientMode As LinearGradientMode = LinearGradientMode.Vertical
    Private _gradientStartColor As Color = SystemColors.ControlLightLight
    Private _isInitialized As Boolean = False
    Private _isFormLoadDeferred As Boolean = False
    Private _hasSnapshot As Boolean = False
    Private _formLoaded As Boolean = False
    Private _labelsAutoEllipse As Boolean = True
    Private _lastFontScaleFactor As Single = 1
    Private _lastVerticalScaleFactor As Single = 1
    Private _lastHorizontalScaleFactor As Single = 1
    Private _originalClientRectangle As Rectangle = Rectangle.Empty
    Private _originalFormHeight As Integer = 0
    Private _originalFormLeft As Integer = 0
    Private _originalStateSaved As Boolean = False
    Private _originalFormTop As Integer = 0
    Private _originalFormWidth As Integer = 0
    Private _originalWindowState As FormWindowState = FormWindowState.Normal
    Private _originalMinimumSize As Boolean = False
    Private _hostContainer As ContainerControl = Nothing
    ''' <summary>
    ''' Because this is WithEvents, assigning a form hooks every Handles m_ParentForm handler below,
    ''' and assigning Nothing unhooks them all.
    ''' </summary>
    Private WithEvents m_ParentForm As Form = Nothing
    Private _formClosed As Boolean = False
    Private _propertiesScaled As Boolean = False

    Private _fontProperties() As ControlProperty = {}
    Private _heightProperties() As ControlProperty = {}
    Private _widthProperties() As ControlProperty = {}
    Private _resizeFontEnabled As Boolean = True
    Private _fontCache As New Dictionary(Of String, Font)
    Private _resizeMode As ResizeModeEnum = ResizeModeEnum.rmExtended

    ''' <summary>
    ''' Declared as a constant, so any code guarded by it is fixed when compiled rather than
    ''' switchable at runtime.
    ''' </summary>
    Private Const _isDebugEnabled As Boolean = False

    Private _restoreSizeOnly As Boolean = False

#Region "Public Constructors"
    ''' <summary>
    ''' Used by the designer; adding the component to the container means the container disposes it
    ''' together with the form's other components.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New(ByVal container As System.ComponentModel.IContainer)
        Me.New()
        If (container IsNot Nothing) Then
            container.Add(Me)
        End If
    End Sub

    ''' <summary>
    ''' Every other constructor chains here, so default settings are registered before the component
    ''' container exists and before any form is attached.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        Me.RegisterDefaultSettings()
        Me.InitializeComponent()
    End Sub

    <Description("This constructor can be used to host specified Form object at runtime.")> Public Sub New(ByVal oForm As Form)
        Me.New(oForm, 0, 0, False)
    End Sub

    <Description("This constructor can be used to host specified Form object at runtime.")> Public Sub New(ByVal oForm As Form, ByVal bFormLoadEvent As Boolean)
        Me.New(oForm, 0, 0, bFormLoadEvent)
    End Sub

    <Description("This constructor can be used to host specified Form object at runtime.")> Public Sub New(ByVal oForm As Form, ByVal iWidth As Integer, ByVal iHeight As Integer)
        Me.New(oForm, iWidth, iHeight, False)
    End Sub

    ''' <summary>
    ''' The order here matters: the size is applied before UpdateScaleFactor and PrepareParentForm,
    ''' so the requested size becomes the reference the scaling starts from. _isFormLoadDeferred is
    ''' the negation of bFormLoadEvent. When bFormLoadEvent is True, the Shown handler is run
    ''' directly, which sets _formLoaded and runs the fade if it is enabled.
    ''' </summary>
    <Description("This constructor can be used to host specified Form object at runtime.")> Public Sub New(ByVal oForm As Form, ByVal iWidth As Integer, ByVal iHeight As Integer, ByVal bFormLoadEvent As Boolean)
        Me.New()
        Me.m_ParentForm = oForm
        ' The size is set only when both dimensions are positive; for example, (form, 800, 0)
        ' leaves the form's current size untouched.
        If (iWidth > 0) Then
            If (iHeight > 0) Then
                Me.m_ParentForm.Size = New Size(iWidth, iHeight)
            End If
        End If

        Me._isInitialized = True

        Me._isFormLoadDeferred = Not bFormLoadEvent

        Me.UpdateScaleFactor()

        Me.PrepareParentForm(True, bFormLoadEvent)

        If (bFormLoadEvent = True) Then
            Me.OnParentFormShown(Me.m_ParentForm, EventArgs.Empty)
        End If

        Me.PerformResize(True)
    End Sub

    ''' <summary>
    ''' Only the designer container is disposed here; the form detach happens in OnDisposed, which
    ''' the Disposed event raises.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If (disposing) Then
                If Not (Me._components Is Nothing) Then
                    Me._components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

#End Region

#Region "Component Designer generated code"

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container
    End Sub

#End Region

#Region "Internal Methods/Functions"

    ''' <summary>
    ''' All four must hold: a form is attached, a snapshot exists, the component is initialized, and
    ''' load is deferred; if any one is missing, the result is False.
    ''' </summary>
    Private Function CanResizeForm() As Boolean
        Return (Me.m_ParentForm Is Nothing = False AndAlso Me._hasSnapshot AndAlso Me._isInitialized AndAlso Me._isFormLoadDeferred)
    End Function

    ''' <summary>
    ''' Publishes the Enabled flag (1 or 0) as a window property on the parent form's handle.
    ''' </summary>
    Private Sub PublishEnabled()
        ' The property name comes from the string resources by index, so the name is not written
        ' in this code.
        Dim propName As String = StringResources.GetString(1698)
        ' The flag is stored as the pointer value itself, 1 for enabled and 0 for disabled, so a
        ' reader of the window property gets the flag without any allocation.
        NativeMethods.SetProp(Me.m_ParentForm.Handle, propName, New IntPtr(If(Me._resizeEnabled, 1, 0)))
    End Sub

#End Region

#Region "Host form events"

    ''' <summary>
    ''' Before the form is first shown, the original form state is taken anew, as a deferred
    ''' hosting asks, so a size set between hosting and load is the reference. Then the saved font
    ''' scale, the saved layout and the start position are applied.
    ''' </summary>
    Private Sub OnParentFormLoad(ByVal sender As Object, ByVal e As EventArgs) Handles m_ParentForm.Load
        ' Passing True and False here matches the hosting constructor's call when no load event
        ' was requested, so the reference is taken afresh at load time.
        Me.PrepareParentForm(True, False)
        Me.PerformResize(True)
        Me.LoadSettings()
        ' The saved layout is restored only when auto save is on, which mirrors SaveLayout in the
        ' FormClosed handler.
        If (Me._autoSaveLayout) Then
            Me.LoadLayout()
        End If
        If (Me._formStartPositionOverride) Then
            Me.FormCenter()
        End If
    End Sub

    Private Sub OnParentFormShown(ByVal sender As Object, ByVal e As EventArgs) Handles m_ParentForm.Shown
        ' This is set before the fade, so the form already counts as loaded while its opacity is
        ' still rising.
        Me._formLoaded = True
        If (Me._fadeEffect) Then
            Me.FadeParentForm(0.0, 1.0)
        End If
    End Sub

    Private Sub OnParentFormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles m_ParentForm.FormClosed
        ' Settings are saved on every close, while the layout is saved only with auto save; both
        ' happen before the fade-out, while the form still has its final size and position.
        Me.SaveSettings()
        If (Me._autoSaveLayout) Then
            Me.SaveLayout()
        End If
        If (Me._fadeEffect) Then
            Me.FadeParentForm(1.0, 0.0)
        End If
        ' This is set last, after the saves and the fade have finished.
        Me._formClosed = True
    End Sub

    ''' <summary>
    ''' Steps the opacity of the form from one value to the other, FormFadeSpeed milliseconds a
    ''' step.
    ''' </summary>
    Private Sub FadeParentForm(ByVal dFrom As Double, ByVal dTo As Double)
        ' The loop runs 0 To 10 inclusive, which gives 11 steps. A fade-in from 0 to 1 therefore
        ' sets opacity 0.0, 0.1, and so on up to 1.0. Update forces a repaint at each step,
        ' because Thread.Sleep blocks the UI thread and its message loop in between.
        For iStep As Integer = 0 To 10
            Me.m_ParentForm.Opacity = dFrom + ((dTo - dFrom) * iStep / 10)
            Me.m_ParentForm.Update()
            System.Threading.Thread.Sleep(Me._formFadeSpeed)
        Next
    End Sub

    ''' <summary>
    ''' Publishes the Enabled flag on a handle created after the component was attached.
    ''' </summary>
    Private Sub OnParentFormHandleCreated(ByVal sender As Object, ByVal e As EventArgs) Handles m_ParentForm.HandleCreated
        Me.PublishEnabled()
    End Sub

    ''' <summary>
    ''' False here marks a resize driven by the user or by layout, as distinct from the True passed
    ''' during hosting and load.
    ''' </summary>
    Private Sub OnParentFormResize(ByVal sender As Object, ByVal e As EventArgs) Handles m_ParentForm.Resize
        Me.PerformResize(False)
        If (Me._drawGradient) Then
            ' The gradient brush is built from the current client rectangle, so the whole area is
            ' invalidated to redraw it at the new size.
            Me.m_ParentForm.Invalidate()
        End If
    End Sub

    Private Sub OnParentFormPaint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles m_ParentForm.Paint
        Dim rArea As Rectangle = Me.m_ParentForm.ClientRectangle
        ' A minimized form can have an empty client area, and LinearGradientBrush throws on a
        ' zero-width or zero-height rectangle, so painting is skipped in that case.
        If (Me._drawGradient AndAlso rArea.Width > 0 AndAlso rArea.Height > 0) Then
            ' A new brush is created and disposed on every paint, because its geometry depends on
            ' the client rectangle at that moment.
            Using oBrush As New LinearGradientBrush(rArea, Me._gradientStartColor, Me._gradientEndColor, Me._gradientMode)
                e.Graphics.FillRectangle(oBrush, rArea)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' The whole shortcut combination must match.
    ''' </summary>
    Private Sub OnParentFormKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles m_ParentForm.KeyDown
        ' Setting Handled stops the shortcut's keystroke from being processed further once the
        ' dialog opens.
        If (e.KeyData = Me._fontScaleHotKey AndAlso Me._fontScaleEnabled) Then
            e.Handled = True
            Me.FontScaleShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' The form raises ControlAdded only for its direct children, so controls added inside
    ''' containers do not pass through here.
    ''' </summary>
    Private Sub OnParentFormControlAdded(ByVal sender As Object, ByVal e As ControlEventArgs) Handles m_ParentForm.ControlAdded
        Me.ApplyToAddedControl(e.Control)
    End Sub

    Private Sub OnParentFormControlRemoved(ByVal sender As Object, ByVal e As ControlEventArgs) Handles m_ParentForm.ControlRemoved
        Me.OnControlRemoved(e.Control)
    End Sub

    ''' <summary>
    ''' A disposed component lets go of its form, so the form's later resizes move nothing.
    ''' </summary>
    Private Sub OnDisposed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Disposed
        ' The flag is raised before the form is released, so the dispose is already marked by the
        ' time m_ParentForm becomes Nothing and its handlers unhook.
        Me._disposeStarted = True
        Me.m_ParentForm = Nothing
    End Sub

#End Region

End Class
End Namespace
