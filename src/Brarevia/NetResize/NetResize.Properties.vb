' Exposes the component's settings and two MDI helpers, and connects the component to a host
' container and its form. Many setters store a backing field and then call Refresh. They do so
' only at runtime, when m_ParentForm is set and _hasSnapshot is true, so a change applies at once
' to a form whose layout has already been captured. Gradient setters only invalidate the form, and
' several flags are just stored. The ParentControl setter is where m_ParentForm is derived from
' the host container and the trackers are reset. Every member that checks m_ParentForm depends on
' that assignment having happened first.
Option Strict On
Imports Microsoft.VisualBasic
Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Runtime.CompilerServices
Imports [Shared]

Namespace Brarevia.NetResize

Partial Public Class NetResize
	Inherits System.ComponentModel.Component

#Region "MDI Show/Select helpers"
	''' <summary>
	''' For an MDI child whose MdiClient already has a handle, painting is suspended with
	''' WM_SETREDRAW 0, the form is shown, painting is resumed with 1, and the client is repainted
	''' in one pass. Every other case falls through to a plain Show.
	''' </summary>
	Public Shared Sub ShowForm(oForm As Form)
		If oForm.IsMdiChild Then
			Dim client As MdiClient = NativeMethods.GetMdiClient(oForm)
			' IsHandleCreated is checked before reading client.Handle, because reading Handle
			' would create the window as a side effect.
			If (client IsNot Nothing AndAlso client.IsHandleCreated) Then
				Dim hWnd As IntPtr = client.Handle
				'WM_SETREDRAW off
				NativeMethods.SendMessage(hWnd, NativeMethods.WmSetRedraw, IntPtr.Zero, IntPtr.Zero)
				oForm.Show()
				'WM_SETREDRAW on
				NativeMethods.SendMessage(hWnd, NativeMethods.WmSetRedraw, New IntPtr(1), IntPtr.Zero)
				' Re-enabling WM_SETREDRAW does not repaint by itself, so without this explicit
				' redraw the client could keep showing stale pixels from before the Show.
				NativeMethods.RedrawFrameAndChildren(hWnd)
				Return
			End If
			' Reached when no MdiClient is found or its handle does not exist yet, so there is
			' nothing to suspend.
			oForm.Show()
			Return
		End If
		oForm.Show()
	End Sub

	''' <summary>
	''' Mirrors ShowForm but activates the child with Select. The nested If checks are equivalent to
	''' ShowForm's single AndAlso test.
	''' </summary>
	Public Shared Sub SelectForm(oForm As Form)
		If oForm.IsMdiChild Then
			Dim client As MdiClient = NativeMethods.GetMdiClient(oForm)
			If (client IsNot Nothing) Then
				If (client.IsHandleCreated) Then
					Dim hWnd As IntPtr = client.Handle
					'WM_SETREDRAW off
					NativeMethods.SendMessage(hWnd, NativeMethods.WmSetRedraw, IntPtr.Zero, IntPtr.Zero)
					oForm.Select()
					'WM_SETREDRAW on
					NativeMethods.SendMessage(hWnd, NativeMethods.WmSetRedraw, New IntPtr(1), IntPtr.Zero)
					NativeMethods.RedrawFrameAndChildren(hWnd)
					Return
				End If
			End If
			oForm.Select()
			Return
		End If
		oForm.Select()
	End Sub
#End Region

	''' <summary>
	''' Only stores the flag; nothing here saves or restores a layout.
	''' </summary>
	<Category("NetResize"), DefaultValue(False)>
	<Description("Gets/Sets automatic save And restore Of form state And position")>
	Public Property AutoSaveLayout As Boolean
		Get
			Return _autoSaveLayout
		End Get
		Set(value As Boolean)
			_autoSaveLayout = value
		End Set
	End Property
