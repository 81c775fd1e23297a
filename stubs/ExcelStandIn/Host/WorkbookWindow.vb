' Stand-in for Excel's workbook window: sheet tabs, a grid of the active sheet's used range (shown
' text, fill colours, hidden rows and columns left out), the selection and the status bar text.
' Its mouse and keyboard handlers act through HostSession's user-action methods.
Imports System.Drawing
Imports System.Globalization
Imports System.Linq
Imports System.Windows.Forms
Imports ClosedXML.Excel

Namespace StandIn.Host

    Public NotInheritable Class WorkbookWindow
        Inherits Form

        Private ReadOnly session As HostSession
        Private ReadOnly grid As New DataGridView()
        Private ReadOnly tabs As New TabControl()
        Private ReadOnly status As New ToolStripStatusLabel()
        Private sheet As NetOffice.ExcelApi.Worksheet
        Private rowMap As Integer() = {}
        Private colMap As Integer() = {}
        Private updating As Boolean
        Private clicking As Boolean ' a mouse button is down on the grid: Excel starts no edit on a click
        Friend ShownChanges As Integer = -1
        ' The texts shown since the last RefreshView, which the grid keeps until the next one.
        Private ReadOnly shownText As New Dictionary(Of Point, Object)

        Friend Sub New(session As HostSession)
            Me.session = session
            Text = session.Workbook.Name & " - ExcelStandIn"
            Size = New Size(1000, 700)
            With grid
                .Dock = DockStyle.Fill
                .VirtualMode = True
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AllowUserToResizeRows = False
                .EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2
                .SelectionMode = DataGridViewSelectionMode.CellSelect
                .RowHeadersWidth = 60
            End With
            tabs.Dock = DockStyle.Bottom
            tabs.Height = 24
            Dim bar As New StatusStrip()
            bar.Items.Add(status)
            Controls.Add(grid)
            Controls.Add(tabs)
            Controls.Add(bar)
            AddHandler grid.CellValueNeeded, AddressOf OnCellValueNeeded
            AddHandler grid.CellFormatting, AddressOf OnCellFormatting
            AddHandler grid.CellValuePushed, AddressOf OnCellValuePushed
            AddHandler grid.CellBeginEdit, AddressOf OnCellBeginEdit
            AddHandler grid.CellEndEdit, Sub() session.Application.Editing = False
            AddHandler grid.CellMouseDown, AddressOf OnCellMouseDown
            AddHandler grid.CellMouseDoubleClick, AddressOf OnCellMouseDoubleClick
            AddHandler grid.MouseDown, Sub() clicking = True
            AddHandler grid.MouseUp, Sub()
                                         clicking = False
                                         PushSelection()
                                     End Sub
            AddHandler grid.KeyUp, Sub() PushSelection()
            AddHandler tabs.SelectedIndexChanged, AddressOf OnTabChanged
        End Sub

        ' Shows the workbook as it is now.
        Friend Sub RefreshView()
            If IsDisposed Then Return
            updating = True
            ShownChanges = session.Workbook.Changes
            shownText.Clear()
            Try
                If grid.IsCurrentCellInEditMode Then grid.CancelEdit() : grid.EndEdit()
                Dim shownSheet = sheet
                sheet = session.ActiveSheet
                Dim names = session.VisibleSheets().Select(Function(s) s.Name).ToList()
                If Not names.SequenceEqual(tabs.TabPages.Cast(Of TabPage)().Select(Function(p) p.Text)) Then
                    tabs.TabPages.Clear()
                    For Each n In names : tabs.TabPages.Add(n) : Next
                End If
                tabs.SelectedIndex = names.IndexOf(sheet.Name)
                Dim used = sheet.XL.RangeUsed(XLCellsUsedOptions.AllContents Or XLCellsUsedOptions.NormalFormats Or XLCellsUsedOptions.MergedRanges)
                ' The sheet goes on past the used range, as in Excel: some empty rows and columns show that.
                Dim lastRow = Math.Min(XLHelper.MaxRowNumber, If(used Is Nothing, 1, used.RangeAddress.LastAddress.RowNumber) + 20)
                ' Excel lets the user scroll on to row 1,048,576 and column XFD. This grid ends 20
                ' rows and 5 columns past the used range, so a cell beyond that can't be clicked
                ' or selected here.
                Dim lastCol = Math.Min(XLHelper.MaxColumnNumber, If(used Is Nothing, 1, used.RangeAddress.LastAddress.ColumnNumber) + 5)
                rowMap = Enumerable.Range(1, lastRow).Where(Function(r) Not sheet.XL.Row(r).IsHidden).ToArray()
                colMap = Enumerable.Range(1, lastCol).Where(Function(c) Not sheet.XL.Column(c).IsHidden).ToArray()
                ' Excel keeps the scroll position when cells of the sheet shown change: its rows stay.
                If sheet IsNot shownSheet Then grid.Rows.Clear()
                grid.ColumnCount = colMap.Length
                For i = 0 To colMap.Length - 1
                    grid.Columns(i).HeaderText = XLHelper.GetColumnLetterFromNumber(colMap(i))
                    grid.Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable
                    ' Only column widths are carried over, and every grid row keeps the grid's
                    ' default height, while Excel draws each row at its own height. The 7 pixels
                    ' per character holds only for a Calibri 11 default font, while Excel uses the
                    ' digit width of the workbook's own default font.
                    grid.Columns(i).Width = Math.Max(20, CInt(sheet.XL.Column(colMap(i)).Width * 7 + 5))
                Next
                grid.RowCount = rowMap.Length
                For i = 0 To rowMap.Length - 1
                    grid.Rows(i).HeaderCell.Value = rowMap(i).ToString()
                Next
                ShowSelection()
                Dim bar = session.Application.NetApp.StatusBar
                status.Text = If(bar Is Nothing OrElse TypeOf bar Is Boolean, "Ready", CStr(bar))
                grid.Invalidate()
            Finally
                updating = False
            End Try
        End Sub

        Private Sub ShowSelection()
            grid.ClearSelection()
            Dim sel = TryCast(session.Application.NetApp.Selection, NetOffice.ExcelApi.Range)
            If sel Is Nothing OrElse sel.Sheet IsNot sheet Then Return
            Dim first As DataGridViewCell = Nothing
            For Each a In sel.Areas
                Dim f = a.RangeAddress.FirstAddress, l = a.RangeAddress.LastAddress
                For i = 0 To rowMap.Length - 1
                    If rowMap(i) < f.RowNumber OrElse rowMap(i) > l.RowNumber Then Continue For
                    For j = 0 To colMap.Length - 1
                        If colMap(j) < f.ColumnNumber OrElse colMap(j) > l.ColumnNumber Then Continue For
                        If first Is Nothing Then
                            ' The current cell is always the first shown cell of the first area.
                            ' Excel keeps an active cell that can lie anywhere in the selection.
                            first = grid(j, i)
                            ' Setting the current cell scrolls to it: a repaint of the same selection doesn't.
                            If grid.CurrentCellAddress <> New Point(j, i) Then grid.CurrentCell = first
                        End If
                        grid(j, i).Selected = True
                    Next
                Next
            Next
        End Sub

        ' Starts editing a cell in place, as an uncancelled double-click does.
        Friend Sub BeginCellEdit(row As Integer, col As Integer)
            Dim i = Array.IndexOf(rowMap, row), j = Array.IndexOf(colMap, col)
            If i < 0 OrElse j < 0 Then Return
            clicking = False
            updating = True
            grid.CurrentCell = grid(j, i)
            updating = False
            session.Application.Editing = grid.BeginEdit(True)
        End Sub

        Public ReadOnly Property IsEditing As Boolean
            Get
                Return grid.IsCurrentCellInEditMode
            End Get
        End Property

        Private Sub OnCellValueNeeded(sender As Object, e As DataGridViewCellValueEventArgs)
            If e.RowIndex >= rowMap.Length OrElse e.ColumnIndex >= colMap.Length Then Return
            Dim key As New Point(e.ColumnIndex, e.RowIndex), text As Object = Nothing
            If shownText.TryGetValue(key, text) Then e.Value = text : Return
            Try
                e.Value = sheet.XL.Cell(rowMap(e.RowIndex), colMap(e.ColumnIndex)).GetFormattedString(CultureInfo.CurrentCulture)
            Catch ex As Exception
                e.Value = "#VALUE!"
            End Try
            shownText(key) = e.Value
        End Sub

        Private Sub OnCellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs)
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 OrElse e.RowIndex >= rowMap.Length OrElse e.ColumnIndex >= colMap.Length Then Return
            Dim style = sheet.XL.Cell(rowMap(e.RowIndex), colMap(e.ColumnIndex)).Style
            e.CellStyle.Padding = New Padding(style.Alignment.Indent * 10, 0, 0, 0) ' Excel's indent, about a character per level
            ' Only the fill is drawn, and a patterned fill is drawn as a solid one. Excel also
            ' draws fonts, font colours, borders and pattern lines, none of which this grid shows.
            ' A colour that cannot be read leaves the cell unfilled.
            Dim fill = style.Fill
            If fill.PatternType = XLFillPatternValues.None Then Return
            Try
                e.CellStyle.BackColor = fill.BackgroundColor.Color
            Catch ex As Exception
            End Try
        End Sub

        Private Sub OnCellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs)
            If updating Then Return
            If clicking Then
                e.Cancel = True
            ElseIf session.IsLockedCell(sheet, rowMap(e.RowIndex), colMap(e.ColumnIndex)) Then
                e.Cancel = True
                BeginInvoke(New Action(AddressOf session.RefuseProtected))
            Else
                session.Application.Editing = True ' Excel is not Ready while a cell is edited
            End If
        End Sub

        ' The typed text is entered once the grid has finished its own edit.
        Private Sub OnCellValuePushed(sender As Object, e As DataGridViewCellValueEventArgs)
            If updating Then Return
            Dim name = sheet.Name, row = rowMap(e.RowIndex), col = colMap(e.ColumnIndex)
            Dim text = If(e.Value Is Nothing, "", e.Value.ToString())
            ' Excel's Enter has moved the selection on (the grid's current cell) before the Change event.
            BeginInvoke(New Action(Sub()
                                       PushSelection()
                                       session.EditCell(name, row, col, text)
                                   End Sub))
        End Sub

        Private Sub OnCellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs)
            If e.Button <> MouseButtons.Right OrElse e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
            session.RightClick(sheet.Name, rowMap(e.RowIndex), colMap(e.ColumnIndex))
        End Sub

        Private Sub OnCellMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs)
            If e.Button <> MouseButtons.Left OrElse e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
            session.DoubleClick(sheet.Name, rowMap(e.RowIndex), colMap(e.ColumnIndex))
        End Sub

        ' A mouse drag or arrow keys ended: the grid's rectangle becomes Excel's selection.
        Private Sub PushSelection()
            If updating OrElse grid.SelectedCells.Count = 0 OrElse grid.IsCurrentCellInEditMode Then Return
            Dim cells = grid.SelectedCells.Cast(Of DataGridViewCell)().ToList()
            ' The bounding rectangle of all selected cells goes to the session as one area. Cells
            ' picked apart with Ctrl become one block, while Excel keeps them as separate areas.
            Dim r1 = rowMap(cells.Min(Function(c) c.RowIndex)), r2 = rowMap(cells.Max(Function(c) c.RowIndex))
            Dim c1 = colMap(cells.Min(Function(c) c.ColumnIndex)), c2 = colMap(cells.Max(Function(c) c.ColumnIndex))
            session.Select(sheet.Name, sheet.XL.Range(r1, c1, r2, c2).RangeAddress.ToStringFixed())
        End Sub

        Private Sub OnTabChanged(sender As Object, e As EventArgs)
            If updating OrElse tabs.SelectedTab Is Nothing Then Return
            session.ActivateSheet(tabs.SelectedTab.Text)
        End Sub

        ' Closing the window closes the workbook: BeforeClose may cancel it.
        Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
            If Not session.IsClosed AndAlso Not session.CloseCore(False) Then e.Cancel = True
            MyBase.OnFormClosing(e)
        End Sub

    End Class

End Namespace
