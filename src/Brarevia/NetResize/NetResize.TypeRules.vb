' Holds the NetResize component's designer properties and its table of per-type resize rules.
' RegisterDefaultSettings fills the table through SetControlSettings, using keys taken from the
' string table. The Is...Resizable queries read it through FindControlSettings, which tries the
' exact name first and then shorter dotted prefixes with a suffix added. They answer True when no
' rule matches. The ResizeFont and ResizeMode setters react to changes using the parent form state
' kept elsewhere in the class, and the Site override connects the designer's root container as
' ParentControl.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports [Shared]

Namespace Brarevia.NetResize

    Partial Public Class NetResize
        Inherits Component

#Region "Designer props"

        ''' <summary>
        ''' Turns font scaling on or off. Setting the value it already holds does nothing. At run
        ''' time a change re-applies the layout at once, but only when a parent form is attached and
        ''' a snapshot has already been taken; otherwise the new value is simply used on the next
        ''' resize.
        ''' </summary>
        <Description("Gets/Sets if font resize  of the controls is enabled")>
        <Category("NetResize")>
        <DefaultValue(True)>
        Public Property ResizeFont As Boolean
            Get
                Return _resizeFontEnabled
            End Get
            Set(value As Boolean)
                ' Skipping unchanged values avoids a needless Refresh when the designer or code
                ' assigns the same value again.
                If _resizeFontEnabled <> value Then
                    _resizeFontEnabled = value
                    If Not DesignMode Then
                        ' A refresh before any snapshot exists would have no original sizes to
                        ' scale from, so it is deferred until a snapshot has been taken.
                        If m_ParentForm IsNot Nothing AndAlso _hasSnapshot Then
                            Me.Refresh()
                        End If
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Selects the resize strategy. Unlike ResizeFont, this setter checks neither for an
        ''' unchanged value nor for DesignMode.
        ''' </summary>
        <Description("Gets/Sets resizing method used by component. Default is Advanced mode.")>
        <Category("NetResize")>
        <DefaultValue(GetType(ResizeModeEnum), "rmExtended")>
        Public Property ResizeMode As ResizeModeEnum
            Get
                Return _resizeMode
            End Get
            Set(value As ResizeModeEnum)
                _resizeMode = value
                ' Any mode other than rmExtended rescans the parent form's controls right away.
                ' Switching to rmExtended does no scan here.
                If _resizeMode <> ResizeModeEnum.rmExtended Then ScanControls(m_ParentForm)
            End Set
        End Property

        ''' <summary>
        ''' When the designer sites the component, the designer's root component becomes
        ''' ParentControl, so a component dropped on a form attaches to that form automatically.
        ''' </summary>
        <Browsable(False)>
        <DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
        <Description("Gets/Ses the ISite of the Component. This property is for internal use only. Don't use this property.")>
        Public Overrides Property Site As System.ComponentModel.ISite
            Get
                Return MyBase.Site
            End Get
            Set(value As System.ComponentModel.ISite)
                ' The base Site is stored first so that the rest of the component sees the new
                ' site before ParentControl changes.
                MyBase.Site = value
                If value IsNot Nothing Then
                    ' TryCast gives Nothing when the site offers no IDesignerHost service, so the
                    ' root lookup is skipped instead of throwing.
                    Dim designer As IDesignerHost = TryCast(value.GetService(GetType(IDesignerHost)), IDesignerHost)
                    If designer IsNot Nothing Then
                        Dim c As IComponent = designer.RootComponent
                        ' If the root is not a ContainerControl, ParentControl is left as it was.
                        If TypeOf c Is ContainerControl Then
                            Try
                                ' Any exception raised while attaching leaves the component
                                ' detached rather than half attached.
                                Me.ParentControl = DirectCast(c, ContainerControl)
                            Catch
                                Me.ParentControl = Nothing
                            End Try

                        End If
                    End If
                Else
                    ' Removing the site also detaches the component from its parent control.
                    Me.ParentControl = Nothing
                End If
            End Set

        End Property