#Region "Current Ratio and resolution properties"

	''' <summary>
	''' The three ratio properties are read-only views of scale factors computed elsewhere in the
	''' class, and they are hidden from the property grid.
	''' </summary>
	<Browsable(False)>
	<Category("NetResize")>
	<Description("Gets the current ratio resolution used To resize Font Of controls")>
	Public ReadOnly Property CurrentRatioFont As Single
		Get
			Return _fontScaleFactor
		End Get
	End Property 'CurrentRatioFont

	<Browsable(False)>
	<Category("NetResize")>
	<Description("Gets the current vertical ratio resolution used To resize Height Of controls")>
	Public ReadOnly Property CurrentRatioHeight As Single
		Get
			Return _verticalScaleFactor
		End Get
	End Property 'CurrentRatioHeight

	<Browsable(False)>
	<Category("NetResize")>
	<Description("Gets the current horizontal ratio resolution used To resize Widht Of controls")>
	Public ReadOnly Property CurrentRatioWidth As Single
		Get
			Return _horizontalScaleFactor
		End Get
	End Property 'CurrentRatioWidht
#End Region

#Region "DataGridView Related properties"

	''' <summary>
	''' The inequality check keeps a repeated assignment of the same value from triggering another
	''' Refresh.
	''' </summary>
	<Category("NetResize"), DefaultValue(False)>
	<Description("Gets/Sets If NetResize control apply font resize And Call automatically AutoResizeRows And AutoResizeColumnHeadersHeight methods Of DataGridView control When resized.")>
	Public Property DataGridViewAutoResize As Boolean
		Get
			Return _isDataGridResizeEnabled
		End Get
		Set(value As Boolean)
			If (_isDataGridResizeEnabled <> value) Then
				_isDataGridResizeEnabled = value
				' Refresh runs only outside design mode with an attached form and a captured
				' snapshot, so a value assigned during initialization is simply stored.
				If (Not DesignMode AndAlso m_ParentForm IsNot Nothing AndAlso (_hasSnapshot)) Then Refresh()
			End If
		End Set
	End Property 'DataGridViewAutoResize

	''' <summary>
	''' Same change-then-Refresh pattern as DataGridViewAutoResize. The DefaultValue attribute tells
	''' the designer that AllCells need not be serialized.
	''' </summary>
	<Category("NetResize"), DefaultValue(GetType(DataGridViewAutoSizeColumnsMode), "AllCells")>
	<Description("Gets/Sets If NetResize must adjusts the width Of all columns To fit the contents Of their cells When DataGridView control will resized")>
	Public Property DataGridViewAutoResizeCols As DataGridViewAutoSizeColumnsMode
		Get
			Return _columnsAutoSizeMode
		End Get
		Set(value As DataGridViewAutoSizeColumnsMode)
			If (_columnsAutoSizeMode <> value) Then
				_columnsAutoSizeMode = value
				If (Not DesignMode) Then
					If (m_ParentForm IsNot Nothing AndAlso (_hasSnapshot)) Then Refresh()
				End If
			End If
		End Set
	End Property


	''' <summary>
	''' Defaults to True, unlike the other DataGridView flags, and uses the same guarded Refresh.
	''' </summary>
	<Category("NetResize"), DefaultValue(True)>
	<Description("Gets/Sets If NetResize must adjusts the height Of the column headers To fit the header contents When DataGridView control will resized")>
	Public Property DataGridViewAutoResizeHeaders As Boolean
		Get
			Return _autoResizeHeaders
		End Get
		Set(value As Boolean)
			If (_autoResizeHeaders <> value) Then
				_autoResizeHeaders = value
				If (Not DesignMode) Then
					If (m_ParentForm IsNot Nothing AndAlso (_hasSnapshot)) Then Refresh()
				End If
			End If
		End Set
	End Property

	''' <summary>
	''' The default AllCellsExceptHeaders is declared by name through the enum type so the designer
	''' can parse it.
	''' </summary>
	<Category("NetResize"), DefaultValue(GetType(DataGridViewAutoSizeRowsMode), "AllCellsExceptHeaders")>
	<Description("Gets/Sets If NetResize must adjusts the heights Of some Or all rows To fit their contents When DataGridView control will resized")>
	Public Property DataGridViewAutoResizeRows As DataGridViewAutoSizeRowsMode
		Get
			Return _rowsAutoSizeMode
		End Get
		Set(value As DataGridViewAutoSizeRowsMode)
			If (_rowsAutoSizeMode <> value) Then
				_rowsAutoSizeMode = value
				If (Not DesignMode) Then
					If (m_ParentForm IsNot Nothing AndAlso (_hasSnapshot)) Then Refresh()
				End If
			End If
		End Set
	End Property

	''' <summary>
	''' Unlike its neighbours, this setter has no change check, so assigning the current value again
	''' still calls Refresh when the form is attached and captured.
	''' </summary>
	<Category("NetResize"), DefaultValue(False)>
	<Description("Gets/Sets If NetResize must adjusts the width Of all columns To fit Client Rectangle width Of DataGridView control")>
	Public Property DataGridViewAutoResizeColsClientWidth As Boolean
		Get
			Return _autoResizeColsClientWidth
		End Get
		Set(value As Boolean)
			_autoResizeColsClientWidth = value
			If (Not DesignMode) Then
				If (m_ParentForm IsNot Nothing AndAlso (_hasSnapshot)) Then Refresh()
			End If
		End Set
	End Property
#End Region

#Region "ListView Related properties"

	''' <summary>
	''' Same guarded Refresh pattern as the DataGridView options, applied to the ListView settings.
	''' </summary>
	<Category("NetResize"), DefaultValue(False)>
	<Description("Gets/Sets If NetResize control apply font resize And Call automatically AutoResizeColumnHeight methods Of ListView control When resized.")>
	Public Property ListViewAutoResize As Boolean
		Get
			Return _listViewAutoResize
		End Get
		Set(value As Boolean)
			If (_listViewAutoResize <> value) Then
				_listViewAutoResize = value
				If (Not DesignMode) Then
					If (m_ParentForm IsNot Nothing AndAlso (_hasSnapshot)) Then Refresh()
				End If
			End If
		End Set
	End Property

	<Category("NetResize"), DefaultValue(GetType(ColumnHeaderAutoResizeStyle), "ColumnContent")>
	<Description("Gets/Sets If NetResize must adjusts the width Of all columns To fit the contents Of their cells When ListView control will resized")>
	Public Property ListViewAutoResizeCols As ColumnHeaderAutoResizeStyle
		Get
			Return _columnHeaderResizeStyle
		End Get
		Set(value As ColumnHeaderAutoResizeStyle)
			If (_columnHeaderResizeStyle <> value) Then
				_columnHeaderResizeStyle = value
				If (Not DesignMode) Then
					If (m_ParentForm IsNot Nothing AndAlso (_hasSnapshot)) Then Refresh()
				End If
			End If
		End Set
	End Property
