Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.VisualStyles
Imports [Shared]

Namespace Brarevia.NetResize
Partial Public Class NetResize
	Inherits Component

#Region "Private Methods"

	#Region "Resize Process"

	''' <summary>
	''' Execute resize of the input control
	''' </summary>
	''' <param name="parentCtrl">Host control</param>
	''' <remarks></remarks>
	Private Sub ResizeChildControls(ByVal parentCtrl As Control, _
	 ByVal yRatio As Single, ByVal xRatio As Single, ByVal FontRatio As Single, _
	 ByVal OldParentRect As Drawing.Rectangle, ByVal cFrom As Drawing.Rectangle, _
	 ByVal InvalidateHorz As Boolean, ByVal InvalidateVert As Boolean)

		Dim contCtrl As Control
		For Each contCtrl In parentCtrl.Controls
			Dim contCtrlInfo As ControlResizeInfo = FindSettings(contCtrl)

			' if control exists in the control list
			If Not contCtrlInfo Is Nothing Then
				With contCtrlInfo
					' if control exists and it is not a variant of it
					If Not .OriginalControl Is contCtrl Then
						' The settings belong to another control instance, so this control is left
						' untouched.
						Continue For
					End If

					Dim StringTag As String = If(TryCast(.OriginalControl.Tag, String), "")
					Dim StringTagUpper As String = StringTag.ToUpper
					' Tag text is compared upper-cased, so these keywords match in any case.
					Dim ResizeLocation As Boolean = (.ResizeLocation AndAlso StringTagUpper <> CONSTANTS.NORESIZELOCATION)
					Dim ResizeSize As Boolean = (.ResizeSize AndAlso StringTagUpper <> CONSTANTS.NORESIZESIZE)
					Dim ResizeCoordinate As Boolean = (ResizeLocation OrElse ResizeSize)
					' A stored font ratio of zero also disables font scaling.
					Dim ResizeFont As Boolean = (.ResizeFont AndAlso .OriginalFontSize <> 0 AndAlso StringTagUpper <> CONSTANTS.NORESIZEFONT)
					Dim HorzAnch As Boolean = InvalidateHorz
					Dim VertAnch As Boolean = InvalidateVert
					Dim contCtrlFont As Font = Nothing
					Dim newFontSize As Single = 0.0F
					Dim oldFontSize As Single = 0.0F
					Dim newX, newY, newW, newH As Integer
					newX = 0 : newY = 0 : newW = 0 : newH = 0

					' This is paired with ResumeLayout after the After event.
					contCtrl.SuspendLayout()

					' identify fixed size table layout cells
					If contCtrl.Parent IsNot Nothing Then
						If TypeOf contCtrl.Parent Is TableLayoutPanel Then
							Dim ContCtrlTLParent As TableLayoutPanel = CType(contCtrl.Parent, TableLayoutPanel)
							Dim localColIndex As Integer = ContCtrlTLParent.GetColumn(contCtrl)

							If localColIndex > -1 Then
								' A control in a fixed or auto-size column keeps its X position,
								' as if anchored.
								If ContCtrlTLParent.ColumnStyles(localColIndex).SizeType <> SizeType.Percent Then
									' is not a percent anchored column in a table layout form
									HorzAnch = True
								End If
							End If

							Dim localRowIndex As Integer = ContCtrlTLParent.GetRow(contCtrl)

							If localRowIndex > -1 Then
								If ContCtrlTLParent.RowStyles(localRowIndex).SizeType <> SizeType.Percent Then
									' is not a percent anchored row in a table layout form
									VertAnch = True
								End If
							End If
						End If
					End If

					' identify docked control resizing
					If contCtrl.Dock = DockStyle.None Then
						' Undocked controls that are in _excludedControls, or flagged AlwaysDocked,
						' keep their bounds.
						If _excludedControls.Contains(contCtrl) OrElse .AlwaysDocked Then ResizeCoordinate = False
					Else
						If Not .IsContainer Then
							' Docking sets the bounds. The axis fixed by the dock is marked
							' anchored, and a vertically anchored control gets no font scaling.
							ResizeCoordinate = False
							Select Case contCtrl.Dock
								Case DockStyle.Top, DockStyle.Bottom
								 VertAnch = True
								Case DockStyle.Right, DockStyle.Left
								 HorzAnch = True
								Case Else
									' (case DockStyle.Fill)
									Exit Select
							End Select
						End If
					End If

					' check for a datagridview with autorowsize parameter set and the anchoring
					If Not _resizeFontEnabled Then ResizeFont = False Else If VertAnch Then ResizeFont = False Else If _excludedFontControls.Contains(contCtrl) Then ResizeFont = False Else If TypeOf contCtrl Is DataGridView Then ResizeFont = _isDataGridResizeEnabled Else If TypeOf contCtrl Is ListView Then ResizeFont = _listViewAutoResize

					' Fire pre-resize event
					Dim e As New BeforeControlResizeEventArgs(contCtrl, ResizeCoordinate, ResizeFont, yRatio, xRatio, xRatio)
					' Handlers can change both flags. Everything after this reads e.CtrlResize and
					' e.FontResize, not the local values.
					RaiseEvent BeforeControlResize(Me, e)

					' -------------------------------------------------------------
					' control font resizing
					If e.FontResize AndAlso Not contCtrl.Font Is Nothing Then
						' Save original font size that is the font size before resizing operation
						oldFontSize = contCtrl.Font.Size
						' This is a local copy, so the borderless-textbox adjustment does not
						' change FontRatio, which the tab and grid code below still use.
						Dim adjustedFontRatio = FontRatio

						' Adjust the ratio of a borderless textbox.
						If TypeOf contCtrl Is TextBox AndAlso DirectCast(contCtrl, TextBox).BorderStyle = BorderStyle.None Then
							Dim refHeight As Integer = contCtrl.ClientRectangle.Height
							Dim newHeight As Integer = contCtrl.ClientRectangle.Height - 2
							' For a client height of 20, the ratio is multiplied by 18 / 20 = 0.9.
							adjustedFontRatio = adjustedFontRatio * (newHeight / refHeight)
						 End If

						' calculate the new font size
						newFontSize = ScaleValue(.OriginalFontSize, adjustedFontRatio)
						' Nothing means the font is not replaced.
						contCtrlFont = GetScaledFont(contCtrl.Font, newFontSize)

						If Not contCtrlFont Is Nothing Then

							.SuspendTracking()
								SetNewFont(contCtrl, contCtrlFont)
							.ResumeTracking()

						End If

						' resize tab control (if any)
						If TypeOf contCtrl Is TabControl Then

							Dim contTabCtrl As TabControl = CType(contCtrl, TabControl)
							' Both factors keep the raw maximum, for example 1.2.
							Dim widthScaleFactor As Single = Math.Max(FontRatio, xRatio)
							Dim heightScaleFactor = Math.Max(FontRatio, yRatio)

							If contTabCtrl.SizeMode = TabSizeMode.Normal OrElse _
								contTabCtrl.SizeMode = TabSizeMode.FillToRight Then

								Dim tabItemWidth = NativeMethods.CeilToInt(.TabControlItemSize.X * widthScaleFactor)
								Dim tabItemHeight = CInt(.TabControlItemSize.Y * heightScaleFactor)

								If tabItemWidth < 0 Then tabItemWidth = 0
								If tabItemHeight < 0 Then tabItemHeight = 0

								If contTabCtrl.IsHandleCreated Then
									' The width and height are packed into one value via CShort.
									' Values above 32767 make CShort throw OverflowException.
									' Without a created handle, the item size is left unchanged in
									' this mode.
									NativeMethods.SendMessage(contTabCtrl.Handle, &H132B, IntPtr.Zero, New IntPtr(NativeMethods.MakeLong(CShort(tabItemWidth), CShort(tabItemHeight))))
								End If
							Else
								Dim tabItemWidth = CInt(.TabControlMinSize.Width * widthScaleFactor)
								Dim tabItemHeight = CInt(.TabControlMinSize.Height * heightScaleFactor)

								If tabItemWidth < 0 Then tabItemWidth = 0
								If tabItemHeight < 0 Then tabItemHeight = 0

								contTabCtrl.ItemSize = New Size(tabItemWidth, tabItemHeight)
							 End If

						ElseIf TypeOf contCtrl Is DataGridView Then

							' Each grid style is scaled from its own stored size times FontRatio,
							' rounded to two decimals. For example, 9 * 1.25 = 11.25.
							If _isDataGridResizeEnabled Then
								Dim contDataGridView As DataGridView = CType(contCtrl, DataGridView)

								' resize the default cell style font
								contCtrlFont = GetScaledFont(contDataGridView.DefaultCellStyle.Font, Math.Round(.DgvDefaultCellsFontSize * FontRatio, 2))

								If Not contCtrlFont Is Nothing Then
									contDataGridView.DefaultCellStyle.Font = contCtrlFont

									' A cell being edited gets the same font as the grid.
									If Not contDataGridView.EditingControl Is Nothing Then
										contDataGridView.EditingControl.Font = contCtrlFont
									End If
								End If

								' resize the column header font
								contCtrlFont = GetScaledFont(contDataGridView.ColumnHeadersDefaultCellStyle.Font, Math.Round(.DgvColumnHeadersDefaultCellsFontSize * FontRatio, 2))

								If Not contCtrlFont Is Nothing Then
									contDataGridView.ColumnHeadersDefaultCellStyle.Font = contCtrlFont
								End If

								' resize the row header font
								contCtrlFont = GetScaledFont(contDataGridView.RowHeadersDefaultCellStyle.Font, Math.Round(.DgvRowHeadersDefaultCellsFontSize * FontRatio, 2))

								If Not contCtrlFont Is Nothing Then
									contDataGridView.RowHeadersDefaultCellStyle.Font = contCtrlFont
								End If

								' resize the column header height
								If _autoResizeHeaders Then contDataGridView.AutoResizeColumnHeadersHeight()
								' Auto-sizing runs after the font change, so sizes are measured
								' with the new fonts.
								If _rowsAutoSizeMode <> DataGridViewAutoSizeRowsMode.None Then contDataGridView.AutoResizeRows(_rowsAutoSizeMode)
								If _columnsAutoSizeMode <> DataGridViewAutoSizeColumnsMode.None Then contDataGridView.AutoResizeColumns(_columnsAutoSizeMode)
							End If

						End If
					End If

					' -------------------------------------------------------------
					' control repositioning and resizing
					Dim IsScrollableControl As Boolean = TypeOf contCtrl Is ScrollableControl
					' The offset is Value minus Minimum, and it is 0 unless the control is
					' scrollable with AutoScroll on.
					Dim ScrollOffsetX As Integer = If(IsScrollableControl AndAlso DirectCast(contCtrl, ScrollableControl).AutoScroll AndAlso Not (m_ParentForm.HorizontalScroll Is Nothing), DirectCast(contCtrl, ScrollableControl).HorizontalScroll.Value - DirectCast(contCtrl, ScrollableControl).HorizontalScroll.Minimum, 0)
					Dim ScrollOffsetY As Integer = If(IsScrollableControl AndAlso DirectCast(contCtrl, ScrollableControl).AutoScroll AndAlso Not (m_ParentForm.VerticalScroll Is Nothing), DirectCast(contCtrl, ScrollableControl).VerticalScroll.Value - DirectCast(contCtrl, ScrollableControl).VerticalScroll.Minimum, 0)

					If e.CtrlResize Then

						If contCtrl.Dock = DockStyle.None Then

							newX = .Left
							newY = .Top
							newW = .Width
							newH = .Height
							If contCtrl.Parent Is m_ParentForm Then
								' Controls placed directly on the form always move on both axes,
								' whatever the anchor flags. For example, left 110, old parent
								' left 10, ratio 1.5 and new left 0 give 150.
								newX = DblToInt(((newX - OldParentRect.Left) * xRatio) + cFrom.Left)
								newY = DblToInt(((newY - OldParentRect.Top) * yRatio) + cFrom.Top)
							Else
								If Not HorzAnch Then newX = DblToInt(((newX - OldParentRect.Left) * xRatio) + cFrom.Left)
								If Not VertAnch Then newY = DblToInt(((newY - OldParentRect.Top) * yRatio) + cFrom.Top)
							End If
							' Width and height are always computed. Whether they are applied
							' depends only on ResizeSize.
							newH = DblToInt(newH * yRatio)
							newW = DblToInt(newW * xRatio)

							' Correction for scrollable Form BUG (see MSDN VB - ScrollableControl Class - Remarks)
							newX = newX - ScrollOffsetX
							newY = newY - ScrollOffsetY

							' new coordinate
							Dim specified As BoundsSpecified = BoundsSpecified.None

							' Only the parts that actually changed are passed to SetBounds. If
							' nothing changed, the call is skipped.
							If contCtrl.Left <> newX OrElse contCtrl.Top <> newY Then
								If ResizeLocation Then specified = specified Or BoundsSpecified.Location
							End If

							If contCtrl.Width <> newW OrElse contCtrl.Height <> newH Then
								If ResizeSize Then specified = specified Or BoundsSpecified.Size
							End If

							If specified <> BoundsSpecified.None Then
								' Any exception from SetBounds is swallowed. Tracking is resumed
								' in Finally either way.
								Try
									.SuspendTracking()
									contCtrl.SetBounds(newX, newY, newW, newH, specified)
								Catch ex As Exception
								Finally
									.ResumeTracking()
								End Try
							End If

						End If

						' -------------------------------------------------------------
						' control child resize (if any is anchored)
						If TypeOf contCtrl Is TextBox Then
							.CheckMultilineResize()
						ElseIf TypeOf contCtrl Is Label Then
							If _labelsAutoEllipse Then DirectCast(contCtrl, Label).AutoEllipsis = True
						ElseIf TypeOf contCtrl Is ToolStrip Then
							If oldFontSize > 0 Then
								' This is the ratio of the new font size to the size before
								' scaling. For example, 9 to 12 gives 33.33, and then 1.333.
								' oldFontSize stays 0 when the font branch did not run, which
								' skips this.
								Dim scaleFactor As Single = ((contCtrl.Font.Size - oldFontSize) * 100) / oldFontSize
								scaleFactor = ((100 + scaleFactor) / 100)
								ScaleToolStripFonts(contCtrl.Font, DirectCast(contCtrl, ToolStrip).Items, scaleFactor)
							End If
						ElseIf TypeOf contCtrl Is ListView Then
							If _listViewAutoResize Then
								Dim contListView As ListView = CType(contCtrl, ListView)
								If contListView.View = System.Windows.Forms.View.Details Then
									' resize columns width
									If Not _columnHeaderResizeStyle = ColumnHeaderAutoResizeStyle.None Then
										contListView.AutoResizeColumns(_columnHeaderResizeStyle)
									Else
										Dim scaleFactor As Double
										Try
											contListView.BeginUpdate()

											' LastSize is overwritten with the current size
											' after every pass, so this factor is relative to the
											' previous pass. For example, 400 to 500 gives 1.25. A
											' stored width of zero or less gives 1.
											scaleFactor = If(.LastSize.Width <= 0, 1.0, contCtrl.Size.Width / .LastSize.Width)

											If Not scaleFactor = 1.0 Then
												For columnIdx = 0 To contListView.Columns.Count - 1
													contListView.Columns(columnIdx).Width = DblToInt(contListView.Columns(columnIdx).Width * scaleFactor)
												Next
											End If
										Finally
											contListView.EndUpdate()
										End Try
									End If
								End If
							End If
						ElseIf TypeOf contCtrl Is DataGridView Then
							If _isDataGridResizeEnabled Then
								If _autoResizeColsClientWidth Then
									' resize of Height is achieved by font resize
									' resize columns width
									ResizeDataGridColumns(DirectCast(contCtrl, DataGridView), True, True)
								End If
							End If

						' Container children are scaled from their snapshot coordinates, without a
						' parent offset. An anchored axis keeps its snapshot values.
						ElseIf .IsContainer Then
							Dim contObj As Object = contCtrl
							' contObj is Object, so Controls is resolved by late binding.
							For contSubCtrlIdx As Integer = 0 To contObj.Controls.Count - 1
								Dim contSubCtrlInfo As BoundsSnapshot = .GetChildSnapshot(contObj.Controls.Item(contSubCtrlIdx))
								Dim newSubCtrlY, newSubCtrlX, newSubCtrlW, newSubCtrlH As Integer

								newSubCtrlY = 0 : newSubCtrlX = 0 : newSubCtrlW = 0 : newSubCtrlH = 0

								' if control exists in the control list
								If Not contSubCtrlInfo Is Nothing Then

									With contSubCtrlInfo
										newSubCtrlX = .Left
										newSubCtrlY = .Top
										newSubCtrlW = .Width
										newSubCtrlH = .Height

										If Not HorzAnch Then
											newSubCtrlX = CInt(newSubCtrlX * xRatio)
											newSubCtrlW = CInt(newSubCtrlW * xRatio)
										End If

										If Not VertAnch Then
											newSubCtrlY = CInt(newSubCtrlY * yRatio)
											newSubCtrlH = CInt(newSubCtrlH * yRatio)
										End If

										' MdiClient always has all four properties assigned. Other
										' controls are updated only when a value differs.
										If TypeName(.Control) = "MdiClient" Then

											With .Control
												.Left = newSubCtrlX - ScrollOffsetX
												.Top = newSubCtrlY - ScrollOffsetY
												.Width = newSubCtrlW
												.Height = newSubCtrlH
											End With

										Else
											With .Control
												If .Left <> newSubCtrlX OrElse .Top <> newSubCtrlY Then
													.Location = New Point(newSubCtrlX - ScrollOffsetX, newSubCtrlY - ScrollOffsetY)
												End If
												If .Width <> newSubCtrlW OrElse .Height <> newSubCtrlH Then
													.Size = New Size(newSubCtrlW, newSubCtrlH)
												End If
											End With

										End If

									End With

								End If

							Next

						End If

					End If

					' -------------------------------------------------------------
					' scale the stored property values once
					If Not _propertiesScaled Then
						' The flag is set while handling the first control, so the stored property
						' values are scaled only once per component. They use the ratios and
						' anchor flags of whichever control comes first.
						_propertiesScaled = True

						For propIdx As Integer = 0 To _fontProperties.Length - 1
							If _fontProperties(propIdx).OriginalValue <> 0 Then
								' OriginalValue holds a font size times 100. For example, 825 with
								' FontRatio 1.2 gives 8.25 * 1.2 = 9.9.
								newFontSize = _fontProperties(propIdx).OriginalValue / 100
								newFontSize = Math.Round(newFontSize * FontRatio, 2)
								contCtrlFont = CType(GetNestedPropertyValue(_fontProperties(propIdx).Target, _fontProperties(propIdx).PropertyName), Font)
								SetNestedProperty(_fontProperties(propIdx).Target, _fontProperties(propIdx).PropertyName, GetScaledFont(contCtrlFont, newFontSize))
							End If
						Next

						If Not VertAnch Then
							For propIdx As Integer = 0 To _heightProperties.Length - 1
								If _heightProperties(propIdx).OriginalValue <> 0 Then
									newH = _heightProperties(propIdx).OriginalValue
									newH = CInt(newH * yRatio)
									AssignNestedProperty(_heightProperties(propIdx).Target, _heightProperties(propIdx).PropertyName, newH)
								End If
							Next
						End If

						If Not HorzAnch Then
							For propIdx As Integer = 0 To _widthProperties.Length - 1
								If _widthProperties(propIdx).OriginalValue <> 0 Then
									newW = _widthProperties(propIdx).OriginalValue
									newW = CInt(newW * xRatio)
									AssignNestedProperty(_widthProperties(propIdx).Target, _widthProperties(propIdx).PropertyName, newW)
								End If
							Next
						End If
					End If

					' -------------------------------------------------------------
					' after resize event
					Dim e2 As New AfterControlResizeEventArgs(contCtrl, e.CtrlResize, e.FontResize, yRatio, xRatio, xRatio)
					RaiseEvent AfterControlResize(Me, e2)

					' -------------------------------------------------------------
					' new control size
					.LastSize = contCtrl.Size
					contCtrl.ResumeLayout()

					' resize control children - if any - works only when control size changes
					If e2.CtrlResize OrElse e2.FontResize Then

						' The NORESIZECHILD tag stops recursion. Recursion also needs actual
						' children.
						Dim ChildResize As Boolean = .ResizeChildren AndAlso StringTagUpper <> CONSTANTS.NORESIZECHILD
						If ChildResize Then ChildResize = contCtrl.Controls IsNot Nothing AndAlso contCtrl.HasChildren

						If ChildResize Then
							' special case for TabControl tab pages
							If TypeOf contCtrl Is TabPage Then
								' The tab page is fitted first, so GetClientArea measures
								' its new area.
								SyncTabPageSize(DirectCast(contCtrl, TabPage))
							End If

							' save current ratio
							Dim oldy As Single = yRatio
							Dim oldx As Single = xRatio
							Dim oldf As Single = FontRatio

							' To get Control effective Area
							Dim bnd As Drawing.Rectangle = GetClientArea(contCtrl, contCtrl.ClientRectangle, False)

							If Not .OriginalParentRectangle.Height = 0 Then
								' The child ratios are the new client area over the stored parent
								' rectangle. A zero dimension gives ratio 0.
								yRatio = bnd.Height / .OriginalParentRectangle.Height
							Else
								yRatio = 0
							End If

							If Not .OriginalParentRectangle.Width = 0 Then
								xRatio = bnd.Width / .OriginalParentRectangle.Width
							Else
								xRatio = 0
							End If

							' For example, ratios of 1.5 and 1.2 give a font ratio of 1.2.
							FontRatio = Math.Min(yRatio, xRatio)

							' HorzAnch and VertAnch are passed down, so an anchored axis stays
							' anchored for all descendants.
							ResizeChildControls(contCtrl, yRatio, xRatio, FontRatio, .OriginalParentRectangle,
								bnd, HorzAnch, VertAnch)

							' restore original ratio
							yRatio = oldy
							xRatio = oldx
							FontRatio = oldf
						End If
					End If

					' update scroll info of auto-scroll controls
					If TypeOf contCtrl Is ScrollableControl Then
						If DirectCast(contCtrl, ScrollableControl).AutoScroll Then
							' bug VS2005
							Try
								' If the method is not found, muInfo is Nothing. The resulting
								' exception is swallowed by the empty Catch.
								Dim muInfo As System.Reflection.MethodInfo = contCtrl.GetType.GetMethod("UpdateScrollInfo", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
								muInfo.Invoke(contCtrl, New Object() {True})
							Catch
							End Try
						End If
					End If

				End With
			End If

		Next
	End Sub


	#End Region

#End Region



End Class

End Namespace
