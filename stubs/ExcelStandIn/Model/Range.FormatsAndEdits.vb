' Stand-in for NetOffice.ExcelApi.Range, second part: cell formats, row/column sizes and
' visibility, outline, insert/delete, clear, copy and paste.
Imports System.Linq
Imports ClosedXML.Excel
Imports NetOffice.ExcelApi.Enums

Namespace NetOffice.ExcelApi

    Partial Public Class Range

        '---------------------------------------------------------------- formats

        ' Applies a format to every cell of the range: the whole sheet and whole columns through
        ' ClosedXML's sheet and column styles, whole rows through row styles up to the used extent.
        Friend Sub Format(apply As Action(Of IXLStyle))
            Sheet.Touch()
            For Each b In Blocks
                If b.WholeRows AndAlso b.WholeCols Then
                    apply(XL.Style)
                ElseIf b.WholeCols Then
                    apply(XL.Columns(b.C1, b.C2).Style)
                Else
                    Dim c = Clip(b)
                    If c Is Nothing Then Continue For
                    Dim a = c.Value
                    If b.WholeRows Then apply(XL.Rows(a.R1, a.R2).Style) Else apply(XRange(a).Style)
                End If
            Next
        End Sub

        ' The style of the top-left cell, which the format properties read.
        Friend Function TopLeftStyle() As IXLStyle
            Return XL.Cell(First.R1, First.C1).Style
        End Function

        Public ReadOnly Property Interior As Interior
            Get
                Return New Interior(Me)
            End Get
        End Property

        Public ReadOnly Property Font As Font
            Get
                Return New Font(Me)
            End Get
        End Property

        Public ReadOnly Property Borders As Borders
            Get
                Return New Borders(Me)
            End Get
        End Property

        Public ReadOnly Property Validation As Validation
            Get
                Return New Validation(Me)
            End Get
        End Property

        Public ReadOnly Property FormatConditions As FormatConditions
            Get
                Return New FormatConditions(Me)
            End Get
        End Property

        Public Property Locked As Object
            Get
                Return Sheet.LockedAt(First.R1, First.C1)
            End Get
            Set(value As Object)
                Sheet.GrowLocks()
                Format(Sub(s) s.Protection.Locked = CBool(value))
                For Each b In Blocks.Where(Function(x) x.R2 = Area.MaxRow OrElse x.C2 = Area.MaxCol)
                    Sheet.AddLockTail(b, CBool(value))
                Next
                Sheet.LocksSet()
            End Set
        End Property

        ' An indent needs left, right or distributed alignment; others become left, as in Excel.
        Public Property IndentLevel As Object
            Get
                Return TopLeftStyle().Alignment.Indent
            End Get
            Set(value As Object)
                Dim n = CInt(value)
                Format(Sub(s)
                           Dim h = s.Alignment.Horizontal
                           If n > 0 AndAlso h <> XLAlignmentHorizontalValues.Left AndAlso h <> XLAlignmentHorizontalValues.Right AndAlso
                              h <> XLAlignmentHorizontalValues.Distributed Then s.Alignment.Horizontal = XLAlignmentHorizontalValues.Left
                           s.Alignment.Indent = n
                       End Sub)
            End Set
        End Property

        Public Property NumberFormat As Object
            Get
                Dim nf = TopLeftStyle().NumberFormat
                Return If(String.IsNullOrEmpty(nf.Format), "General", nf.Format)
            End Get
            Set(value As Object)
                Format(Sub(s) s.NumberFormat.Format = CStr(value))
            End Set
        End Property

        Public Property ShrinkToFit As Object
            Get
                Return TopLeftStyle().Alignment.ShrinkToFit
            End Get
            Set(value As Object)
                Format(Sub(s) s.Alignment.ShrinkToFit = CBool(value))
            End Set
        End Property

        ' Excel's XlHAlign / XlVAlign numbers and ClosedXML's alignments.
        Private Shared ReadOnly HAligns As New Dictionary(Of Integer, XLAlignmentHorizontalValues) From {
            {1, XLAlignmentHorizontalValues.General}, {-4131, XLAlignmentHorizontalValues.Left}, {-4108, XLAlignmentHorizontalValues.Center},
            {-4152, XLAlignmentHorizontalValues.Right}, {5, XLAlignmentHorizontalValues.Fill}, {-4130, XLAlignmentHorizontalValues.Justify},
            {7, XLAlignmentHorizontalValues.CenterContinuous}, {-4117, XLAlignmentHorizontalValues.Distributed}}
        Private Shared ReadOnly VAligns As New Dictionary(Of Integer, XLAlignmentVerticalValues) From {
            {-4160, XLAlignmentVerticalValues.Top}, {-4108, XLAlignmentVerticalValues.Center}, {-4107, XLAlignmentVerticalValues.Bottom},
            {-4130, XLAlignmentVerticalValues.Justify}, {-4117, XLAlignmentVerticalValues.Distributed}}

        Public Property HorizontalAlignment As Object
            Get
                Dim h = TopLeftStyle().Alignment.Horizontal
                Return HAligns.First(Function(kv) kv.Value = h).Key
            End Get
            Set(value As Object)
                Format(Sub(s) s.Alignment.Horizontal = HAligns(CInt(value)))
            End Set
        End Property

        Public Property VerticalAlignment As Object
            Get
                Dim v = TopLeftStyle().Alignment.Vertical
                Return VAligns.First(Function(kv) kv.Value = v).Key
            End Get
            Set(value As Object)
                Format(Sub(s) s.Alignment.Vertical = VAligns(CInt(value)))
            End Set
        End Property

        '---------------------------------------------------------------- rows and columns

        ' Rows for a row list or whole rows, columns for a column list or whole columns; Excel
        ' refuses row/column operations on other blocks.
        Private Function OnRows(b As Area) As Boolean
            If kind = RangeKind.Rows Then Return True
            If kind = RangeKind.Columns Then Return False
            If b.WholeRows Then Return True
            If b.WholeCols Then Return False
            Throw New InvalidOperationException("This operation needs whole rows or columns.")
        End Function

        ' True / False when all / none of the rows (or columns) are hidden, otherwise Null.
        Public Property Hidden As Object
            Get
                Dim b = First
                Dim rows = OnRows(b)
                Dim n = If(rows, XL.Rows().Count(Function(r) r.IsHidden AndAlso r.RowNumber() >= b.R1 AndAlso r.RowNumber() <= b.R2),
                              XL.Columns().Count(Function(c) c.IsHidden AndAlso c.ColumnNumber() >= b.C1 AndAlso c.ColumnNumber() <= b.C2))
                If n = 0 Then Return False
                If n = If(rows, b.Rows, b.Cols) Then Return True
                Return DBNull.Value
            End Get
            Set(value As Object)
                Sheet.Touch()
                Dim hide = CBool(value)
                For Each b In Blocks
                    If OnRows(b) Then
                        If hide Then
                            Dim c = Clip(b)
                            If c IsNot Nothing Then XL.Rows(b.R1, c.Value.R2).Hide()
                        Else
                            For Each r In XL.Rows().Where(Function(x) x.IsHidden AndAlso x.RowNumber() >= b.R1 AndAlso x.RowNumber() <= b.R2)
                                r.Unhide()
                            Next
                        End If
                    ElseIf hide Then
                        XL.Columns(b.C1, b.C2).Hide()
                    Else
                        XL.Columns(b.C1, b.C2).Unhide()
                    End If
                Next
            End Set
        End Property

        ' In characters; 0 for a hidden column; Null when the columns differ.
        Public Property ColumnWidth As Object
            Get
                Dim b = First
                Dim w = ColumnChars(b.C1)
                For c = b.C1 + 1 To b.C2
                    If ColumnChars(c) <> w Then Return DBNull.Value
                Next
                Return w
            End Get
            Set(value As Object)
                Sheet.Touch()
                For Each b In Blocks
                    XL.Columns(b.C1, b.C2).Width = CDbl(value)
                Next
            End Set
        End Property

        Private Function ColumnChars(c As Integer) As Double
            Dim col = XL.Column(c)
            Return If(col.IsHidden, 0, col.Width)
        End Function

        ' In points; 0 for a hidden row; Null when the rows differ.
        Public Property RowHeight As Object
            Get
                Dim b = If(Clip(First), First)
                Dim h = RowPoints(b.R1)
                For r = b.R1 + 1 To b.R2
                    If RowPoints(r) <> h Then Return DBNull.Value
                Next
                Return h
            End Get
            Set(value As Object)
                Sheet.Touch()
                For Each b In Blocks
                    Dim c = Clip(b)
                    If c IsNot Nothing Then XL.Rows(b.R1, c.Value.R2).Height = CDbl(value)
                Next
            End Set
        End Property

        Private Function RowPoints(r As Integer) As Double
            Dim row = XL.Row(r)
            Return If(row.IsHidden, 0, row.Height)
        End Function

        ' Position and size in points, from the column widths and row heights.
        Public ReadOnly Property Left As Object
            Get
                Return Sheet.ColumnsWidth(1, First.C1 - 1)
            End Get
        End Property

        Public ReadOnly Property Top As Object
            Get
                Return Sheet.RowsHeight(1, First.R1 - 1)
            End Get
        End Property

        Public ReadOnly Property Width As Object
            Get
                Return Sheet.ColumnsWidth(First.C1, First.C2)
            End Get
        End Property

        Public ReadOnly Property Height As Object
            Get
                Return Sheet.RowsHeight(First.R1, First.R2)
            End Get
        End Property

        ' One outline level more (Group) or less (Ungroup) for the rows or columns.
        Public Function Group() As Object
            Outline(True)
            Return True
        End Function

        Public Function Ungroup() As Object
            Outline(False)
            Return True
        End Function

        Private Sub Outline(deeper As Boolean)
            Sheet.Touch()
            Dim b = First
            If OnRows(b) Then
                Dim c = Clip(b)
                If c Is Nothing Then Exit Sub
                Dim rows = XL.Rows(b.R1, c.Value.R2)
                If deeper Then rows.Group() Else rows.Ungroup()
            ElseIf deeper Then
                XL.Columns(b.C1, b.C2).Group()
            Else
                XL.Columns(b.C1, b.C2).Ungroup()
            End If
        End Sub

        ' Removes the outline of the rows and columns of the range; hidden ones stay hidden.
        Public Function ClearOutline() As Object
            Sheet.Touch()
            For Each b In Blocks
                For Each r In XL.Rows().Where(Function(x) x.OutlineLevel > 0 AndAlso x.RowNumber() >= b.R1 AndAlso x.RowNumber() <= b.R2)
                    r.OutlineLevel = 0
                Next
                For Each c In XL.Columns().Where(Function(x) x.OutlineLevel > 0 AndAlso x.ColumnNumber() >= b.C1 AndAlso x.ColumnNumber() <= b.C2)
                    c.OutlineLevel = 0
                Next
            Next
            Return True
        End Function

        ' Whole rows (columns) insert new ones above (left of) the first, formatted like the row
        ' above; other blocks shift cells down, or right with shift xlShiftToRight.
        Public Function Insert(Optional shift As Object = Nothing, Optional copyOrigin As Object = Nothing) As Object
            Sheet.GrowLocks()
            Sheet.Touch()
            Dim b = First
            If b.WholeRows AndAlso kind <> RangeKind.Columns Then
                XL.Row(b.R1).InsertRowsAbove(b.Rows)
            ElseIf b.WholeCols Then
                XL.Column(b.C1).InsertColumnsBefore(b.Cols)
            ElseIf Not Omitted(shift) AndAlso CInt(shift) = -4161 Then
                XRange(b).InsertColumnsBefore(b.Cols)
            Else
                XRange(b).InsertRowsAbove(b.Rows)
            End If
            Sheet.LocksSet()
            Return True
        End Function

        ' Whole rows (columns) are removed and the ones below (right) move up (left); other blocks
        ' shift cells up, or left with shift xlShiftToLeft.
        Public Function Delete(Optional shift As Object = Nothing) As Object
            Sheet.GrowLocks()
            Sheet.Touch()
            Dim b = First
            If b.WholeRows AndAlso kind <> RangeKind.Columns Then
                XL.Rows(b.R1, b.R2).Delete()
            ElseIf b.WholeCols Then
                XL.Columns(b.C1, b.C2).Delete()
            Else
                XRange(b).Delete(If(Not Omitted(shift) AndAlso CInt(shift) = -4159, XLShiftDeletedCells.ShiftCellsLeft, XLShiftDeletedCells.ShiftCellsUp))
            End If
            Sheet.LocksSet()
            Return True
        End Function

        Public Function ClearContents() As Object
            ClearWith(XLClearOptions.Contents)
            Return True
        End Function

        ' Contents and formats.
        Public Function Clear() As Object
            ClearWith(XLClearOptions.Contents Or XLClearOptions.NormalFormats)
            Return True
        End Function

        Private Sub ClearWith(options As XLClearOptions)
            Sheet.Touch()
            For Each b In Blocks
                Dim c = Clip(b)
                If c IsNot Nothing Then XRange(c.Value).Clear(options)
            Next
        End Sub

        '---------------------------------------------------------------- copy and paste

        ' With a destination: values, formulas (moved relatively), formats, merges and validation
        ' go to the block starting at its top-left cell. Without: Excel's copy mode, with the range
        ' on the clipboard as Excel's "Link" data.
        Public Function Copy(Optional destination As Object = Nothing) As Object
            Dim target = TryCast(destination, Range)
            If target Is Nothing Then
                Dim host = Sheet.Parent.Host
                host.CopySource = Me
                host.CutMode = XlCutCopyMode.xlCopy
                LinkClipboard.Put("[" & Sheet.Parent.Name & "]" & Sheet.Name, AddressText(True))
                Return True
            End If
            target.Sheet.GrowLocks()
            target.Sheet.Touch()
            Dim a = First, r = target.First.R1, c = target.First.C1
            If target.Sheet IsNot Sheet OrElse (r <= a.R1 AndAlso c <= a.C1) Then
                target.XL.Cell(r, c).CopyFrom(XRange(First))
            ElseIf r > a.R1 Then
                ' An overlapping block further down is copied from its last row up, as Excel's result.
                For i = a.Rows - 1 To 0 Step -1
                    target.XL.Cell(r + i, c).CopyFrom(XL.Range(a.R1 + i, a.C1, a.R1 + i, a.C2))
                Next
            Else
                For j = a.Cols - 1 To 0 Step -1
                    target.XL.Cell(r, c + j).CopyFrom(XL.Range(a.R1, a.C1 + j, a.R2, a.C1 + j))
                Next
            End If
            target.Sheet.LocksSet()
            Return True
        End Function

        ' Pastes the range copied last at the top-left cell: its values (formula results) with
        ' xlPasteValues, everything otherwise.
        Public Function PasteSpecial(Optional paste As XlPasteType = XlPasteType.xlPasteAll) As Object
            Dim source = Sheet.Parent.Host.CopySource
            If source Is Nothing OrElse Sheet.Parent.Host.CutMode = 0 Then Throw New InvalidOperationException("PasteSpecial method of Range class failed")
            If paste <> XlPasteType.xlPasteValues Then Return source.Copy(Me)
            Sheet.Touch()
            Dim a = source.First
            For i = 0 To a.Rows - 1
                For j = 0 To a.Cols - 1
                    XL.Cell(First.R1 + i, First.C1 + j).Value = RawValue(source.XL.Cell(a.R1 + i, a.C1 + j))
                Next
            Next
            Return True
        End Function

    End Class

End Namespace