#End Region

#Region "DPI Resolution related properties"
	''' <summary>
	''' On a change this calls PerformResize(True) directly, with no DesignMode, form or snapshot
	''' check.
	''' </summary>
	<Category("NetResize"), DefaultValue(True)>
	<Description("Gets/Sets If font size will be scaled When run-time DPI resolution Is different from design-time DPI resolution (DPIDesignValue Property).")>
	Public Property DPIAutoResize() As Boolean
		Get
			Return _dpiAutoResize
		End Get
		Set(value As Boolean)
			If (value <> _dpiAutoResize) Then
				_dpiAutoResize = value
				PerformResize(True)
			End If
		End Set
	End Property 'DPIAutoResize


	''' <summary>
	''' Designer-only and hidden from IntelliSense; the default base DPI is 96.
	''' </summary>
	<RefreshProperties(RefreshProperties.Repaint)>
	<Category("NetResize"), Description("Gets/Sets Design-Time DPI resolution."), EditorBrowsable(EditorBrowsableState.Never), DesignOnly(True)>
	<DefaultValue(96)>
	Public Property DPIDesignValue() As Integer
		Get
			Return _baseDpi
		End Get
		Set(value As Integer)
			If (_baseDpi <> value) Then
				_baseDpi = value
				' UpdateScaleFactor must run before PerformResize so that the resize uses factors
				' derived from the new base DPI rather than the old one.
				UpdateScaleFactor()
				PerformResize(True)
			End If
		End Set
	End Property 'DPIDesignValue

	''' <summary>
	''' Read-only view of the DPI font factor held in _fontFactor.
	''' </summary>
	<Browsable(False)>
	<Category("NetResize")>
	<Description("Gets the DPI factor value used To reduce Or increase  Font size When DPIAutoReize Is enabled.")>
	Public ReadOnly Property DPIFontFactor As Single
		Get
			Return _fontFactor
		End Get
	End Property 'DPIFontFactor
