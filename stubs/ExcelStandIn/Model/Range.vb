' Stand-in for NetOffice.ExcelApi.Range (a block of cells, a list of rows or a list of columns of a
' worksheet): addressing, values and formulas with Excel's rules. Range.FormatsAndEdits.vb holds
' formats and the row/column operations.
Imports System.Globalization
Imports System.Linq
Imports System.Text.RegularExpressions
Imports ClosedXML.Excel
Imports NetOffice.ExcelApi.Enums

Namespace NetOffice.ExcelApi

    ' What Item(i), Count and For Each count: cells (across, then down), rows or columns.
    Friend Enum RangeKind
        Cells
        Rows
        Columns
    End Enum

    ' One rectangular block of cells, 1-based and inclusive.
    Friend Structure Area
        Friend Const MaxRow As Integer = 1048576
        Friend Const MaxCol As Integer = 16384
        ' What makes a cell part of the used range: contents, formats, merges.
        Friend Const UsedOptions As XLCellsUsedOptions = XLCellsUsedOptions.Contents Or XLCellsUsedOptions.NormalFormats Or XLCellsUsedOptions.MergedRanges
        Friend Shared ReadOnly Sheet As New Area(1, 1, MaxRow, MaxCol)

        Friend ReadOnly R1, C1, R2, C2 As Integer

        Friend Sub New(r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer)
            Me.R1 = Math.Min(r1, r2) : Me.R2 = Math.Max(r1, r2)
            Me.C1 = Math.Min(c1, c2) : Me.C2 = Math.Max(c1, c2)
            If Me.R1 < 1 OrElse Me.C1 < 1 OrElse Me.R2 > MaxRow OrElse Me.C2 > MaxCol Then
                Throw New ArgumentException("Application-defined or object-defined error")
            End If
        End Sub

        Friend ReadOnly Property Rows As Integer
            Get
                Return R2 - R1 + 1
            End Get
        End Property

        Friend ReadOnly Property Cols As Integer
            Get
                Return C2 - C1 + 1
            End Get
        End Property

        Friend ReadOnly Property WholeRows As Boolean
            Get
                Return C1 = 1 AndAlso C2 = MaxCol
            End Get
        End Property

        Friend ReadOnly Property WholeCols As Boolean
            Get
                Return R1 = 1 AndAlso R2 = MaxRow
            End Get
        End Property

        Friend Shared Function [Of](r As IXLRangeBase) As Area
            Dim a = r.RangeAddress
            Return New Area(a.FirstAddress.RowNumber, a.FirstAddress.ColumnNumber, a.LastAddress.RowNumber, a.LastAddress.ColumnNumber)
        End Function

        Private Shared ReadOnly EndPattern As New Regex("^\$?([A-Za-z]{1,3})?\$?([0-9]{1,7})?$")

        ' "A1", "$A$1:$B$2", "E:H", "3:5", areas joined by ","; with lines also "E", "$K", "3".
        ' Nothing when the text is not an address.
        Friend Shared Function Parse(text As String, Optional lines As Boolean = False) As Area()
            Dim result As New List(Of Area)
            For Each part In text.Split(","c)
                Dim ends = part.Split(":"c)
                If ends.Length > 2 Then Return Nothing
                Dim p = Point(ends(0)), q = Point(ends(ends.Length - 1))
                If p Is Nothing OrElse q Is Nothing Then Return Nothing
                If p(0) > 0 AndAlso p(1) > 0 AndAlso q(0) > 0 AndAlso q(1) > 0 Then
                    result.Add(New Area(p(0), p(1), q(0), q(1)))
                ElseIf ends.Length = 1 AndAlso Not lines Then
                    Return Nothing
                ElseIf p(1) = 0 AndAlso q(1) = 0 Then
                    result.Add(New Area(p(0), 1, q(0), MaxCol))
                ElseIf p(0) = 0 AndAlso q(0) = 0 Then
                    result.Add(New Area(1, p(1), MaxRow, q(1)))
                Else
                    Return Nothing
                End If
            Next
            Return result.ToArray()
        End Function

        ' {row, column} of one end of an address, 0 for the missing part.
        Private Shared Function Point(text As String) As Integer()
            Dim m = EndPattern.Match(text.Trim())
            If Not m.Success OrElse (Not m.Groups(1).Success AndAlso Not m.Groups(2).Success) Then Return Nothing
            Dim col = If(m.Groups(1).Success, XLHelper.GetColumnNumberFromLetter(m.Groups(1).Value), 0)
            Dim row = If(m.Groups(2).Success, CInt(m.Groups(2).Value), 0)
            If col > MaxCol OrElse row > MaxRow OrElse (m.Groups(2).Success AndAlso row = 0) Then Return Nothing
            Return {row, col}
        End Function
    End Structure

    Partial Public Class Range
        Inherits NetOffice.COMObject
        Implements IEnumerable

        Private ReadOnly kind As RangeKind

        Friend ReadOnly Property Sheet As Worksheet
        Friend ReadOnly Property Blocks As Area()

        Friend Sub New(sheet As Worksheet, kind As RangeKind, ParamArray blocks As Area())
            Me.Sheet = sheet
            Me.kind = kind
            Me.Blocks = blocks
        End Sub

        ' One ClosedXML range per area (Union makes several).
        Friend ReadOnly Property Areas As List(Of IXLRange)
            Get
                Return Blocks.Select(Function(b) XL.Range(b.R1, b.C1, b.R2, b.C2)).ToList()
            End Get
        End Property

        Private ReadOnly Property XL As IXLWorksheet
            Get
                Return Sheet.XL
            End Get
        End Property

        Private ReadOnly Property First As Area
            Get
                Return Blocks(0)
            End Get
        End Property

        Private Function Cell(r As Integer, c As Integer) As Range
            Return New Range(Sheet, RangeKind.Cells, New Area(r, c, r, c))
        End Function

        Private Function XRange(a As Area) As IXLRange
            Return XL.Range(a.R1, a.C1, a.R2, a.C2)
        End Function

        ' The part of a block that can hold anything: a block reaching the last row or column is
        ' cut at the sheet's used extent, so whole rows and columns are never walked cell by cell.
        Friend Function Clip(a As Area) As Area?
            If a.R2 < Area.MaxRow AndAlso a.C2 < Area.MaxCol Then Return a
            Dim e = Sheet.Extent()
            Dim r2 = If(a.R2 = Area.MaxRow, e.R2, a.R2)
            Dim c2 = If(a.C2 = Area.MaxCol, e.C2, a.C2)
            If r2 < a.R1 OrElse c2 < a.C1 Then Return Nothing
            Return New Area(a.R1, a.C1, r2, c2)
        End Function

        Private Shared Function Omitted(arg As Object) As Boolean
            Return arg Is Nothing OrElse TypeOf arg Is Reflection.Missing
        End Function

        '---------------------------------------------------------------- addressing

        ' (row, column) relative to the top-left cell; (i) counts cells across then down, or rows /
        ' columns of a row or column list; a String picks columns ("E:H", "$K") or rows ("3:5").
        Default Public ReadOnly Property Item(rowIndex As Object, Optional columnIndex As Object = Nothing) As Range
            Get
                Dim a = First
                If Omitted(columnIndex) Then
                    If TypeOf rowIndex Is String Then Return Lines(CStr(rowIndex))
                    Dim i = CInt(rowIndex)
                    Select Case kind
                        Case RangeKind.Rows : Return New Range(Sheet, RangeKind.Rows, New Area(a.R1 + i - 1, a.C1, a.R1 + i - 1, a.C2))
                        Case RangeKind.Columns : Return New Range(Sheet, RangeKind.Columns, New Area(a.R1, a.C1 + i - 1, a.R2, a.C1 + i - 1))
                    End Select
                    Return Cell(a.R1 + (i - 1) \ a.Cols, a.C1 + (i - 1) Mod a.Cols)
                End If
                Dim c = If(TypeOf columnIndex Is String, XLHelper.GetColumnNumberFromLetter(CStr(columnIndex)), CInt(columnIndex))
                Return Cell(a.R1 + CInt(rowIndex) - 1, a.C1 + c - 1)
            End Get
        End Property

        Private Function Lines(text As String) As Range
            Dim p = Area.Parse(text, True)
            If p Is Nothing Then Throw New ArgumentException("Application-defined or object-defined error: " & text)
            Dim a = First, b = p(0)
            Select Case kind
                Case RangeKind.Columns : Return New Range(Sheet, kind, New Area(a.R1, a.C1 + b.C1 - 1, a.R2, a.C1 + b.C2 - 1))
                Case RangeKind.Rows : Return New Range(Sheet, kind, New Area(a.R1 + b.R1 - 1, a.C1, a.R1 + b.R2 - 1, a.C2))
            End Select
            Return New Range(Sheet, RangeKind.Cells, p)
        End Function

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Sheet, RangeKind.Cells, Blocks)
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Sheet, RangeKind.Rows, First)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Sheet, RangeKind.Columns, First)
            End Get
        End Property

        Public ReadOnly Property EntireRow As Range
            Get
                Return New Range(Sheet, RangeKind.Rows, Blocks.Select(Function(b) New Area(b.R1, 1, b.R2, Area.MaxCol)).ToArray())
            End Get
        End Property

        Public ReadOnly Property EntireColumn As Range
            Get
                Return New Range(Sheet, RangeKind.Columns, Blocks.Select(Function(b) New Area(1, b.C1, Area.MaxRow, b.C2)).ToArray())
            End Get
        End Property

        ' The merged block holding the top-left cell, or that cell.
        Public ReadOnly Property MergeArea As Range
            Get
                Dim m = XL.Cell(First.R1, First.C1).MergedRange()
                Return If(m Is Nothing, Cell(First.R1, First.C1), New Range(Sheet, RangeKind.Cells, Area.Of(m)))
            End Get
        End Property

        Public ReadOnly Property Row As Integer
            Get
                Return First.R1
            End Get
        End Property

        Public ReadOnly Property Column As Integer
            Get
                Return First.C1
            End Get
        End Property

        ' Cells of all areas, or rows / columns of the first area for row and column lists; the
        ' cells of a whole sheet overflow, as in Excel.
        Public ReadOnly Property Count As Integer
            Get
                Select Case kind
                    Case RangeKind.Rows : Return First.Rows
                    Case RangeKind.Columns : Return First.Cols
                End Select
                Return CInt(Blocks.Sum(Function(b) CLng(b.Rows) * b.Cols))
            End Get
        End Property

        ' "$A$1", "$A$1:$B$2", "$E:$H", "$3:$5"; areas joined by ",".
        Public ReadOnly Property Address As String
            Get
                Return AddressText(False)
            End Get
        End Property

        ' The address in A1 or R1C1 ("R1C1", "R1C1:R2C2", "R3:R5", "C5:C8") form.
        Friend Function AddressText(r1c1 As Boolean) As String
            Return String.Join(",", Blocks.Select(Function(b) BlockAddress(b, r1c1)))
        End Function

        Private Shared Function BlockAddress(b As Area, r1c1 As Boolean) As String
            Dim col = Function(n As Integer) XLHelper.GetColumnLetterFromNumber(n, False)
            If b.WholeRows Then
                If r1c1 Then Return "R" & b.R1 & If(b.R2 = b.R1, "", ":R" & b.R2)
                Return "$" & b.R1 & ":$" & b.R2
            ElseIf b.WholeCols Then
                If r1c1 Then Return "C" & b.C1 & If(b.C2 = b.C1, "", ":C" & b.C2)
                Return "$" & col(b.C1) & ":$" & col(b.C2)
            End If
            Dim p1 = If(r1c1, "R" & b.R1 & "C" & b.C1, "$" & col(b.C1) & "$" & b.R1)
            If b.R1 = b.R2 AndAlso b.C1 = b.C2 Then Return p1
            Return p1 & ":" & If(r1c1, "R" & b.R2 & "C" & b.C2, "$" & col(b.C2) & "$" & b.R2)
        End Function

        ' For Each: cells across then down, or the rows / columns of a row or column list (cut at
        ' the used extent).
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim items As New List(Of Range)
            For Each b In Blocks
                Dim c = Clip(b)
                If c Is Nothing Then Continue For
                Dim a = c.Value
                Select Case kind
                    Case RangeKind.Rows
                        For r = a.R1 To a.R2
                            items.Add(New Range(Sheet, kind, New Area(r, b.C1, r, b.C2)))
                        Next
                    Case RangeKind.Columns
                        For k = a.C1 To a.C2
                            items.Add(New Range(Sheet, kind, New Area(b.R1, k, b.R2, k)))
                        Next
                    Case Else
                        For r = a.R1 To a.R2
                            For k = a.C1 To a.C2
                                items.Add(Cell(r, k))
                            Next
                        Next
                End Select
            Next
            Return items.GetEnumerator()
        End Function

        Public Function [Select]() As Object
            Sheet.Selection = New Range(Sheet, RangeKind.Cells, Blocks)
            Return True
        End Function

        '---------------------------------------------------------------- values

        ' One cell: Nothing (blank), Double, String, Boolean, Date (date-formatted), or an error
        ' code; several cells: a 1-based Object(,) of the first area.
        Public Property Value As Object
            Get
                Dim a = First
                If a.Rows = 1 AndAlso a.Cols = 1 Then Return CellValue(XL.Cell(a.R1, a.C1))
                Dim c = If(Clip(a), New Area(a.R1, a.C1, a.R1, a.C1))
                Dim result = CType(Array.CreateInstance(GetType(Object), {c.Rows, c.Cols}, {1, 1}), Object(,))
                For Each x In XRange(c).CellsUsed(XLCellsUsedOptions.Contents)
                    result(x.Address.RowNumber - c.R1 + 1, x.Address.ColumnNumber - c.C1 + 1) = CellValue(x)
                Next
                Return result
            End Get
            Set(value As Object)
                Sheet.Touch()
                Dim arr = TryCast(value, Array)
                For Each b In Blocks
                    Dim c = Clip(b)
                    If c Is Nothing Then Continue For
                    If arr Is Nothing OrElse arr.Rank > 2 Then
                        If Omitted(value) Then XRange(c.Value).Clear(XLClearOptions.Contents) : Continue For
                        For Each x In XRange(c.Value).Cells()
                            SetCell(x, value)
                        Next
                    Else
                        Fill(c.Value, arr)
                    End If
                Next
            End Set
        End Property

        ' An array fills the block from its first element; a 1-D array fills every row alike;
        ' cells beyond the array get #N/A, as in Excel.
        Private Sub Fill(a As Area, arr As Array)
            Dim two = arr.Rank = 2
            Dim n = If(two, arr.GetLength(0), 1), m = arr.GetLength(arr.Rank - 1)
            Dim lb0 = arr.GetLowerBound(0), lb1 = arr.GetLowerBound(arr.Rank - 1)
            Dim objs = TryCast(arr, Object(,))
            For i = 0 To a.Rows - 1
                For j = 0 To a.Cols - 1
                    Dim x = XL.Cell(a.R1 + i, a.C1 + j)
                    If (two AndAlso i >= n) OrElse j >= m Then
                        x.Value = XLError.NoValueAvailable
                    ElseIf objs IsNot Nothing Then
                        SetCell(x, objs(lb0 + i, lb1 + j))
                    Else
                        SetCell(x, If(two, arr.GetValue(lb0 + i, lb1 + j), arr.GetValue(lb1 + j)))
                    End If
                Next
            Next
        End Sub

        ' "=..." for a formula, otherwise the constant as text.
        Public Property Formula As Object
            Get
                Dim x = XL.Cell(First.R1, First.C1)
                If x.HasFormula Then Return "=" & x.FormulaA1
                Return If(CStr(CellValue(x)), "")
            End Get
            Set(value As Object)
                Me.Value = value
            End Set
        End Property

        ' True / False when all / none of the cells have a formula, otherwise Null.
        Public ReadOnly Property HasFormula As Object
            Get
                Dim c = If(Clip(First), New Area(First.R1, First.C1, First.R1, First.C1))
                Dim n = XRange(c).CellsUsed(XLCellsUsedOptions.Contents).Count(Function(x) x.HasFormula)
                If n = 0 Then Return False
                If n = CLng(c.Rows) * c.Cols Then Return True
                Return DBNull.Value
            End Get
        End Property

        ' The value of a cell; a formula that ClosedXML can't evaluate gives its cached result.
        Friend Shared Function RawValue(x As IXLCell) As XLCellValue
            If Not x.HasFormula Then Return x.Value
            Try
                Return x.Value
            Catch ex As Exception
                Return x.CachedValue
            End Try
        End Function

        Friend Shared Function CellValue(x As IXLCell) As Object
            Dim v As XLCellValue = RawValue(x)
            Select Case v.Type
                Case XLDataType.Blank : Return Nothing
                Case XLDataType.Boolean : Return v.GetBoolean()
                Case XLDataType.Text : Return v.GetText()
                Case XLDataType.DateTime : Return v.GetDateTime()
                Case XLDataType.TimeSpan : Return Date.FromOADate(v.GetTimeSpan().TotalDays)
                Case XLDataType.Number
                    Dim d = v.GetNumber()
                    If IsDateFormat(x.Style.NumberFormat) AndAlso d > -657435 AndAlso d < 2958466 Then Return Date.FromOADate(d)
                    Return d
            End Select
            ' Excel's CVErr codes (#DIV/0! = 2007 ...) as the Int32 the interop gives.
            Dim codes = {XLError.NullValue, XLError.DivisionByZero, XLError.IncompatibleValue, XLError.CellReference,
                         XLError.NameNotRecognized, XLError.NumberInvalid, XLError.NoValueAvailable}
            Dim numbers = {2000, 2007, 2015, 2023, 2029, 2036, 2042}
            Return -2146828288 + numbers(Array.IndexOf(codes, v.GetError()))
        End Function

        ' Writes one value as Excel does: Nothing clears, a String is read like typed input
        ' ("=..." formula, "'..." text, numbers, percentages, TRUE/FALSE, dates) unless the cell
        ' is formatted as text, a Date gets a date format on a General cell.
        Friend Shared Sub SetCell(x As IXLCell, v As Object)
            If Omitted(v) OrElse TypeOf v Is DBNull Then
                x.Value = Blank.Value
                Return
            End If
            Select Case Type.GetTypeCode(v.GetType())
                Case TypeCode.String : SetText(x, CStr(v))
                Case TypeCode.Boolean : x.Value = CBool(v)
                Case TypeCode.DateTime : x.Value = CDate(v)
                Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32,
                     TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                    x.Value = CDbl(v)
                Case Else : SetText(x, v.ToString())
            End Select
        End Sub

        Private Shared ReadOnly DatePattern As New Regex("^(\d{4}[/-]\d{1,2}[/-]\d{1,2}|\d{1,2}[/-]\d{1,2}[/-]\d{2,4})( \d{1,2}:\d{2}(:\d{2})?)?$")

        Private Shared Sub SetText(x As IXLCell, s As String)
            If s.Length > 1 AndAlso s(0) = "="c Then
                x.FormulaA1 = s.Substring(1)
                Return
            ElseIf s = "" Then
                x.Value = Blank.Value
                Return
            End If
            Dim nf = x.Style.NumberFormat
            If nf.Format = "@" OrElse nf.NumberFormatId = 49 Then
                x.Value = s
                Return
            ElseIf s(0) = "'"c Then
                x.Value = s.Substring(1)
                x.Style.IncludeQuotePrefix = True
                Return
            End If
            Dim t = s.Trim(), d As Double, dt As Date
            Dim digits = t.IndexOfAny("0123456789".ToCharArray()) >= 0
            If String.Equals(t, "TRUE", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(t, "FALSE", StringComparison.OrdinalIgnoreCase) Then
                x.Value = (t.ToUpperInvariant() = "TRUE")
            ElseIf digits AndAlso Double.TryParse(t, NumberStyles.Float, CultureInfo.CurrentCulture, d) Then
                x.Value = d
            ElseIf digits AndAlso t.EndsWith("%") AndAlso Double.TryParse(t.TrimEnd("%"c), NumberStyles.Float, CultureInfo.CurrentCulture, d) Then
                x.Value = d / 100
                If nf.NumberFormatId = 0 AndAlso String.IsNullOrEmpty(nf.Format) Then
                    x.Style.NumberFormat.NumberFormatId = If(t.Contains(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator), 10, 9)
                End If
            ElseIf DatePattern.IsMatch(t) AndAlso Date.TryParse(t, CultureInfo.CurrentCulture, DateTimeStyles.None, dt) Then
                x.Value = dt
            Else
                x.Value = s
            End If
        End Sub

        Private Shared ReadOnly dateFormats As New Dictionary(Of String, Boolean)

        ' Date and time formats (built-in ids or codes with d, m, y, h or s outside quotes).
        Friend Shared Function IsDateFormat(nf As IXLNumberFormat) As Boolean
            Dim f = nf.Format
            If String.IsNullOrEmpty(f) Then
                Dim id = nf.NumberFormatId
                Return (id >= 14 AndAlso id <= 22) OrElse (id >= 27 AndAlso id <= 36) OrElse (id >= 45 AndAlso id <= 47) OrElse (id >= 50 AndAlso id <= 58)
            End If
            Dim known As Boolean
            SyncLock dateFormats
                If dateFormats.TryGetValue(f, known) Then Return known
                Dim bare = Regex.Replace(f.Split(";"c)(0), """[^""]*""|\\.|_.|\*.|\[[^\]]*\]", "").ToLowerInvariant()
                known = bare <> "general" AndAlso bare.IndexOfAny("dmyhs".ToCharArray()) >= 0
                dateFormats(f) = known
            End SyncLock
            Return known
        End Function

        '---------------------------------------------------------------- searching

        ' Excel's Ctrl+arrow from the top-left cell: inside a run of filled cells to the end of the
        ' run, otherwise to the next filled cell, or to the edge of the sheet.
        Public Function [End](direction As XlDirection) As Range
            Dim r = First.R1, c = First.C1
            If direction = XlDirection.xlUp OrElse direction = XlDirection.xlDown Then
                Dim filled = FilledLines(XL.Range(1, c, Area.MaxRow, c), Function(x) x.Address.RowNumber)
                Return Cell(Jump(filled, r, If(direction = XlDirection.xlUp, -1, 1), Area.MaxRow), c)
            End If
            Dim across = FilledLines(XL.Range(r, 1, r, Area.MaxCol), Function(x) x.Address.ColumnNumber)
            Return Cell(r, Jump(across, c, If(direction = XlDirection.xlToLeft, -1, 1), Area.MaxCol))
        End Function

        Private Shared Function FilledLines(line As IXLRange, index As Func(Of IXLCell, Integer)) As HashSet(Of Integer)
            Return New HashSet(Of Integer)(line.CellsUsed(XLCellsUsedOptions.Contents).Where(Function(x) x.HasFormula OrElse Not x.Value.IsBlank).Select(index))
        End Function

        Private Shared Function Jump(filled As HashSet(Of Integer), start As Integer, stepBy As Integer, last As Integer) As Integer
            Dim edge = If(stepBy < 0, 1, last)
            If start = edge Then Return start
            If filled.Contains(start) AndAlso filled.Contains(start + stepBy) Then
                Dim k = start
                While k <> edge AndAlso filled.Contains(k + stepBy)
                    k += stepBy
                End While
                Return k
            End If
            Dim ahead = filled.Where(Function(x) If(stepBy < 0, x < start, x > start)).ToList()
            If ahead.Count = 0 Then Return edge
            Return If(stepBy < 0, ahead.Max(), ahead.Min())
        End Function

        ' The first cell after 'after' (default: the top-left cell), by rows and wrapping around,
        ' whose formula or constant matches what (whole or part, ignoring case); Nothing if none.
        Public Function Find(what As Object, Optional after As Object = Nothing, Optional lookIn As Object = Nothing, Optional lookAt As Object = Nothing) As Range
            Dim key = If(CStr(what), "")
            Dim whole = Not Omitted(lookAt) AndAlso CInt(lookAt) = XlLookAt.xlWhole
            Dim c = Clip(First)
            If c Is Nothing Then Return Nothing
            Dim hits = XRange(c.Value).CellsUsed(XLCellsUsedOptions.Contents).Where(
                Function(x)
                    Dim t = If(x.HasFormula, "=" & x.FormulaA1, If(CStr(CellValue(x)), ""))
                    Return If(whole, String.Equals(t, key, StringComparison.OrdinalIgnoreCase), t.IndexOf(key, StringComparison.OrdinalIgnoreCase) >= 0)
                End Function).Select(Function(x) x.Address).OrderBy(Function(p) p.RowNumber).ThenBy(Function(p) p.ColumnNumber).ToList()
            If hits.Count = 0 Then Return Nothing
            Dim start = If(TypeOf after Is Range, DirectCast(after, Range).First, First)
            Dim hit = hits.FirstOrDefault(Function(p) p.RowNumber > start.R1 OrElse (p.RowNumber = start.R1 AndAlso p.ColumnNumber > start.C1))
            If hit Is Nothing Then hit = hits(0)
            Return Cell(hit.RowNumber, hit.ColumnNumber)
        End Function

        ' Sorts the rows of the first area by up to three key columns (Ranges or addresses); header
        ' xlYes leaves the first row in place. Positional arguments land as Excel's parameter list
        ' says: key1, order1, key2, type, order2, key3, order3, header, orderCustom, matchCase,
        ' orientation, sortMethod.
        Public Function Sort(Optional key1 As Object = Nothing, Optional order1 As Object = Nothing, Optional key2 As Object = Nothing,
                             Optional type As Object = Nothing, Optional order2 As Object = Nothing, Optional key3 As Object = Nothing,
                             Optional order3 As Object = Nothing, Optional header As Object = Nothing, Optional orderCustom As Object = Nothing,
                             Optional matchCase As Object = Nothing, Optional orientation As Object = Nothing, Optional sortMethod As Object = Nothing) As Object
            Sheet.Touch()
            Dim a = First
            Dim top = If(Not Omitted(header) AndAlso CInt(header) = XlYesNoGuess.xlYes, a.R1 + 1, a.R1)
            If top > a.R2 Then Return True
            Dim target = XL.Range(top, a.C1, a.R2, a.C2)
            target.SortColumns.Clear()
            Dim keys = {key1, key2, key3}, orders = {order1, order2, order3}
            For i = 0 To 2
                Dim k = TryCast(keys(i), Range)
                If k Is Nothing AndAlso TypeOf keys(i) Is String Then k = Sheet.Range(keys(i))
                If k Is Nothing Then Continue For
                Dim order = If(Not Omitted(orders(i)) AndAlso CInt(orders(i)) = Enums.XlSortOrder.xlDescending, ClosedXML.Excel.XLSortOrder.Descending, ClosedXML.Excel.XLSortOrder.Ascending)
                target.SortColumns.Add(k.Column - a.C1 + 1, order, True, Workbook.Flag(matchCase, False))
            Next
            If target.SortColumns.Count() > 0 Then target.Sort()
            Return True
        End Function

    End Class

End Namespace