#End Region

        ''' <summary>
        ''' Seeds the rule table. Each call passes a key and four flags in the order font, children,
        ''' size, location. Most keys allow font and children scaling and vary only in size and
        ''' location, while a few turn font or children scaling off. Because SetControlSettings
        ''' overwrites existing keys, a repeated key keeps the flags of its last call, and calling
        ''' this method again resets any rules changed since.
        ''' </summary>
        Private Sub RegisterDefaultSettings()

            SetControlSettings(StringResources.GetString(1824), True, True, False, True)
            SetControlSettings(StringResources.GetString(1875), True, True, False, True)
            SetControlSettings(StringResources.GetString(1936), True, True, False, True)
            SetControlSettings(StringResources.GetString(2003), True, True, False, True)
            SetControlSettings(StringResources.GetString(2072), True, True, False, True)
            SetControlSettings(StringResources.GetString(2139), True, True, True, False)
            SetControlSettings(StringResources.GetString(2200), True, True, True, False)
            SetControlSettings(StringResources.GetString(2261), True, True, True, False)
            SetControlSettings(StringResources.GetString(2318), True, True, True, False)
            SetControlSettings(StringResources.GetString(2383), True, True, True, False)
            SetControlSettings(StringResources.GetString(2444), True, True, True, False)
            SetControlSettings(StringResources.GetString(2519), True, True, False, False)
            SetControlSettings(StringResources.GetString(2626), True, True, True, False)
            SetControlSettings(StringResources.GetString(2691), True, True, True, False)
            SetControlSettings(StringResources.GetString(2748), True, True, True, False)
            SetControlSettings(StringResources.GetString(2835), True, True, False, True)
            SetControlSettings(StringResources.GetString(2852), True, True, False, False)
            ' This is one of the few rules that turns off font and children scaling but still
            ' allows size and location to change.
            SetControlSettings(StringResources.GetString(2899), False, False, True, True)
            SetControlSettings(StringResources.GetString(2960), True, True, False, False)
            SetControlSettings(StringResources.GetString(3023), True, True, False, False)
            SetControlSettings(StringResources.GetString(3100), True, True, False, False)
            SetControlSettings(StringResources.GetString(3173), False, False, True, True)
            SetControlSettings(StringResources.GetString(3260), False, False, True, True)
            SetControlSettings(StringResources.GetString(3347), True, True, False, False)
            SetControlSettings(StringResources.GetString(3390), True, True, False, False)
            SetControlSettings(StringResources.GetString(3437), True, True, False, False)
            SetControlSettings(StringResources.GetString(3484), True, True, False, True)
            SetControlSettings(StringResources.GetString(3559), True, True, False, False)
            SetControlSettings(StringResources.GetString(3622), True, True, False, True)
            SetControlSettings(StringResources.GetString(3689), True, True, False, True)
            SetControlSettings(StringResources.GetString(3752), True, True, False, True)
            SetControlSettings(StringResources.GetString(3831), True, True, False, True)
            SetControlSettings(StringResources.GetString(3900), True, True, False, True)
            SetControlSettings(StringResources.GetString(3985), True, True, False, True)
            SetControlSettings(StringResources.GetString(4050), True, True, False, True)
            SetControlSettings(StringResources.GetString(4139), True, True, False, True)
            SetControlSettings(StringResources.GetString(4204), True, True, False, True)
            SetControlSettings(StringResources.GetString(4277), True, True, False, True)
            SetControlSettings(StringResources.GetString(4340), True, True, False, True)
            SetControlSettings(StringResources.GetString(4411), True, True, False, True)
            SetControlSettings(StringResources.GetString(4490), True, True, False, True)
            SetControlSettings(StringResources.GetString(4563), True, True, False, True)
            SetControlSettings(StringResources.GetString(4632), True, True, False, True)
            SetControlSettings(StringResources.GetString(4695), True, True, False, True)
            SetControlSettings(StringResources.GetString(4770), True, True, False, True)
            SetControlSettings(StringResources.GetString(4843), True, True, False, True)
            SetControlSettings(StringResources.GetString(4906), True, True, False, True)
            SetControlSettings(StringResources.GetString(4981), True, True, False, True)
            SetControlSettings(StringResources.GetString(5072), True, True, False, False)
            SetControlSettings(StringResources.GetString(5139), True, True, False, True)
            SetControlSettings(StringResources.GetString(5212), True, True, False, True)
            SetControlSettings(StringResources.GetString(5293), True, True, False, False)
            SetControlSettings(StringResources.GetString(5358), True, True, False, True)
            SetControlSettings(StringResources.GetString(5443), True, True, False, False)
            SetControlSettings(StringResources.GetString(5530), True, True, False, True)
            SetControlSettings(StringResources.GetString(5601), True, True, False, True)
            SetControlSettings(StringResources.GetString(5676), True, True, False, True)
            SetControlSettings(StringResources.GetString(5743), True, True, False, True)
            SetControlSettings(StringResources.GetString(5840), True, True, False, False)
            SetControlSettings(StringResources.GetString(5903), True, True, False, False)
            SetControlSettings(StringResources.GetString(5970), True, True, False, True)
            SetControlSettings(StringResources.GetString(6031), True, True, False, True)
            SetControlSettings(StringResources.GetString(6110), True, True, False, False)
            SetControlSettings(StringResources.GetString(6175), True, True, False, False)
            SetControlSettings(StringResources.GetString(6244), True, True, False, True)
            SetControlSettings(StringResources.GetString(6313), True, True, False, True)
            SetControlSettings(StringResources.GetString(6396), True, True, False, True)
            SetControlSettings(StringResources.GetString(6463), True, True, False, True)
            SetControlSettings(StringResources.GetString(6534), True, True, False, True)
            SetControlSettings(StringResources.GetString(6613), True, True, False, True)
            SetControlSettings(StringResources.GetString(6686), True, True, False, True)
            SetControlSettings(StringResources.GetString(6749), True, True, False, True)
            SetControlSettings(StringResources.GetString(6812), True, True, False, True)
            SetControlSettings(StringResources.GetString(6875), True, True, False, True)
            SetControlSettings(StringResources.GetString(6946), True, True, False, True)
            SetControlSettings(StringResources.GetString(7023), True, True, False, True)
            SetControlSettings(StringResources.GetString(7102), True, True, False, True)
            SetControlSettings(StringResources.GetString(7185), True, True, False, False)
            SetControlSettings(StringResources.GetString(7252), True, True, False, True)
            SetControlSettings(StringResources.GetString(7337), True, True, False, True)
            SetControlSettings(StringResources.GetString(7396), True, True, False, False)
            SetControlSettings(StringResources.GetString(7437), True, True, False, False)
            SetControlSettings(StringResources.GetString(7490), True, True, False, False)
            SetControlSettings(StringResources.GetString(7541), True, True, False, False)
            SetControlSettings(StringResources.GetString(7598), True, True, False, False)
            SetControlSettings(StringResources.GetString(7651), True, True, False, False)
            SetControlSettings(StringResources.GetString(7702), True, True, False, False)
            SetControlSettings(StringResources.GetString(7761), True, True, False, False)
            SetControlSettings(StringResources.GetString(7812), True, True, False, True)
            SetControlSettings(StringResources.GetString(7879), True, True, False, False)
            SetControlSettings(StringResources.GetString(7986), True, True, False, True)
            SetControlSettings(StringResources.GetString(8069), True, True, False, True)
            SetControlSettings(StringResources.GetString(8158), True, True, False, True)
            ' Only font scaling is off for this key. Children and location stay enabled and size
            ' does not.
            SetControlSettings(StringResources.GetString(8223), False, True, False, True)
            SetControlSettings(StringResources.GetString(8304), True, True, False, False)
            SetControlSettings(StringResources.GetString(8375), True, True, False, False)
            SetControlSettings(StringResources.GetString(8450), True, True, False, False)
            SetControlSettings(StringResources.GetString(8505), True, True, False, False)
            SetControlSettings(StringResources.GetString(8588), True, True, False, False)
            SetControlSettings(StringResources.GetString(8653), True, True, False, False)
            SetControlSettings(StringResources.GetString(8724), True, True, False, True)
            SetControlSettings(StringResources.GetString(8805), True, True, False, False)
            SetControlSettings(StringResources.GetString(8868), True, True, False, True)
            SetControlSettings(StringResources.GetString(8937), True, True, False, False)
            SetControlSettings(StringResources.GetString(9006), True, True, False, True)
            SetControlSettings(StringResources.GetString(9081), True, True, False, True)
            SetControlSettings(StringResources.GetString(9158), True, True, False, False)
            SetControlSettings(StringResources.GetString(9229), True, True, False, False)
            SetControlSettings(StringResources.GetString(9302), True, True, False, False)
            ' The last rule turns off font scaling and allows children, size and location.
            SetControlSettings(StringResources.GetString(9375), False, True, True, True)

        End Sub

        ''' <summary>
        ''' Returns the CanResizeFont flag of the closest matching rule. When no rule matches, it
        ''' returns True, so an unlisted control type has its font scaled.
        ''' </summary>
        Friend Function IsFontResizable(ctrlName As String) As Boolean
            Dim sRule As ControlResizeState = Me.FindControlSettings(ctrlName)
            If sRule IsNot Nothing Then
                Return sRule.CanResizeFont
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' Same lookup as IsFontResizable, but for whether the control's children are processed. An
        ''' unmatched name returns True.
        ''' </summary>
        Friend Function IsChildrenResizable(ctrlName As String) As Boolean
            Dim sRule As ControlResizeState = Me.FindControlSettings(ctrlName)
            If sRule IsNot Nothing Then
                Return sRule.CanResizeChildren
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' Same lookup, but for whether the control's position is scaled. An unmatched name returns
        ''' True.
        ''' </summary>
        Friend Function IsLocationResizable(ctrlName As String) As Boolean
            Dim sRule As ControlResizeState = Me.FindControlSettings(ctrlName)
            If sRule IsNot Nothing Then
                Return sRule.CanResizeLocation
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' Same lookup, but for whether the control's size is scaled. An unmatched name returns
        ''' True.
        ''' </summary>
        Friend Function IsSizeResizable(ctrlName As String) As Boolean
            Dim sRule As ControlResizeState = Me.FindControlSettings(ctrlName)
            If sRule IsNot Nothing Then
                Return sRule.CanResizeSize
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' Finds a rule by exact key first. If there is none, it strips the last dotted segment
        ''' again and again and checks the shortened name with a fixed suffix from the string table
        ''' appended. For example, "A.B.C" checks "A.B.C", then "A.B" plus the suffix, then "A" plus
        ''' the suffix. The more specific rule therefore wins, and Nothing is returned when no level
        ''' matches.
        ''' </summary>
        Friend Function FindControlSettings(ctrlName As String) As ControlResizeState
            If _controlSettings.ContainsKey(ctrlName) Then Return _controlSettings(ctrlName)
            ' The loop stops once no dot remains. A name without dots therefore gets only the
            ' exact-key check.
            While ctrlName.LastIndexOf("."c) <> -1
                ctrlName = ctrlName.Substring(0, ctrlName.LastIndexOf("."c))
                Dim key As String = ctrlName & StringResources.GetString(9486)
                If _controlSettings.ContainsKey(key) Then Return _controlSettings(key)
            End While
            Return Nothing
        End Function

        ''' <summary>
        ''' Adds a rule, or updates an existing one in place. Updating the same object means that
        ''' any caller already holding it from FindControlSettings sees the new flags.
        ''' </summary>
        Private Sub SetControlSettings(ctrlName As String, fontEnabled As Boolean, childrenEnabled As Boolean, sizeEnabled As Boolean, locationEnabled As Boolean)
            If _controlSettings.ContainsKey(ctrlName) Then
                Dim scontrol As ControlResizeState = _controlSettings(ctrlName)
                scontrol.CanResizeFont = fontEnabled
                scontrol.CanResizeChildren = childrenEnabled
                scontrol.CanResizeSize = sizeEnabled
                scontrol.CanResizeLocation = locationEnabled
            Else
                _controlSettings.Add(ctrlName, New ControlResizeState(fontEnabled, childrenEnabled, sizeEnabled, locationEnabled))
            End If
        End Sub

        ''' <summary>
        ''' Gives a tab page the size of its TabControl's selected page, so that unselected pages
        ''' are laid out at the same size as the visible one. For example, if the selected page is
        ''' 400x300 and this page is 200x100, this page becomes 400x300.
        ''' </summary>
        Friend Sub SyncTabPageSize(tab As TabPage)
            ' A page not yet added to a tab control is left untouched.
            If tab.Parent IsNot Nothing Then
                ' DirectCast requires the parent to be a TabControl; any other parent type throws
                ' InvalidCastException.
                Dim ptabMain As TabControl = DirectCast(tab.Parent, TabControl)
                Dim referenceTab As TabPage = ptabMain.SelectedTab
                ' Nothing is done when no page is selected, or when this page is itself the
                ' selected one, since there would be nothing to copy from.
                If referenceTab IsNot Nothing AndAlso referenceTab IsNot tab Then

                    ' The size is assigned only when it differs, so an unchanged size does not
                    ' cause a needless relayout of the page.
                    If Not referenceTab.Size.Equals(tab.Size) Then
                        tab.Size = New Size(referenceTab.Width, referenceTab.Height)
                    End If

                End If
            End If
        End Sub

    End Class
End Namespace