#End Region

#Region "Cache Font related properties"
	''' <summary>
	''' Only the field is written. Going by the field's name, True means the font cache is bypassed,
	''' not enabled.
	''' </summary>
	<Category("NetResize"), DefaultValue(False)>
	<Description("Enable/Disable font cache.")>
	Public Property DisableFontsCache() As Boolean
		Get
			Return _bypassFontCache
		End Get
		Set(value As Boolean)
			If (value <> _bypassFontCache) Then
				_bypassFontCache = value
			End If
		End Set
	End Property 'DisableFontsCache
#End Region

#Region "Form enable/disable global"

	''' <summary>
	''' On a runtime change with a captured form, PublishEnabled is called only once the form's
	''' handle exists, while Refresh runs in either case.
	''' </summary>
	<Category("NetResize"), DefaultValue(True)>
	<Description("Gets/Sets If controls resize Of the form Is enabled")>
	Public Property Enabled As Boolean
		Get
			Return _resizeEnabled
		End Get
		Set(value As Boolean)
			If (value <> _resizeEnabled) Then
				_resizeEnabled = value
				If (Not DesignMode) Then
					If (m_ParentForm IsNot Nothing AndAlso (_hasSnapshot)) Then
						If (m_ParentForm IsNot Nothing AndAlso m_ParentForm.IsHandleCreated) Then
							PublishEnabled()
						End If
						Refresh()
					End If
				End If
			End If
		End Set
	End Property
#End Region

