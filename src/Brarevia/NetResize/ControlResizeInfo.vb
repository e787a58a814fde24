Imports [Shared]

Namespace Brarevia.NetResize

    ''' <summary>
    ''' The original layout of one control and its extender settings. It also tracks the control
    ''' for the component: children added or removed, the focus it gets, and sizes changed from
    ''' outside the component.
    ''' </summary>
    Friend Class ControlResizeInfo

        Private ReadOnly _owner As NetResize
        Private _trackingSuspended As Integer = 0
        Private ReadOnly _childSnapshots As New Dictionary(Of Control, BoundsSnapshot)

        Public ReadOnly OriginalControl As Control
        Public ResizeLocation As Boolean
        Public ResizeSize As Boolean
        Public ResizeFont As Boolean
        Public ResizeChildren As Boolean
        Public ResizeTextBoxMultiline As Boolean = False

        ''' <summary>
        ''' The original bounds, relative to the parent's client area.
        ''' </summary>
        Public Left As Integer
        Public Top As Integer
        Public Width As Integer
        Public Height As Integer
        ''' <summary>
        ''' The size after the last resize pass or the last change made from outside the component.
        ''' </summary>
        Public LastSize As Size
        ''' <summary>
        ''' The original inner area of the control, the reference for the ratios of its children.
        ''' </summary>
        Public OriginalParentRectangle As Rectangle
        ''' <summary>
        ''' The original font sizes. Zero turns font scaling off.
        ''' </summary>
        Public OriginalFontSize As Single
        Public DgvDefaultCellsFontSize As Single
        Public DgvColumnHeadersDefaultCellsFontSize As Single
        Public DgvRowHeadersDefaultCellsFontSize As Single
        Public TabControlItemSize As Point
        Public TabControlMinSize As Size
        ''' <summary>
        ''' The control was docked when its layout was recorded, so it has no bounds of its own to
        ''' scale.
        ''' </summary>
        Public AlwaysDocked As Boolean
        ''' <summary>
        ''' The control has children that the component does not track one by one; they are placed
        ''' from the snapshots taken with the control's layout.
        ''' </summary>
        Public IsContainer As Boolean

        Public Sub New(ByVal owner As NetResize, ByVal oControl As Control)
            _owner = owner
            OriginalControl = oControl
            Dim sTypeName As String = oControl.GetType().FullName
            ResizeLocation = owner.IsLocationResizable(sTypeName)
            ResizeSize = owner.IsSizeResizable(sTypeName)
            ResizeFont = owner.IsFontResizable(sTypeName)
            ResizeChildren = owner.IsChildrenResizable(sTypeName)
            TakeSnapshot()
            AddHandler oControl.ControlAdded, AddressOf OnChildAdded
            AddHandler oControl.ControlRemoved, AddressOf OnChildRemoved
            AddHandler oControl.GotFocus, AddressOf OnGotFocus
            AddHandler oControl.SizeChanged, AddressOf OnSizeChanged
        End Sub

        ''' <summary>
        ''' Records the control's current layout as its original one.
        ''' </summary>
        Friend Sub TakeSnapshot()
            With OriginalControl
                Left = .Left
                Top = .Top
                Width = .Width
                Height = .Height
                LastSize = .Size
                OriginalParentRectangle = _owner.GetClientArea(OriginalControl, .ClientRectangle, False)
                OriginalFontSize = FontSize(.Font)
                AlwaysDocked = (.Dock <> DockStyle.None)
                IsContainer = .HasChildren AndAlso Not NativeMethods.ShouldResizeControl(_owner, OriginalControl)
            End With

            If TypeOf OriginalControl Is DataGridView Then
                Dim oGrid As DataGridView = DirectCast(OriginalControl, DataGridView)
                DgvDefaultCellsFontSize = FontSize(oGrid.DefaultCellStyle.Font)
                DgvColumnHeadersDefaultCellsFontSize = FontSize(oGrid.ColumnHeadersDefaultCellStyle.Font)
                DgvRowHeadersDefaultCellsFontSize = FontSize(oGrid.RowHeadersDefaultCellStyle.Font)
            ElseIf TypeOf OriginalControl Is TabControl Then
                TabControlMinSize = DirectCast(OriginalControl, TabControl).ItemSize
                TabControlItemSize = New Point(TabControlMinSize.Width, TabControlMinSize.Height)
            End If

            _childSnapshots.Clear()
            For Each oChild As Control In OriginalControl.Controls
                _childSnapshots(oChild) = New BoundsSnapshot(oChild)
            Next
        End Sub

        Private Shared Function FontSize(ByVal oFont As Font) As Single
            Return If(oFont Is Nothing, 0.0F, oFont.Size)
        End Function

        ''' <summary>
        ''' Returns the recorded bounds of a child, or Nothing for a child added later.
        ''' </summary>
        Friend Function GetChildSnapshot(ByVal oChild As Control) As BoundsSnapshot
            Dim oSnapshot As BoundsSnapshot = Nothing
            _childSnapshots.TryGetValue(oChild, oSnapshot)
            Return oSnapshot
        End Function

        ''' <summary>
        ''' Brackets the component's own changes of the control, so they are not taken for changes
        ''' made from outside. Calls nest.
        ''' </summary>
        Friend Sub SuspendTracking()
            _trackingSuspended += 1
        End Sub

        Friend Sub ResumeTracking()
            _trackingSuspended -= 1
        End Sub

        ''' <summary>
        ''' A single-line TextBox keeps the height of one line of its font. When multiline text is
        ''' allowed, the box becomes multiline and takes its height scaled like the form's.
        ''' </summary>
        Friend Sub CheckMultilineResize()
            Dim oTextBox As TextBox = DirectCast(OriginalControl, TextBox)
            If ResizeTextBoxMultiline AndAlso ResizeSize AndAlso Not oTextBox.Multiline Then
                SuspendTracking()
                oTextBox.Multiline = True
                oTextBox.Height = _owner.DblToInt(Height * _owner.CurrentRatioHeight)
                ResumeTracking()
            End If
        End Sub

        ''' <summary>
        ''' Stops tracking the control.
        ''' </summary>
        Friend Sub Untrack()
            RemoveHandler OriginalControl.ControlAdded, AddressOf OnChildAdded
            RemoveHandler OriginalControl.ControlRemoved, AddressOf OnChildRemoved
            RemoveHandler OriginalControl.GotFocus, AddressOf OnGotFocus
            RemoveHandler OriginalControl.SizeChanged, AddressOf OnSizeChanged
        End Sub

        Private Sub OnChildAdded(ByVal sender As Object, ByVal e As ControlEventArgs)
            _owner.ApplyToAddedControl(e.Control)
        End Sub

        Private Sub OnChildRemoved(ByVal sender As Object, ByVal e As ControlEventArgs)
            _owner.OnControlRemoved(e.Control)
        End Sub

        Private Sub OnGotFocus(ByVal sender As Object, ByVal e As EventArgs)
            _owner.RaiseControlChangedFocus(OriginalControl)
        End Sub

        ''' <summary>
        ''' A size changed from outside the component becomes the base of the next relative change
        ''' (see the ListView columns in ResizeChildControls).
        ''' </summary>
        Private Sub OnSizeChanged(ByVal sender As Object, ByVal e As EventArgs)
            If _trackingSuspended = 0 Then
                LastSize = OriginalControl.Size
            End If
        End Sub

    End Class

End Namespace
