''' <summary>
''' The controls that the resize treats on their own, extra properties, and controls that come and
''' go or take the focus at run time.
''' </summary>
Public Class ControlKindsTests

    ''' <summary>
    ''' Turns on the grid and list options, builds one of each control the resize treats on its own,
    ''' then grows the 400x300 client to 600x450, a ratio of 1.5 both ways, so each expected value
    ''' is its design value times 1.5. A last shrink to 200x150 checks the grid column's minimum
    ''' width.
    ''' </summary>
    <Fact>
    Public Sub GridsListsStripsTabsAndLabelsFollowTheForm()
        Dim oGrid As DataGridView = Nothing, oList As ListView = Nothing, oStrip As ToolStrip = Nothing
        ' Created outside the setup lambda with a 10-point font so the item's font can be read
        ' after the resize; 10 times 1.5 gives the asserted 15.
        Dim oItem As New ToolStripButton("Item") With {.Font = New Font(FontFamily.GenericSansSerif, 10)}
        Dim oTabs As TabControl = Nothing, oLabel As Label = Nothing
        Dim oResizer As NetResize = ShowHosted(
            Sub(f, r)
                r.DataGridViewAutoResize = True
                r.DataGridViewAutoResizeColsClientWidth = True
                r.ListViewAutoResize = True
                ' With no automatic column sizing, the asserts expect the list's column widths
                ' simply multiplied: 60 becomes 90 and 80 becomes 120.
                r.ListViewAutoResizeCols = ColumnHeaderAutoResizeStyle.None
                oGrid = AddControl(Of DataGridView)(f, 10, 10, 180, 100)
                oGrid.DefaultCellStyle.Font = New Font(FontFamily.GenericSansSerif, 10)
                oGrid.Columns.Add("A", "A")
                oGrid.Columns.Add("B", "B")
                oList = AddControl(Of ListView)(f, 200, 10, 180, 100)
                oList.View = View.Details
                oList.Columns.Add("A", 60)
                oList.Columns.Add("B", 80)
                oStrip = AddControl(Of ToolStrip)(f, 10, 120, 180, 25)
                ' A ToolStrip docks to the top by default; undocking it keeps it at the bounds
                ' given here.
                oStrip.Dock = DockStyle.None
                oStrip.Items.Add(oItem)
                oTabs = AddControl(Of TabControl)(f, 200, 120, 180, 100)
                ' Fixed size mode makes the tabs use ItemSize, so 60x20 is expected to become
                ' 90x30.
                oTabs.SizeMode = TabSizeMode.Fixed
                oTabs.ItemSize = New Size(60, 20)
                oTabs.TabPages.Add("Page")
                oLabel = AddControl(Of Label)(f, 10, 250, 100, 20)
            End Sub)
        Using oForm As Form = oResizer.ParentForm
            ResizeClient(oForm, 600, 450)
            Assert.Equal(15.0F, oGrid.DefaultCellStyle.Font.Size)
            Dim iColumns As Integer = oGrid.Columns(0).Width + oGrid.Columns(1).Width
            ' With the client-width option on, the two columns together are expected to fill the
            ' grid's client width less the row headers and the left and right borders.
            Assert.Equal(oGrid.ClientSize.Width - oGrid.RowHeadersWidth - 2 * SystemInformation.BorderSize.Width, iColumns)
            Assert.Equal(90, oList.Columns(0).Width)
            Assert.Equal(120, oList.Columns(1).Width)
            Assert.Equal(15.0F, oItem.Font.Size)
            Assert.Equal(New Size(90, 30), oTabs.ItemSize)
            Assert.True(oLabel.AutoEllipsis)
            ' At 200x150 the ratio is 0.5, so the first column's share of the grid would fall
            ' under 60; the assert expects it held at its MinimumWidth.
            oGrid.Columns(0).MinimumWidth = 60
            ResizeClient(oForm, 200, 150)
            Assert.Equal(60, oGrid.Columns(0).Width)
        End Using
    End Sub

    ''' <summary>
    ''' Registers three property paths after the form is shown, then resizes twice. Scaling once per
    ''' resize from the registered value gives 100, then 150, then 100 again; scaling twice in one
    ''' resize would already reach 225 at the first step.
    ''' </summary>
    <Fact>
    Public Sub AddedPropertiesAreScaledOncePerResize()
        Dim oList As ListView = Nothing, oGrid As DataGridView = Nothing
        Dim oResizer As NetResize = ShowHosted(
            Sub(f, r)
                oList = AddControl(Of ListView)(f, 10, 10, 180, 100)
                oList.Columns.Add("A", 100)
                oList.Items.Add("X").Font = New Font(FontFamily.GenericSansSerif, 10)
                oGrid = AddControl(Of DataGridView)(f, 200, 10, 180, 100)
                oGrid.RowTemplate.Height = 20
            End Sub)
        Using oForm As Form = oResizer.ParentForm
            oResizer.AddControlPropertyWidth(oList, "Columns(0).Width")
            oResizer.AddControlPropertyHeight(oGrid, "RowTemplate.Height")
            oResizer.AddControlPropertyFont(oList, "Items(0).Font")
            ResizeClient(oForm, 600, 450)
            Assert.Equal(150, oList.Columns(0).Width)
            Assert.Equal(30, oGrid.RowTemplate.Height)
            Assert.Equal(15.0F, oList.Items(0).Font.Size)
            ResizeClient(oForm, 400, 300)
            Assert.Equal(100, oList.Columns(0).Width)
            Assert.Equal(10.0F, oList.Items(0).Font.Size)
        End Using
    End Sub

    ''' <summary>
    ''' Adds a panel with a child after the form is shown, then a second child once the panel is
    ''' attached, and adds and removes a button on the form itself. Every control that stays is
    ''' expected to scale by 1.5 from the bounds it had when it was added.
    ''' </summary>
    <Fact>
    Public Sub ControlsAddedAtRunTimeAreResizedAndRemovedOnesForgotten()
        Dim oResizer As NetResize = ShowHosted(Sub(f, r) AddControl(Of Button)(f, 10, 10, 80, 24))
        Using oForm As Form = oResizer.ParentForm
            Dim oPanel As New Panel With {.Bounds = New Rectangle(10, 50, 180, 200)}
            Dim oChild As Button = AddControl(Of Button)(oPanel, 20, 20, 60, 30)
            oForm.Controls.Add(oPanel)
            Dim oLate As Button = AddControl(Of Button)(oPanel, 20, 100, 60, 30)
            Dim oGone As Button = AddControl(Of Button)(oForm, 200, 10, 80, 24)
            oForm.Controls.Remove(oGone)
            ' Once the button is removed, the component is expected to hold no original size for
            ' it, so it reports Size.Empty.
            Assert.Equal(Size.Empty, oResizer.OriginalControlSize(oGone))

            ResizeClient(oForm, 600, 450)
            ' Panel (10,50,180,200) times 1.5 gives (15,75,270,300); the children's (20,20,60,30)
            ' and (20,100,60,30) become (30,30,90,45) and (30,150,90,45).
            Assert.Equal(New Rectangle(15, 75, 270, 300), oPanel.Bounds)
            Assert.Equal(New Rectangle(30, 30, 90, 45), oChild.Bounds)
            Assert.Equal(New Rectangle(30, 150, 90, 45), oLate.Bounds)
        End Using
    End Sub

    <Fact>
    Public Sub ControlChangeFocusNamesTheFocusedControl()
        Dim oText As TextBox = Nothing
        Dim oResizer As NetResize = ShowHosted(
            Sub(f, r)
                AddControl(Of Button)(f, 10, 10, 80, 24)
                oText = AddControl(Of TextBox)(f, 10, 50, 80, 24)
            End Sub)
        Using oForm As Form = oResizer.ParentForm
            Dim oFocused As New List(Of Control)
            ' Every control the event reports is collected, so the assert only needs the text box
            ' to be among them, whatever took the focus first.
            AddHandler oResizer.ControlChangeFocus, Sub(s, e) oFocused.Add(e.Control)
            oForm.Activate()
            oText.Focus()
            ' Lets the activation and focus messages run before the list is checked.
            Application.DoEvents()
            Assert.Contains(oText, oFocused)
        End Using
    End Sub

End Class