#Region "Excluded Controls (from resize) Collection and properties"
	''' <summary>
	''' The getter ignores Children and returns True only when the control is in both the size set
	''' and the font set. Because And does not short-circuit, both Contains calls always run.
	''' Removal takes no Children argument, so it is RemoveControlsRecursively alone that decides
	''' which descendants are removed.
	''' </summary>
	Public Property ExcludedResizeCtrl(oControl As Control, Children As ExcludedResizeEnum) As Boolean
		Get
			Return (_excludedControls.Contains(oControl) And _excludedFontControls.Contains(oControl))
		End Get
		Set(value As Boolean)
			If value Then
				AddControlsRecursively(_excludedControls, oControl, Children)
				AddControlsRecursively(_excludedFontControls, oControl, Children)
			Else
				' For example, after this property is set to True and ExcludedResizeFont is then
				' set to False, both this getter and ExcludedResize return False, even though the
				' control is still in _excludedControls.
				RemoveControlsRecursively(_excludedControls, oControl)
				RemoveControlsRecursively(_excludedFontControls, oControl)
			End If
		End Set
	End Property

	''' <summary>
	''' This touches only _excludedFontControls. Font exclusion can be toggled alone, but the combined
	''' ExcludedResize getter then reports False because the control is not also in _excludedControls.
	''' </summary>
	Public Property ExcludedResizeFont(oControl As Control, Children As ExcludedResizeEnum) As Boolean
		Get
			Return _excludedFontControls.Contains(oControl)
		End Get
		Set(value As Boolean)
			If value Then
				AddControlsRecursively(_excludedFontControls, oControl, Children)
			Else
				RemoveControlsRecursively(_excludedFontControls, oControl)
			End If
		End Set
	End Property

	''' <summary>
	''' The default member, so an instance can be indexed directly, for example nr(ctrl, mode) =
	''' True. Its logic matches ExcludedResizeCtrl. Hidden serialization stops the designer from
	''' trying to persist an indexed property.
	''' </summary>
	<Browsable(False)>
	<Description("Gets/Sets If specified control Is excluded from resize Of both size And font")>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Default Public Property ExcludedResize(oControl As Control, Children As ExcludedResizeEnum) As Boolean
		Get
			Return (_excludedControls.Contains(oControl) And _excludedFontControls.Contains(oControl))
		End Get
		Set(value As Boolean)
			If value Then
				AddControlsRecursively(_excludedControls, oControl, Children)
				AddControlsRecursively(_excludedFontControls, oControl, Children)
			Else
				RemoveControlsRecursively(_excludedControls, oControl)
				RemoveControlsRecursively(_excludedFontControls, oControl)
			End If
		End Set
	End Property
#End Region

#Region "Form Adattivo Properties"
	''' <summary>
	''' Only stores the flag that the dialog code consults.
	''' </summary>
	<Description("Gets/Sets If Font Scale Dialog must be displayed When user press font scale dialog shortcut keys (see FontScaleShortcutKeys Property)."), Category("NetResize"), DefaultValue(True)>
	Public Property FontScaleDialogEnabled As Boolean
		Get
			Return _fontScaleEnabled
		End Get
		Set(value As Boolean)
			_fontScaleEnabled = value
		End Set
	End Property

	<Description("Gets/Sets If Font Scale Dialog must be displayed Using a glassed effect."), Category("NetResize"), DefaultValue(True)>
	Public Property FontScaleDialogGlassed As Boolean
		Get
			Return _dialogTransparent
		End Get
		Set(value As Boolean)
			_dialogTransparent = value
		End Set
	End Property

	''' <summary>
	''' A value is accepted only if it is within 0 to 100 and differs from the current one. An
	''' out-of-range value such as 150 is silently ignored, with no Refresh. An accepted value calls
	''' Refresh without the DesignMode or snapshot guard used elsewhere.
	''' </summary>
	<Description("Gets/Sets the percentage Of scale To decrease calculated Font size during controls resizing. Default value Is 100 (standard Font resize)"), Category("NetResize"), DefaultValue(100)>
	Public Property FontScalePercent As Integer
		Get
			Return _fontScalePercent
		End Get
		Set(value As Integer)
			If (value >= 0 AndAlso value <= 100 AndAlso _fontScalePercent <> value) Then
				_fontScalePercent = value
				Refresh()
			End If
		End Set
	End Property

	''' <summary>
	''' Only stores the flag; no registry access happens here.
	''' </summary>
	<Description("Gets/Sets If Font Scale percent must be saved/restored into registry."), Category("NetResize"), DefaultValue(True)>
	Public Property FontScaleSaveRestore As Boolean
		Get
			Return _fontScaleSaveRestore
		End Get
		Set(value As Boolean)
			_fontScaleSaveRestore = value
		End Set
	End Property

	''' <summary>
	''' No DefaultValue is declared, so the designer serializes any assigned key combination.
	''' </summary>
	<Description("Gets/Sets the shortcut keys With witch the user can display Font Scale Dialog."), Category("NetResize")>
	Public Property FontScaleShortcutKeys As Keys
		Get
			Return _fontScaleHotKey
		End Get
		Set(value As Keys)
			_fontScaleHotKey = value
		End Set
	End Property

	''' <summary>
	''' Stores the fade flag; FormFadeSpeed sets its timing.
	''' </summary>
	<Description("Enable/Disable Fade In/Out Form effect into view."), DefaultValue(False)>
	Public Property FormFadeEffect As Boolean
		Get
			Return _fadeEffect
		End Get
		Set(value As Boolean)
			_fadeEffect = value
		End Set
	End Property

	<DefaultValue(False), Description("Override FormStartPosition Property behavior Of the form.")>
	Public Property FormStartPositionOverride As Boolean
		Get
			Return _formStartPositionOverride
		End Get
		Set(value As Boolean)
			_formStartPositionOverride = value
		End Set
	End Property

	''' <summary>
	''' Values below 1 are clamped, so 0 or -5 is stored as 1. This keeps the interval strictly
	''' positive.
	''' </summary>
	<DefaultValue(15), Description("Gets/Sets interval speed Of fadein/fadeout effect In milliseconds.")>
	Public Property FormFadeSpeed As Integer
		Get
			Return _formFadeSpeed
		End Get
		Set(value As Integer)
			If value < 1 Then value = 1
			_formFadeSpeed = value
		End Set
	End Property
