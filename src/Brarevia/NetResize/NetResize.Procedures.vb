#Region " Imports "

Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports [Shared]

#End Region

Namespace Brarevia.NetResize

    Partial Public Class NetResize
        Inherits Component
        Implements ISupportInitialize
        Implements IExtenderProvider

#Region " Private procedures "

        ''' <summary>
        ''' Retrieve the inner area of a container, excluding the menu and the docked controls.
        ''' </summary>
        Friend Function GetClientArea( _
                                ByVal oContainer As Control, _
                                ByVal oInnerSize As Rectangle, _
                                ByVal bCallerIsOnResize As Boolean _
                            ) As Rectangle

            Dim rTemp As Rectangle = _
                    New Rectangle(oInnerSize.Location, _
                            oInnerSize.Size)

            ' If the caller is the resize of a container,
            ' we need to clean the list of sub containers before populating it.
            If bCallerIsOnResize Then
                ' The pending list is rebuilt on every resize, so it only holds containers found
                ' in the latest pass.
                _pendingControls.Clear()
            End If

            If Not oContainer Is Nothing Then

                If TypeOf oContainer Is Form Then
                    If CType(oContainer, Form).Menu IsNot Nothing Then
                        ' A form with a main menu loses the menu height at the top of its usable
                        ' area.
                        rTemp.Y += SystemInformation.MenuHeight
                    End If
                End If

                For Each oControl As Control In oContainer.Controls

                    If bCallerIsOnResize AndAlso oControl.HasChildren Then
                        ' A container is queued only when SetCompositedStyle reports True.
                        If SetCompositedStyle(oControl, True, True, False) Then
                            _pendingControls.Add(oControl)
                        End If
                    End If

                    Select Case oControl.Dock

                        Case DockStyle.Left
                            ' Left docking moves the area right and narrows it. For example, an
                            ' 800 wide area with a 100 wide left panel becomes X = 100, Width =
                            ' 700. Right and Bottom docking only shrink the area.
                            rTemp.X += oControl.Width
                            rTemp.Width -= oControl.Width
                        Case DockStyle.Right
                            rTemp.Width -= oControl.Width
                        Case DockStyle.Top
                            rTemp.Y += oControl.Height
                            rTemp.Height -= oControl.Height
                        Case DockStyle.Bottom
                            rTemp.Height -= oControl.Height
                    End Select

                Next 'oControl

            End If

            Return rTemp

        End Function 'GetClientArea

        ''' <summary>
        ''' Apply the composited style to the containers of the specified form.
        ''' </summary>
        ''' <param name="oForm"></param>
        Private Sub ScanControls( _
                        ByVal oForm As Form _
                    )

            If Not oForm Is Nothing Then

                ' Only the direct children of the form are visited. The result of
                ' SetCompositedStyle is not used here.
                For Each oControl As Control In oForm.Controls

                    If oControl.HasChildren Then
                        SetCompositedStyle(oControl, False, False, True)
                    End If

                Next 'oControl

            End If

        End Sub 'ScanControls

        ''' <summary>
        ''' Returns TRUE if the specified object can be extended by the component, FALSE otherwise.
        ''' </summary>
        ''' <param name="extendee"></param>
        ''' <returns>TRUE for every control that is not a Form.</returns>
        Public Function CanExtend( _
                                ByVal extendee As Object _
                            ) As Boolean Implements IExtenderProvider.CanExtend

            If TypeOf extendee Is Control AndAlso Not TypeOf extendee Is Form Then
                Dim oControl As Control = CType(extendee, Control)
                ' Every control the designer asks about is registered here as a side effect, so
                ' later lookups find settings for it even if no property is ever changed.
                GetOrCreateSettings(oControl)
                Return True
            Else
                Return False
            End If

        End Function 'CanExtend

        ''' <summary>
        ''' Seach and retrieve the font for the specified scale.
        ''' If necessary create it and save in a Dictionary.
        ''' Applies only if the size is different from the original one avoiding excessive redundancy.
        ''' </summary>
        Friend Function GetScaledFont( _
                                ByVal oFont As Font, _
                                ByVal sngEmSize As Single _
                            ) As Font
            ' Do we have a font and a size greater than zero?
            If Not oFont Is Nothing AndAlso sngEmSize > 0 Then

                Dim sngNewSize As Single = sngEmSize

                ' Do we have to apply the font scale factor?
                If _dpiAutoResize Then
                    ' Scale font.
                    sngNewSize *= _fontFactor
                End If

                ' Returning Nothing means the font should stay as it is, so callers must check for
                ' it. For example, size 9 with factor 1.5 asks for 13.5, but when the scaled size
                ' equals the current one no font is built.
                If oFont.Size <> sngNewSize Then
                    Dim sKey As String = BuildFontKey(oFont, sngNewSize)

                    ' Do we have to bypass the font cache?
                    If _bypassFontCache Then
                        ' In bypass mode every call builds a new Font and nothing is stored, so
                        ' each call yields a distinct object.
                        Return New Font(oFont.FontFamily, sngNewSize, oFont.Style, oFont.Unit, oFont.GdiCharSet, oFont.GdiVerticalFont)
                    Else
                        ' No, reuse the cached fonts.
                        If _fontCache.ContainsKey(sKey) Then
                            Return _fontCache(sKey)
                        Else
                            ' Cached fonts are shared by every control that asks for the same key,
                            ' so a font taken from the cache must not be disposed by one of them.
                            Dim oNewFont As Font = New Font(oFont.FontFamily, sngNewSize, oFont.Style, oFont.Unit, oFont.GdiCharSet, oFont.GdiVerticalFont)
                            _fontCache.Add(sKey, oNewFont)
                            Return oNewFont
                        End If
                    End If
                Else
                    ' The font doesn't need to be changed.
                    Return Nothing
                End If
            Else
                ' Something wrong, we are unable to return a new font.
                Return Nothing
            End If

        End Function 'GetScaledFont

        ''' <summary>
        ''' Assign the font to the control, keeping its focus.
        ''' </summary>
        ''' <param name="oControl"></param>
        ''' <param name="oFont"></param>
        Public Sub SetNewFont( _
                        oControl As Control, _
                        oFont As Font _
                    )
            ' Focus is read before the font is assigned because changing the font can take the
            ' focus away.
            Dim bControlIsFocused As Boolean = oControl.Focused

            Try
                oControl.Font = oFont

            Catch ex As Exception
                ' Ignore controls that refuse the font.
            Finally
                ' If the control lost the focus after the change, restore it.
                If bControlIsFocused AndAlso Not oControl.Focus() Then
                    If oControl.IsHandleCreated Then
                        If oControl.Visible Then
                            If oControl.Enabled Then
                                If oControl.TabStop Then
                                    Dim hWnd As IntPtr = NativeMethods.GetForegroundWindow()

                                    If Not hWnd.Equals(IntPtr.Zero) Then
                                        If NativeMethods.IsChild(hWnd, oControl.Handle) Then
                                            NativeMethods.SetFocus(oControl.Handle)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Retrieve the key based on font properties and size.
        ''' </summary>
        Private Function BuildFontKey( _
                            ByVal oFont As Font, _
                            ByVal fEmSize As Single _
                        ) As String

            ' The key is formed by family name, font size and other font settings.
            Return String.Format( _
                            CultureInfo.CurrentCulture, _
                            "{0}+{1}+{2}+{3}+{4}+{5}", _
                            oFont.FontFamily.Name, _
                            fEmSize, _
                            CInt(oFont.Unit), _
                            oFont.GdiCharSet, _
                            oFont.GdiVerticalFont, _
                            oFont.Style _
                        )

        End Function 'BuildFontKey


        ''' <summary>
        ''' Resize the value passed on the base of the scale factor.
        ''' </summary>
        Friend Function ScaleValue( _
                            ByVal sngOrigin As Single, _
                            ByVal sngScaleFactor As Single _
                        ) As Single

            If _fontScalePercent >= 0 Then
                ' Apply only the requested percentage of the enlargement.
                If _fontScalePercent <> 100 Then
                    If sngScaleFactor > 1 Then
                        ' Only the growing part of the factor is scaled by the percentage, and
                        ' shrinking is never damped. With factor 1.5 and 50 percent, the factor
                        ' becomes 1.25, so 10 turns into 12.5. A negative percentage leaves the
                        ' factor untouched.
                        sngScaleFactor = 1 + ((sngScaleFactor - 1) * _fontScalePercent / 100)
                    End If
                End If
            End If

            ' The result is rounded to two decimals to keep sizes stable between resizes.
            Return CSng(Math.Round(sngOrigin * sngScaleFactor, 2))

        End Function 'ScaleValue

        <Category("NetResize"), _
            DefaultValue(True), _
            Description("Gets/Sets if children control can be resized.")> _
        Public Function GetResizeChildren( _
                                ByVal oControl As Control _
                            ) As Boolean

            Dim cControlInfo As ControlResizeInfo = _
                                FindSettings(oControl)

            If Not (cControlInfo Is Nothing) Then
                Return cControlInfo.ResizeChildren
            Else
                ' A control without settings defaults to being resized.
                Return True
            End If

        End Function 'GetResizeChildren

        <Category("NetResize"), _
            DefaultValue(True), _
            Description("Gets if location (top and left) of specified control must be changed.")> _
        Public Function GetResizeLocation( _
                                ByVal oControl As Control _
                            ) As Boolean

            Dim cControlInfo As ControlResizeInfo = _
                                FindSettings(oControl)

            If Not (cControlInfo Is Nothing) Then
                Return cControlInfo.ResizeLocation
            Else
                Return True
            End If

        End Function 'GetResizeLocation

        ''' <summary>
        ''' Returns TRUE if the specified control can resize its size (width and height), FALSE otherwise.
        ''' </summary>
        ''' <param name="oControl"></param>
        ''' <returns>TRUE if the specified control can resize its size (width and height), FALSE otherwise.</returns>
        <Category("NetResize"), _
            DefaultValue(True), _
            Description("Gets/Sets if size (width and height) of specified control must be changed.")> _
        Public Function GetResizeSize( _
                                ByVal oControl As Control _
                            ) As Boolean

            Dim cControlInfo As ControlResizeInfo = _
                                    FindSettings(oControl)

            If Not (cControlInfo Is Nothing) Then
                Return cControlInfo.ResizeSize
            Else
                Return True
            End If

        End Function 'GetResizeSize

        ''' <summary>
        ''' Returns TRUE if the specified control can resize its size and location, FALSE otherwise.
        ''' </summary>
        ''' <param name="oControl"></param>
        ''' <returns>TRUE if the specified control can resize its size and location, FALSE otherwise</returns>
        <Category("NetResize"), _
            DefaultValue(True), _
            Description("Gets/Sets if control can be resized.")> _
        Public Function GetResizeControl( _
                                ByVal oControl As Control _
                            ) As Boolean

            Dim cControlInfo As ControlResizeInfo = _
                                FindSettings(oControl)

            If Not (cControlInfo Is Nothing) Then
                ' A control counts as resizable when either its location or its size may change.
                Return cControlInfo.ResizeLocation _
                            OrElse cControlInfo.ResizeSize
            Else
                Return True
            End If

        End Function 'GetResizeControl

        ''' <summary>
        ''' Returns TRUE if the specified control font can be resized, FALSE otherwise.
        ''' </summary>
        ''' <param name="oControl"></param>
        ''' <returns>TRUE if the specified control font can be resized, FALSE otherwise.</returns>
        <Category("NetResize"), _
        DefaultValue(True), _
        Description("Gets/Sets if control font can be resized.")> _
        Public Function GetResizeFont( _
                                ByVal oControl As Control _
                            ) As Boolean

            Dim cControlInfo As ControlResizeInfo = _
                                FindSettings(oControl)

            If Not (cControlInfo Is Nothing) Then
                Return cControlInfo.ResizeFont
            Else
                Return True
            End If

        End Function 'GetResizeFont

        <Category("NetResize"), _
        DefaultValue(True), _
        Description("Gets/Sets if TextBox control multiline text is allowed.")> _
        Public Function GetResizeTextBoxMultiline( _
                                ByVal oTextBox As TextBox _
                            ) As Boolean

            Dim cControlInfo As ControlResizeInfo = _
                                FindSettings(oTextBox)

            If Not (cControlInfo Is Nothing) Then
                Return cControlInfo.ResizeTextBoxMultiline
            Else
                ' Multiline is the only option that defaults to False for a control without
                ' settings.
                Return False
            End If

        End Function 'GetResizeTextBoxMultiline

        Private Function GetOrCreateSettings( _
                                ByVal oControl As Control _
                            ) As ControlResizeInfo

            Dim cControlInfo As ControlResizeInfo = _
                                FindSettings(oControl)

            If cControlInfo Is Nothing Then
                cControlInfo = New ControlResizeInfo(Me, oControl)
                ' The dictionary is keyed by the control instance. The lookup above prevents
                ' adding a duplicate key.
                _controlInfos.Add(oControl, cControlInfo)
            End If

            Return cControlInfo

        End Function 'GetOrCreateSettings

        Private Function FindSettings( _
                                ByVal oControl As Control _
                            ) As ControlResizeInfo

            If _controlInfos.ContainsKey(oControl) Then
                Return _controlInfos(oControl)
            Else
                Return Nothing
            End If

        End Function 'FindSettings

        Private Function HasChildControls( _
                            ByVal oControl As Control _
                        ) As Boolean

            ' When ShouldResizeControl rejects a control, it is reported as childless, so its
            ' children are neither tracked nor untracked.
            If NativeMethods.ShouldResizeControl(Me, oControl) Then
                Return oControl.Controls IsNot Nothing AndAlso _
                            oControl.Controls.Count > 0
            Else
                Return False
            End If

        End Function 'HasChildControls

#End Region

#Region " Public procedures "

        ''' <summary>
        ''' Convert a Double value to Integer.
        ''' </summary>
        ''' <param name="dValue"></param>
        <Category("NetResize"), _
            Description("Convert a Double value to Integer.")> _
        Public Function DblToInt( _
                    ByVal dValue As Double _
                ) As Integer

            ' Fix truncates toward zero, so 2.7 gives 2 and -2.7 gives -2. Values outside the
            ' Integer range throw OverflowException.
            Return CInt(Fix(dValue))

        End Function 'DblToInt()

        ''' <summary>
        ''' This function calls the function InvokePropertyMember in order to retrieve it value.
        ''' </summary>
        ''' <param name="oControl"></param>
        ''' <param name="sProperty"></param>
        Private Function GetNestedPropertyValue(ByVal oControl As Object, ByVal sProperty As String) As Object

            Dim aProperties() As String = New String() {}
            Dim iCount As Integer = -1
            Dim oResult As Object = Nothing
            Dim i As Integer = 0

            Try
                ' The path is split on dots, and every segment except the last is resolved to
                ' reach the object that owns the final member. For example, "A.B(0).C" reads A,
                ' then B(0), then C.
                aProperties = Split(sProperty, ".")
                iCount = aProperties.GetUpperBound(0)
                oResult = oControl

                If iCount > -1 Then
                    For i = 0 To iCount - 1
                        ' If a segment yields Nothing, every later call also returns Nothing, so a
                        ' broken path gives Nothing rather than an error.
                        oResult = InvokePropertyMember(oResult, aProperties(i))
                    Next
                End If

                Return InvokePropertyMember(oResult, aProperties(iCount))
            Finally
                If Not oResult Is Nothing Then
                    oResult = Nothing
                End If
            End Try

        End Function

        ''' <summary>
        ''' This function retrieve recolved properties and return it to caller function.
        ''' </summary>
        ''' <param name="oObject"></param>
        ''' <param name="sProperty"></param>
        Private Function InvokePropertyMember(ByVal oObject As Object, ByVal sProperty As String) As Object

            Dim oResult As Object = Nothing
            Dim aParameters() As Object = New Object() {}
            Dim aValues() As String = New String() {}
            Dim sPureProperty As String = ""
            Dim sTempValue As String = ""

            If Not oObject Is Nothing Then

                ' A Nothing object or an empty member name returns Nothing.
                If sProperty.Length > 0 Then

                    Dim iStartParam As Integer = sProperty.IndexOf("(")
                    Dim iEndParam As Integer = sProperty.IndexOf(")")

                    ' Does property accepts parameters ?
                    If iStartParam > -1 And iEndParam > -1 Then
                        ' Get accepted parameters.
                        aValues = Split(sProperty.Substring(iStartParam + 1, iEndParam - iStartParam - 1).Replace(" ", ""), ",")

                        Dim iCount As Integer = aValues.GetUpperBound(0)

                        aParameters = New Object(iCount) {}

                        For i As Integer = 0 To iCount
                            sTempValue = aValues(i)

                            ' A quoted argument is passed as a string without its quotes. Numeric
                            ' text is converted with CInt, so a decimal is rounded to an Integer.
                            ' Anything else is passed as raw text.
                            If sTempValue.StartsWith(Chr(34)) And sTempValue.EndsWith(Chr(34)) Then
                                aParameters(i) = sTempValue.Substring(1, sTempValue.Length - 2)
                            ElseIf sTempValue.Length > 0 Then
                                If IsNumeric(sTempValue) Then
                                    aParameters(i) = CInt(sTempValue)
                                Else
                                    aParameters(i) = sTempValue
                                End If
                            Else
                                aParameters(i) = sTempValue
                            End If
                        Next

                        sPureProperty = sProperty.Substring(0, iStartParam).Trim
                    Else
                        ' No parameters for Property.
                        sPureProperty = sProperty
                    End If ' End If iStartParam > -1 And iEndParam > -1 Then

                    ' For example, "Item(2)" becomes a Get of member "Item" with the single
                    ' Integer argument 2. Without parentheses the argument array is empty.
                    Return CallByName(oObject, sPureProperty, CallType.Get, aParameters)
                End If

            End If

            Return oResult

        End Function

        ''' <summary>
        ''' Returns TRUE if the font scale shortcut differs from its default (Ctrl+Shift+Z).
        ''' </summary>
        Protected Function ShouldSerializeFontScaleShortcutKeys() As Boolean

            ' The designer writes the shortcut only when it differs from Ctrl+Shift+Z.
            Return Not _fontScaleHotKey.Equals(Keys.Z Or Keys.Shift Or Keys.Control)

        End Function 'ShouldSerializeFontScaleShortcutKeys

        ''' <summary>
        ''' Add a control property to the list of properties updated during resize.
        ''' This can be used to specify properties other than standard "Font".
        ''' </summary>
        ''' <param name="oControl">Object containing the property specified.</param>
        ''' <param name="sPropertyName">Name of the property to update.</param>
        <Description("This method can be used to add automatic font resize of controls properties other than standard ""Font"" property.")> _
        Public Sub AddControlPropertyFont(ByVal oControl As Object, ByVal sPropertyName As String)

            Dim oFont As Font = Nothing
            Dim oProperty As ControlProperty = New ControlProperty
            Dim iCount As Integer = 0

            Try
                ' A property that is not a Font throws InvalidCastException, and a Nothing font
                ' throws on Size. Finally does not catch these, so they reach the caller.
                oFont = CType(GetNestedPropertyValue(oControl, sPropertyName), Font)
                oProperty.Target = oControl
                oProperty.PropertyName = sPropertyName
                ' The font size is stored as hundredths in an Integer, so 8.25 is stored as 825.
                oProperty.OriginalValue = CInt(oFont.Size * 100)
                ' The list must already be an array, possibly empty, because Length is read before
                ' it grows by one slot.
                iCount = _fontProperties.Length
                ReDim Preserve _fontProperties(iCount)
                _fontProperties(iCount) = oProperty
            Finally
                If Not oFont Is Nothing Then
                    oFont = Nothing
                End If
            End Try

        End Sub

        ''' <summary>
        ''' Add a control property to the list of properties updated during resize.
        ''' This can be used to resize vertically a control property other than standard "Height".
        ''' </summary>
        ''' <param name="oControl">Object containing the property specified.</param>
        ''' <param name="sPropertyName">Name of the property to update.</param>
        <Description("This method can be used to add automatic vertical resize of controls properties other than standard ""Height"" property.")> _
        Public Sub AddControlPropertyHeight(ByVal oControl As Object, ByVal sPropertyName As String)

            Dim oHeight As ControlProperty = New ControlProperty
            Dim iCount As Integer = 0

            oHeight.Target = oControl
            oHeight.PropertyName = sPropertyName
            ' The current value must convert to Integer, otherwise CInt throws. The entry goes to
            ' the height list.
            oHeight.OriginalValue = CInt(GetNestedPropertyValue(oControl, sPropertyName))
            iCount = _heightProperties.Length
            ReDim Preserve _heightProperties(iCount)
            _heightProperties(iCount) = oHeight

        End Sub

        ''' <summary>
        ''' Add a control property to the list of properties updated during resize.
        ''' This can be used to resize horizontally a control property other than standard "Width".
        ''' </summary>
        ''' <param name="oControl">Object containing the property specified</param>
        ''' <param name="sPropertyName">Name of the property to update.</param>
        <Description("This method can be used to add automatic horizontal resize of controls properties other than standard ""Width"" property.")> _
        Public Sub AddControlPropertyWidth(ByVal oControl As Object, ByVal sPropertyName As String)

            Dim oWidth As ControlProperty = New ControlProperty
            Dim iCount As Integer = 0

            oWidth.Target = oControl
            oWidth.PropertyName = sPropertyName
            ' The current value must convert to Integer. The entry goes to the width list.
            oWidth.OriginalValue = CInt(GetNestedPropertyValue(oControl, sPropertyName))
            iCount = _widthProperties.Length
            ReDim Preserve _widthProperties(iCount)
            _widthProperties(iCount) = oWidth

        End Sub

        ''' <summary>
        ''' Standard construct used to signal the beginning of the initialization phase.
        ''' </summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit

            _isInitialized = True

        End Sub 'BeginInit

        ''' <summary>
        ''' This method can be called for proportionally adapting the size of the form if in development
        ''' environment has been designed with a different resolution than the target computer at runtime
        ''' </summary>
        ''' <param name="OriginalResolutionWith"></param>
        ''' <param name="OriginalResolutionHeight"></param>
        <Description(
            "This method can be called for proportionally adapting the size of the form if in development environment " +
            "has been designed with a different resolution than the target computer at runtime")>
        Public Sub ChangeFormResolution(
                        ByVal OriginalResolutionWith As Integer,
                        ByVal OriginalResolutionHeight As Integer
                    )

            If m_ParentForm IsNot Nothing Then
                ' Get the resolution of the screen where form is placed.
                Dim oScreen As Screen = Screen.FromControl(m_ParentForm)
                ' Integer division scales the form by the ratio of the current screen bounds to
                ' the designed resolution. For example, 800 wide designed at 1280 on a 1920 screen
                ' gives 800 * 1920 \ 1280 = 1200. A zero original resolution throws
                ' DivideByZeroException.
                Dim iRapportX As Integer = (m_ParentForm.Width * oScreen.Bounds.Width) \ OriginalResolutionWith
                Dim iRapportY As Integer = (m_ParentForm.Height * oScreen.Bounds.Height) \ OriginalResolutionHeight

                m_ParentForm.Size = New Size(iRapportX, iRapportY)
            End If

        End Sub

        ''' <summary>
        ''' Track a control added to a container after the initialization.
        ''' </summary>
        ''' <param name="oControl"></param>
        Friend Sub ApplyToAddedControl( _
                        ByVal oControl As Control _
                   )

            ' Controls added later are picked up only after a snapshot exists and both
            ' initialization flags are set.
            If _hasSnapshot AndAlso _isInitialized Then

                If _isFormLoadDeferred Then
                    GetOrCreateSettings(oControl)

                    If HasChildControls(oControl) Then
                        ' Children of an added container are tracked as well, so nested controls
                        ' added at run time are also resized.
                        TrackControls(oControl.Controls)
                    End If
                End If
            End If

        End Sub 'ApplyToAddedControl

        ''' <summary>
        ''' Stop tracking a control removed from a container.
        ''' </summary>
        ''' <param name="oControl"></param>
        Friend Sub OnControlRemoved( _
                        ByVal oControl As Control _
                   )

            If _hasSnapshot Then

                ' Children are untracked before the control itself. The control is also dropped
                ' from the pending list so a later pass does not touch it.
                If HasChildControls(oControl) Then
                    UntrackControls(oControl.Controls)
                End If

                UntrackControl(oControl)

                If Not _pendingControls Is Nothing Then
                    If _pendingControls.Contains( _
                                        oControl) Then

                        _pendingControls.Remove(oControl)
                    End If
                End If

            End If

        End Sub 'OnControlRemoved

        ''' <summary>
        ''' Track every control of a collection, with its children.
        ''' </summary>
        Private Sub TrackControls( _
                        ByVal oControls As Control.ControlCollection _
                   )

            For Each oControl As Control In oControls
                ApplyToAddedControl(oControl)
            Next 'oControl

        End Sub 'TrackControls

        ''' <summary>
        ''' Stop tracking every control of a collection, with its children.
        ''' </summary>
        Private Sub UntrackControls( _
                        ByVal oControls As Control.ControlCollection _
                   )

            For Each oControl As Control In oControls
                OnControlRemoved(oControl)
            Next 'oControl

        End Sub 'UntrackControls

        ''' <summary>
        ''' Stop tracking a control and forget its settings.
        ''' </summary>
        Private Sub UntrackControl( _
                        ByVal oControl As Control _
                   )

            Dim cControlInfo As ControlResizeInfo = FindSettings(oControl)

            If Not cControlInfo Is Nothing Then
                cControlInfo.Untrack()
                _controlInfos.Remove(oControl)
            End If

        End Sub 'UntrackControl

        ''' <summary>
        ''' Without bUntrack, the current layout of every known control becomes its original one.
        ''' With bUntrack, every control is untracked and its settings are dropped. bReleaseFonts
        ''' first gives each control a font of its own, so the cached fonts can be disposed.
        ''' </summary>
        Private Sub ResetTrackers( _
                        ByVal bUntrack As Boolean, _
                        ByVal bReleaseFonts As Boolean _
                   )

            For Each cControlInfo As ControlResizeInfo In _controlInfos.Values
                With cControlInfo.OriginalControl
                    If bReleaseFonts Then
                        .Font = New Font(.Font, .Font.Style)
                    End If
                End With

                If bUntrack Then
                    cControlInfo.Untrack()
                Else
                    cControlInfo.TakeSnapshot()
                End If
            Next 'cControlInfo

            If bUntrack Then
                _controlInfos.Clear()
            End If

        End Sub 'ResetTrackers

        ''' <summary>
        ''' Standard construct used to signal the end of the initialization phase.
        ''' </summary>
        Public Sub EndInit() Implements ISupportInitialize.EndInit

            ' The deferred flag is set before the parent form is prepared and the first resize
            ' runs, so controls added from now on are tracked.
            _isFormLoadDeferred = True
            ' The parent form must be prepared before the first resize, which works on that form.
            PrepareParentForm(True, False)
            PerformResize(False)

        End Sub 'EndInit

        ''' <summary>
        ''' The application name the parent form's settings are kept under: the file name of the
        ''' form's assembly, without its extension.
        ''' </summary>
        Private Function GetSettingsAppName() As String

            Return Path.GetFileNameWithoutExtension(Assembly.GetAssembly(m_ParentForm.GetType()).Location)

        End Function 'GetSettingsAppName

        ''' <summary>
        ''' Load the font scale saved for the parent form.
        ''' </summary>
        Private Sub LoadSettings()

            If _fontScaleSaveRestore Then

                If Not (m_ParentForm Is Nothing) Then
                    Dim sAppName As String = GetSettingsAppName()
                    Dim sFormName As String = m_ParentForm.Name

                    ' Settings are skipped when the assembly has no file location or the form has
                    ' no name, because neither could form a key.
                    If sAppName.Length > 0 Then
                        If sFormName.Length > 0 Then
                            ' The saved scale is read from the Visual Basic application settings,
                            ' keyed by the file name of the form's assembly and the form name,
                            ' with "100" as the default. Val returns 0 for text that does not
                            ' start with a number.
                            FontScalePercent = CInt(Val(GetSetting( _
                                                                sAppName, _
                                                                sFormName, _
                                                                "FontsScale", _
                                                                "100")))
                        End If
                    End If
                End If
            End If
        End Sub 'LoadSettings

        ''' <summary>
        ''' Save the font scale of the parent form.
        ''' </summary>
        Private Sub SaveSettings()

            If _fontScaleSaveRestore Then

                If Not (m_ParentForm Is Nothing) Then
                    Dim sAppName As String = GetSettingsAppName()
                    Dim sFormName As String = m_ParentForm.Name

                    If sAppName.Length > 0 Then
                        If sFormName.Length > 0 Then
                            ' This writes to the same key that LoadSettings reads, so the value is
                            ' restored the next time the form is loaded.
                            SaveSetting( _
                                    sAppName, _
                                    sFormName, _
                                    "FontsScale", _
                                    _fontScalePercent.ToString)
                        End If
                    End If
                End If
            End If
        End Sub 'SaveSettings

        ''' <summary>
        ''' Restore the layout that SaveLayout stored for the parent form: its position, size and
        ''' window state, or only its size with RestoreSizeOnly.
        ''' </summary>
        Private Sub LoadLayout()

            Dim sAppName As String = GetSettingsAppName()
            Dim sFormName As String = m_ParentForm.Name

            If sAppName.Length > 0 AndAlso sFormName.Length > 0 Then
                Dim iWidth As Integer = CInt(Val(GetSetting(sAppName, sFormName, "Width", "0")))
                Dim iHeight As Integer = CInt(Val(GetSetting(sAppName, sFormName, "Height", "0")))

                ' Nothing was stored yet while the size is zero.
                If iWidth > 0 AndAlso iHeight > 0 Then
                    If _restoreSizeOnly Then
                        m_ParentForm.Size = New Size(iWidth, iHeight)
                    Else
                        m_ParentForm.Bounds = New Rectangle( _
                                                    CInt(Val(GetSetting(sAppName, sFormName, "Left", "0"))), _
                                                    CInt(Val(GetSetting(sAppName, sFormName, "Top", "0"))), _
                                                    iWidth, _
                                                    iHeight)
                        m_ParentForm.WindowState = CType(CInt(Val(GetSetting(sAppName, sFormName, "WindowState", "0"))), FormWindowState)
                    End If
                End If
            End If

        End Sub 'LoadLayout

        ''' <summary>
        ''' Save the position, size and window state of the parent form, under the same keys as
        ''' SaveSettings. A maximized or minimized form stores its restore bounds.
        ''' </summary>
        Private Sub SaveLayout()

            Dim sAppName As String = GetSettingsAppName()
            Dim sFormName As String = m_ParentForm.Name

            If sAppName.Length > 0 AndAlso sFormName.Length > 0 Then
                Dim rBounds As Rectangle = If(m_ParentForm.WindowState = FormWindowState.Normal, m_ParentForm.Bounds, m_ParentForm.RestoreBounds)

                SaveSetting(sAppName, sFormName, "Left", rBounds.Left.ToString)
                SaveSetting(sAppName, sFormName, "Top", rBounds.Top.ToString)
                SaveSetting(sAppName, sFormName, "Width", rBounds.Width.ToString)
                SaveSetting(sAppName, sFormName, "Height", rBounds.Height.ToString)
                SaveSetting(sAppName, sFormName, "WindowState", CInt(m_ParentForm.WindowState).ToString)
            End If

        End Sub 'SaveLayout

        ''' <summary>
        ''' Display the Font Scale dialog.
        ''' </summary>
        <Category("NetResize"), _
        Description("Display the Font Scale Adjust dialog.")> _
        Public Sub FontScaleShowDialog()

            If Not m_ParentForm Is Nothing Then
                Using dFontScale As New FontScaleDialog
                    If _dialogTransparent Then
                        ' A transparent dialog is shown at 90 percent opacity.
                        dFontScale.Opacity = 0.9
                    End If
                    ' The component is handed over before the dialog opens so that the dialog can
                    ' act on it. Using disposes the dialog when it closes, and its result is not
                    ' used.
                    dFontScale.ResizeComponent = Me
                    dFontScale.ShowDialog(m_ParentForm)
                End Using
            End If

        End Sub 'FontScaleShowDialog

        ''' <summary>
        ''' Display the About box.
        ''' </summary>
        <Category("NetResize"), _
        Description("Display the About box.")> _
        Public Sub AboutShowDialog()

            ' The box is shown over the parent form when there is one.
            Using dAbout As New AboutForm
                dAbout.ShowDialog(m_ParentForm)
            End Using

        End Sub 'AboutShowDialog

        <Description("Center the attached Form over the Desktop or MDI Parent")> _
        Public Sub FormCenter()

            If Not m_ParentForm Is Nothing Then

                ' A minimized form is left where it is.
                If m_ParentForm.WindowState <> FormWindowState.Minimized Then

                    Dim pNewLocation As Point = New Point()

                    If m_ParentForm.IsMdiChild Then
                        ' An MDI child is centred on the outer size of its parent.
                        pNewLocation.Y = CInt((m_ParentForm.MdiParent.Height / 2.0F) - (m_ParentForm.Height / 2.0F))
                        pNewLocation.X = CInt((m_ParentForm.MdiParent.Width / 2.0F) - (m_ParentForm.Width / 2.0F))
                    Else
                        Dim oScreen As Screen = Screen.FromControl(m_ParentForm)
                        Dim rWorkingArea As Rectangle = New Rectangle()

                        If Not oScreen Is Nothing Then
                            rWorkingArea = oScreen.WorkingArea
                        Else
                            rWorkingArea = Screen.PrimaryScreen.WorkingArea
                        End If

                        ' Other forms are centred in the working area of their screen, with the
                        ' area's offset added. For example, a 0,0,1920x1040 area and an 800x600
                        ' form give X = 560, Y = 220.
                        pNewLocation.Y = rWorkingArea.Y + CInt((rWorkingArea.Height / 2.0F) - (m_ParentForm.Height / 2.0F))
                        pNewLocation.X = rWorkingArea.X + CInt((rWorkingArea.Width / 2.0F) - (m_ParentForm.Width / 2.0F))
                    End If

                    m_ParentForm.Location = pNewLocation
                End If

            End If

        End Sub 'FormCenter()

#End Region

    End Class 'NetResize

End Namespace 'Brarevia.NetResize
