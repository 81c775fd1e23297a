' Stand-in for NetOffice.ExcelApi.Worksheet (one sheet of the workbook): a ClosedXML worksheet with
' Excel's selection, protection, visibility, outline and geometry rules.
Imports System.Linq
Imports ClosedXML.Excel
Imports NetOffice.ExcelApi.Enums

Namespace NetOffice.ExcelApi

    Public Class Worksheet
        Inherits NetOffice.COMObject

        Private shapeList As Shapes
        Private version As Integer
        Private geometryVersion As Integer = -1
        Private rowPoints, colPoints As Dictionary(Of Integer, Double)

        Friend ReadOnly Property XL As IXLWorksheet
        Public ReadOnly Property Parent As Workbook
        Friend Property Selection As Range
        Friend Property UserInterfaceOnly As Boolean
        Public Property EnableOutlining As Boolean

        Friend Sub New(book As Workbook, sheet As IXLWorksheet)
            Parent = book
            XL = sheet
            Selection = New Range(Me, RangeKind.Cells, New Area(1, 1, 1, 1))
        End Sub

        ' Every change made by code goes through here: the workbook is no longer saved.
        Friend Sub Touch()
            version += 1
            Parent.Changes += 1
            Parent.Saved = False
        End Sub

        Public Property Name As String
            Get
                Return XL.Name
            End Get
            Set(value As String)
                XL.Name = value
                Touch()
            End Set
        End Property

        Public Sub Activate()
            Parent.ActivateSheet(Me)
        End Sub

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me, RangeKind.Cells, Area.Sheet)
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Me, RangeKind.Rows, Area.Sheet)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Me, RangeKind.Columns, Area.Sheet)
            End Get
        End Property

        ' cell1: an address ("A1", "$A$3:$K$9", "E:H", "3:5", areas joined by ","), a defined name
        ' (sheet- or workbook-scoped, referring to this sheet) or a Range; with cell2 the smallest
        ' block holding both.
        Public Function Range(cell1 As Object, Optional cell2 As Object = Nothing) As Range
            Dim first = Resolve(cell1)
            If cell2 Is Nothing OrElse TypeOf cell2 Is Reflection.Missing Then Return New Range(Me, RangeKind.Cells, first)
            Dim all = first.Concat(Resolve(cell2)).ToArray()
            Return New Range(Me, RangeKind.Cells, New Area(all.Min(Function(a) a.R1), all.Min(Function(a) a.C1), all.Max(Function(a) a.R2), all.Max(Function(a) a.C2)))
        End Function

        Private Function Resolve(cell As Object) As Area()
            Dim r = TryCast(cell, Range)
            If r IsNot Nothing Then Return r.Blocks
            Dim text = CStr(cell)
            Dim parsed = Area.Parse(text)
            If parsed IsNot Nothing Then Return parsed
            Dim dn As IXLDefinedName = Nothing
            If XL.DefinedNames.TryGetValue(text, dn) OrElse Parent.XL.DefinedNames.TryGetValue(text, dn) Then
                Dim mine = dn.Ranges.Where(Function(x) x.Worksheet.Name = XL.Name).Select(Function(x) Area.Of(x)).ToArray()
                If mine.Length > 0 Then Return mine
            End If
            Throw New ArgumentException("Method 'Range' of object '_Worksheet' failed: " & text)
        End Function

        ' Cells with contents or formats, from the first to the last one (A1 when the sheet is empty).
        Public ReadOnly Property UsedRange As Range
            Get
                Dim u = XL.RangeUsed(Area.UsedOptions)
                Return New Range(Me, RangeKind.Cells, If(u Is Nothing, New Area(1, 1, 1, 1), Area.Of(u)))
            End Get
        End Property

        ' A1 to the last used cell: whole rows and columns are cut to it.
        Friend Function Extent() As Area
            Dim u = XL.RangeUsed(Area.UsedOptions)
            If u Is Nothing Then Return New Area(1, 1, 1, 1)
            Dim last = u.RangeAddress.LastAddress
            Return New Area(1, 1, last.RowNumber, last.ColumnNumber)
        End Function

        ' Locked formats of blocks reaching the last row or column, in order: Range.Format applies
        ' them only up to the extent; they cover the cells used later as well, as in Excel.
        Private ReadOnly lockTails As New List(Of KeyValuePair(Of Area, Boolean))
        Private grown As Area

        Friend Sub AddLockTail(a As Area, locked As Boolean)
            If a.WholeRows AndAlso a.WholeCols Then lockTails.Clear()
            lockTails.Add(New KeyValuePair(Of Area, Boolean)(a, locked))
        End Sub

        ' Gives the cells that came into use since the last call the Locked flags of the tails; a
        ' change that sets Locked flags itself (a Locked format, copy, insert, delete) calls it
        ' first and LocksSet after, so that the tails don't reach the cells it sets.
        Friend Sub GrowLocks()
            If lockTails.Count = 0 Then Return
            Dim e = Extent()
            ' The new rows below, and the new columns right of the part done before.
            For Each p In {({grown.R2 + 1, 1, e.R2}), ({1, grown.C2 + 1, grown.R2})}
                For Each t In lockTails
                    Dim a = t.Key, r1 = Math.Max(p(0), a.R1), c1 = Math.Max(p(1), a.C1), r2 = Math.Min(p(2), a.R2), c2 = Math.Min(e.C2, a.C2)
                    If r1 <= r2 AndAlso c1 <= c2 Then XL.Range(r1, c1, r2, c2).Style.Protection.Locked = t.Value
                Next
            Next
            grown = e
        End Sub

        Friend Sub LocksSet()
            If lockTails.Count > 0 Then grown = Extent()
        End Sub

        ' A cell's Locked flag; beyond the extent the last tail covering it decides.
        Friend Function LockedAt(row As Integer, col As Integer) As Boolean
            GrowLocks()
            If lockTails.Count > 0 AndAlso (row > grown.R2 OrElse col > grown.C2) Then
                For i = lockTails.Count - 1 To 0 Step -1
                    Dim a = lockTails(i).Key
                    If a.R1 <= row AndAlso row <= a.R2 AndAlso a.C1 <= col AndAlso col <= a.C2 Then Return lockTails(i).Value
                Next
            End If
            Return XL.Cell(row, col).Style.Protection.Locked
        End Function

        Public Property Visible As XlSheetVisibility
            Get
                Select Case XL.Visibility
                    Case XLWorksheetVisibility.Visible : Return XlSheetVisibility.xlSheetVisible
                    Case XLWorksheetVisibility.Hidden : Return XlSheetVisibility.xlSheetHidden
                    Case Else : Return XlSheetVisibility.xlSheetVeryHidden
                End Select
            End Get
            Set(value As XlSheetVisibility)
                Select Case value
                    Case XlSheetVisibility.xlSheetVisible : XL.Visibility = XLWorksheetVisibility.Visible
                    Case XlSheetVisibility.xlSheetHidden : XL.Visibility = XLWorksheetVisibility.Hidden
                    Case Else : XL.Visibility = XLWorksheetVisibility.VeryHidden
                End Select
                Touch()
                If value <> XlSheetVisibility.xlSheetVisible Then Parent.SheetHidden(Me)
            End Set
        End Property

        Public ReadOnly Property ProtectContents As Boolean
            Get
                Return XL.IsProtected
            End Get
        End Property

        ' Protection refuses the user's edits of locked cells (the host checks it); code writes are
        ' never refused. Protecting again replaces the options, as Excel does without a password.
        Public Sub Protect(Optional password As Object = Nothing, Optional drawingObjects As Object = Nothing, Optional contents As Object = Nothing,
                           Optional scenarios As Object = Nothing, Optional userInterfaceOnly As Object = Nothing, Optional allowFormattingCells As Object = Nothing)
            If XL.IsProtected Then XL.Unprotect()
            Dim allowed = XLSheetProtectionElements.SelectEverything
            If Workbook.Flag(allowFormattingCells, False) Then allowed = allowed Or XLSheetProtectionElements.FormatCells
            If Not Workbook.Flag(drawingObjects, True) Then allowed = allowed Or XLSheetProtectionElements.EditObjects
            If Not Workbook.Flag(scenarios, True) Then allowed = allowed Or XLSheetProtectionElements.EditScenarios
            If Workbook.Flag(password) Then XL.Protect(CStr(password), XLProtectionAlgorithm.Algorithm.SHA512, allowed) Else XL.Protect(allowed)
            Me.UserInterfaceOnly = Workbook.Flag(userInterfaceOnly, False)
            Touch()
        End Sub

        Public Sub Unprotect(Optional password As Object = Nothing)
            If Not XL.IsProtected Then Exit Sub
            If Workbook.Flag(password) Then XL.Unprotect(CStr(password)) Else XL.Unprotect()
            Touch()
        End Sub

        Public ReadOnly Property Shapes As Shapes
            Get
                If shapeList Is Nothing Then shapeList = New Shapes(Me)
                Return shapeList
            End Get
        End Property

        Public Function ChartObjects(Optional index As Object = Nothing) As Object
            Return Shapes.GetChartObjects(index)
        End Function

        Public ReadOnly Property Outline As Outline
            Get
                Return New Outline(Me)
            End Get
        End Property

        ' True while an AutoFilter hides rows.
        Public ReadOnly Property FilterMode As Boolean
            Get
                Dim f = XL.AutoFilter
                Return f IsNot Nothing AndAlso f.IsEnabled AndAlso f.Range IsNot Nothing AndAlso f.Range.Rows().Any(Function(r) r.WorksheetRow().IsHidden)
            End Get
        End Property

        ' Shows the rows an AutoFilter hides, keeping the filter arrows.
        Public Sub ShowAllData()
            Dim f = XL.AutoFilter
            If f Is Nothing OrElse Not f.IsEnabled OrElse f.Range Is Nothing Then Throw New InvalidOperationException("ShowAllData method of Worksheet class failed")
            f.Clear()
            For Each r In f.Range.Rows()
                r.WorksheetRow().Unhide()
            Next
            Touch()
        End Sub

        ' Points between two row numbers / column numbers (inclusive); hidden ones count 0. Only the
        ' rows and columns ClosedXML holds can differ from the sheet's default size.
        Friend Function RowsHeight(r1 As Integer, r2 As Integer) As Double
            Geometry()
            Return Span(rowPoints, r1, r2, XL.RowHeight)
        End Function

        Friend Function ColumnsWidth(c1 As Integer, c2 As Integer) As Double
            Geometry()
            Return Span(colPoints, c1, c2, WidthPoints(XL.ColumnWidth))
        End Function

        Private Shared Function Span(sizes As Dictionary(Of Integer, Double), a As Integer, b As Integer, standard As Double) As Double
            If b < a Then Return 0
            Dim total = 0.0, n = 0
            For Each kv In sizes
                If kv.Key >= a AndAlso kv.Key <= b Then total += kv.Value : n += 1
            Next
            Return total + (b - a + 1 - n) * standard
        End Function

        Private Sub Geometry()
            If geometryVersion = version Then Exit Sub
            rowPoints = XL.Rows().ToDictionary(Function(r) r.RowNumber(), Function(r) If(r.IsHidden, 0, r.Height))
            colPoints = XL.Columns().ToDictionary(Function(c) c.ColumnNumber(), Function(c) If(c.IsHidden, 0, WidthPoints(c.Width)))
            geometryVersion = version
        End Sub

        ' A column width in characters as points: 7 pixels a character plus 5 pixels padding at
        ' 96 dpi (12 pixels a character below one character), 0.75 point a pixel.
        Friend Shared Function WidthPoints(width As Double) As Double
            If width <= 0 Then Return 0
            Dim px = If(width < 1, Math.Round(width * 12), Math.Round(width * 7) + 5)
            Return px * 0.75
        End Function

    End Class

End Namespace