#End Region

#Region "Gradient Properties"

	''' <summary>
	''' The gradient setters call Invalidate instead of Refresh, because only the painted background
	''' changes and the control layout does not need recomputing.
	''' </summary>
	<Description("Enable/Disable background gradient effect Of fotm"), DefaultValue(False), Category("NetResize")>
	Public Property GradientEnabled As Boolean
		Get
			Return _drawGradient
		End Get
		Set(value As Boolean)
			If (_drawGradient <> value) Then
				_drawGradient = value
				If (m_ParentForm IsNot Nothing) Then m_ParentForm.Invalidate()
			End If
		End Set
	End Property

	''' <summary>
	''' Defaults are given by system colour name, so the designer omits Control and
	''' ControlLightLight when they are unchanged.
	''' </summary>
	<DefaultValue(GetType(Color), "Control"), Description("Gets/Sets the background gradient End colour Of form"), Category("NetResize")>
	Public Property GradientEndColor As Color
		Get
			Return _gradientEndColor
		End Get
		Set(value As Color)
			If (_gradientEndColor <> value) Then
				_gradientEndColor = value
				If (m_ParentForm IsNot Nothing) Then m_ParentForm.Invalidate()
			End If
		End Set
	End Property

	<Description("Gets/Sets background gradient effect direction Of form"), DefaultValue(GetType(LinearGradientMode), "Vertical"), Category("NetResize")>
	Public Property GradientMode As LinearGradientMode
		Get
			Return _gradientMode
		End Get
		Set(value As LinearGradientMode)
			If (_gradientMode <> value) Then
				_gradientMode = value
				If (m_ParentForm IsNot Nothing) Then m_ParentForm.Invalidate()
			End If
		End Set
	End Property

	<DefaultValue(GetType(Color), "ControlLightLight"), Description("Gets/Sets the background gradient start colour Of form"), Category("NetResize")>
	Public Property GradientStartColor As Color
		Get
			Return _gradientStartColor
		End Get
		Set(value As Color)
			If (_gradientStartColor <> value) Then
				_gradientStartColor = value
				If (m_ParentForm IsNot Nothing) Then m_ParentForm.Invalidate()
			End If
		End Set
	End Property
#End Region

	''' <summary>
	''' Lets other types in the assembly ask whether the original layout snapshot has been captured.
	''' </summary>
	Friend ReadOnly Property IsInitialized As Boolean
		Get
			Return _hasSnapshot
		End Get
	End Property

	''' <summary>
	''' Exposes the form-loaded flag to the assembly.
	''' </summary>
	Friend ReadOnly Property IsLoaded As Boolean
		Get
			Return _formLoaded
		End Get
	End Property

	''' <summary>
	''' DesignMode is protected on Component, so this wrapper makes it readable to other types in
	''' the assembly.
	''' </summary>
	Friend ReadOnly Property IsDesignMode As Boolean
		Get
			Return DesignMode
		End Get
	End Property

	''' <summary>
	''' Reports the _disposeStarted flag, which is the state that callers observe.
	''' </summary>
	<Browsable(False)>
	Public ReadOnly Property IsDisposed As Boolean
		Get
			Return _disposeStarted
		End Get
	End Property

#Region "Label Auto Ellipse"
	''' <summary>
	''' Only stores the flag; it is applied wherever labels are resized.
	''' </summary>
	<DefaultValue(True), Category("NetResize"), Description("Gets/Sets If AutoEllipse Property Of all Label controls must sets To True When resized.")>
	Public Property LabelsAutoEllipse As Boolean
		Get
			Return _labelsAutoEllipse
		End Get
		Set(value As Boolean)
			_labelsAutoEllipse = value
		End Set
	End Property
#End Region

#Region "MinimumSize/MaximumSize Properties"
	''' <summary>
	''' Forwards to the attached form. Without one, the getter returns an empty Size (0, 0) and the
	''' setter does nothing, so a value assigned before attachment is not kept. Hidden serialization
	''' stops the designer from writing a duplicate of the form's own property.
	''' </summary>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Description("Gets/sets the maximum size the form can be resized To."), Browsable(False)>
	Public Property MaximumSize As System.Drawing.Size
		Get
			If (m_ParentForm IsNot Nothing) Then
				Return m_ParentForm.MaximumSize
			End If
			Return New Size()
		End Get
		Set(value As System.Drawing.Size)
			If (m_ParentForm IsNot Nothing) Then m_ParentForm.MaximumSize = value
		End Set
	End Property

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Description("Gets/Sets the minimum size the form can be resized To."), Browsable(False)>
	Public Property MinimumSize As System.Drawing.Size
		Get
			If (m_ParentForm IsNot Nothing) Then
				Return m_ParentForm.MinimumSize
			End If
			Return New Size()
		End Get
		Set(value As System.Drawing.Size)
			If (m_ParentForm IsNot Nothing) Then m_ParentForm.MinimumSize = value
		End Set
	End Property
#End Region

#Region "Original Control location and Size Properties"

	''' <summary>
	''' FindSettings returns the stored ControlResizeInfo for the control. If no record is found,
	''' the getter returns Point.Empty and the setter does nothing.
	''' </summary>
	Public Property OriginalControlLocation(oControl As Control) As Point
		Get
			Dim oStruct As ControlResizeInfo = FindSettings(oControl)
			If (oStruct IsNot Nothing) Then
				Return New Point(oStruct.Left, oStruct.Top)
			End If
			Return Point.Empty
		End Get
		Set(value As Point)
			' ControlResizeInfo is a reference type (it is compared with IsNot Nothing), so
			' writing Left and Top edits the tracked record in place.
			Dim oStruct As ControlResizeInfo = FindSettings(oControl)
			If oStruct IsNot Nothing Then
				oStruct.Left = value.X
				oStruct.Top = value.Y
			End If
		End Set
	End Property


	''' <summary>
	''' Same lookup as OriginalControlLocation. An untracked control yields Size.Empty, and writes
	''' to it are dropped.
	''' </summary>
	Public Property OriginalControlSize(oControl As Control) As Size
		Get
			Dim oStruct As ControlResizeInfo = FindSettings(oControl)
			If (oStruct IsNot Nothing) Then
				Return New Size(oStruct.Width, oStruct.Height)
			End If
			Return Size.Empty
		End Get
		Set(value As Size)
			Dim oStruct As ControlResizeInfo = FindSettings(oControl)
			If oStruct IsNot Nothing Then
				oStruct.Width = value.Width
				oStruct.Height = value.Height
			End If
		End Set
	End Property
#End Region

#Region "Original Form Properties"

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Description("Get the original client rectangle Of the Form at runtime"), Browsable(False)>
	Public Property OriginalFormClientRectangle As Rectangle
		Get
			' Returns the client rectangle captured when the form's original state was saved.
			Return _originalClientRectangle
		End Get
		Set(value As Rectangle)
			If m_ParentForm IsNot Nothing Then
				SaveOriginalFormState(True, _isFormLoadDeferred)
				PerformResize(True)
			End If
		End Set
	End Property

	''' <summary>
	''' These original-geometry setters only overwrite the stored numbers and trigger no resize or
	''' refresh.
	''' </summary>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Browsable(False)>
	<Description("Gets/Sets the original Height Of the Form")>
	Public Property OriginalFormHeight() As Integer
		Get
			Return _originalFormHeight
		End Get
		Set(value As Integer)
			_originalFormHeight = value
		End Set
	End Property

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Description("Get/Sets the original Left position Of the Form"), Browsable(False)>
	Public Property OriginalFormLeft() As Integer
		Get
			Return _originalFormLeft
		End Get
		Set(value As Integer)
			_originalFormLeft = value
		End Set
	End Property

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Browsable(False)>
	<Description("Gets/Sets the original Top position Of the Form")>
	Public Property OriginalFormTop() As Integer
		Get
			Return _originalFormTop
		End Get
		Set(value As Integer)
			_originalFormTop = value
		End Set
	End Property

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Browsable(False)>
	<Description("Gets/Sets the original Width Of the Form")>
	Public Property OriginalFormWidth() As Integer
		Get
			Return _originalFormWidth
		End Get
		Set(value As Integer)
			_originalFormWidth = value
		End Set
	End Property

	''' <summary>
	''' Stores the flag only; no MinimumSize is applied from this setter.
	''' </summary>
	<Category("NetResize"), Description("Gets/Sets If MinimumSize Property Of form must be sets To original design time Size."), DefaultValue(False)>
	Public Property OriginalMinimumSize As Boolean
		Get
			Return _originalMinimumSize
		End Get
		Set(value As Boolean)
			_originalMinimumSize = value
		End Set
	End Property

#End Region

	''' <summary>
	''' The setter runs only when a different container is assigned. It resets the trackers, stores
	''' the new host, and at runtime rebinds or clears m_ParentForm. The DefaultValue of Nothing
	''' stops the designer from serializing an unset host.
	''' </summary>
	<Browsable(False)>
	<Description("Gets/Sets parent container control. This Property Is For internal use only. Don't use this property."), DefaultValue(CType(Nothing, String))>
	Public Property ParentControl As ContainerControl
		Get
			Return _hostContainer
		End Get
		Set(value As ContainerControl)
			If (_hostContainer IsNot value) Then
				If (_hostContainer Is Nothing) Then
					' With no previous host there is nothing to carry over, so the trackers are
					' reset with the first argument False.
					ResetTrackers(False, False)
				Else
					' When the previous form has closed and the host is being cleared, the reset
					' again passes False. Any other switch passes True.
					If (m_ParentForm IsNot Nothing AndAlso (_formClosed) AndAlso value Is Nothing) Then
						ResetTrackers(False, False)
					Else
						ResetTrackers(True, False)
					End If
				End If
				_hostContainer = value
				If (Not DesignMode) Then
					If (_hostContainer IsNot Nothing) Then
						' FindForm walks up from the container, so a container nested in panels
						' still resolves to its top-level form, or to Nothing if it is not yet on
						' one.
						m_ParentForm = _hostContainer.FindForm()
						If (m_ParentForm IsNot Nothing) Then
							If (m_ParentForm.IsHandleCreated) Then
								PublishEnabled()
							End If
							' KeyPreview makes the form receive key events before its focused
							' control, so form-level key handling sees every keystroke.
							m_ParentForm.KeyPreview = True
						End If
					Else
						If (m_ParentForm IsNot Nothing AndAlso (_formClosed) AndAlso value Is Nothing) Then
							' Detaching from a closed form subscribes OnFormHandleDestroyed on
							' that form before the reference is dropped on the next line.
							AddHandler m_ParentForm.HandleDestroyed, AddressOf OnFormHandleDestroyed
						Else
							' Clearing _formClosed here means a later attach does not inherit a
							' stale closed state.
							_formClosed = False
						End If
						m_ParentForm = Nothing
					End If
				End If
			End If
		End Set
	End Property

	''' <summary>
	''' Read-only access to the form resolved by the ParentControl setter. It is Nothing until a
	''' host on a form is assigned at runtime.
	''' </summary>
	<Browsable(False), Description("Gets the Form object attached to a NetResize object.")>
	Public ReadOnly Property ParentForm As Form
		Get
			Return m_ParentForm
		End Get
	End Property

End Class
'End NetResize

End Namespace
'End Namespace
