' Stand-in for NetOffice.ExcelApi.Interior, Font, Borders, Border, Characters and ListObject (a
' range's cell formats, and the text of a shape): ClosedXML styles with Excel's colour numbers
' (BGR = R + 256 G + 65536 B) and colour-index palette.
Imports System.Linq
Imports ClosedXML.Excel
Imports NetOffice.ExcelApi.Enums

Namespace NetOffice.ExcelApi

    Public Class Interior
        Inherits NetOffice.COMObject

        Private ReadOnly rng As Range

        Friend Sub New(r As Range)
            rng = r
        End Sub

        Private ReadOnly Property Fill As IXLFill
            Get
                ' Every read of Interior and Font takes only the top-left cell of the range. Excel
                ' gives Null from Color, Name or Size when the cells of the range differ.
                Return rng.TopLeftStyle().Fill
            End Get
        End Property

        ' The fill colour; 16777215 (white) when there is none.
        Public Property Color As Object
            Get
                Dim f = Fill
                If f.PatternType = XLFillPatternValues.None Then Return XlColors.White
                Dim bg = f.BackgroundColor
                If f.PatternType <> XLFillPatternValues.Solid AndAlso bg.ColorType = XLColorType.Theme AndAlso bg.ThemeColor = XLThemeColor.Text1 AndAlso bg.ThemeTint = 0 Then Return XlColors.White
                Return XlColors.ToBgr(bg, rng.Sheet.Parent.XL, XlColors.White)
            End Get
            Set(value As Object)
                Dim c = XlColors.FromBgr(CInt(value))
                rng.Format(Sub(s) s.Fill.SetPatternType(XLFillPatternValues.Solid).Fill.SetBackgroundColor(c))
            End Set
        End Property

        ' A palette index (1-56); xlNone or xlColorIndexAutomatic remove the fill.
        Public Property ColorIndex As Object
            Get
                If Fill.PatternType = XLFillPatternValues.None Then Return Constants.xlNone
                Return XlColors.ToIndex(CInt(Color))
            End Get
            Set(value As Object)
                Dim i = CInt(value)
                If i = Constants.xlNone OrElse i = Constants.xlAutomatic Then
                    rng.Format(Sub(s) s.Fill.PatternType = XLFillPatternValues.None)
                Else
                    rng.Format(Sub(s) s.Fill.SetPatternType(XLFillPatternValues.Solid).Fill.SetBackgroundColor(XLColor.FromIndex(i + 7)))
                End If
            End Set
        End Property

        ' Excel's XlPattern numbers and ClosedXML's patterns.
        Private Shared ReadOnly Patterns As New Dictionary(Of Integer, XLFillPatternValues) From {
            {-4142, XLFillPatternValues.None}, {1, XLFillPatternValues.Solid}, {-4126, XLFillPatternValues.DarkGray},
            {-4125, XLFillPatternValues.MediumGray}, {-4124, XLFillPatternValues.LightGray}, {17, XLFillPatternValues.Gray125},
            {18, XLFillPatternValues.Gray0625}, {-4128, XLFillPatternValues.DarkHorizontal}, {-4166, XLFillPatternValues.DarkVertical},
            {-4121, XLFillPatternValues.DarkDown}, {-4162, XLFillPatternValues.DarkUp}, {9, XLFillPatternValues.DarkGrid},
            {10, XLFillPatternValues.DarkTrellis}, {11, XLFillPatternValues.LightHorizontal}, {12, XLFillPatternValues.LightVertical},
            {13, XLFillPatternValues.LightDown}, {14, XLFillPatternValues.LightUp}, {15, XLFillPatternValues.LightGrid},
            {16, XLFillPatternValues.LightTrellis}}

        ' xlPatternAutomatic makes patterned fills solid and leaves cells without a fill alone.
        Public Property Pattern As Object
            Get
                Dim p = Fill.PatternType
                Return Patterns.First(Function(kv) kv.Value = p).Key
            End Get
            Set(value As Object)
                Dim i = CInt(value)
                If i <> XlPattern.xlPatternAutomatic Then
                    rng.Format(Sub(s) s.Fill.PatternType = Patterns(i))
                    Exit Property
                End If
                rng.Sheet.Touch()
                For Each b In rng.Blocks
                    Dim c = rng.Clip(b)
                    If c Is Nothing Then Continue For
                    Dim a = c.Value
                    For Each x In rng.Sheet.XL.Range(a.R1, a.C1, a.R2, a.C2).CellsUsed(XLCellsUsedOptions.NormalFormats)
                        Dim f = x.Style.Fill
                        If f.PatternType <> XLFillPatternValues.None AndAlso f.PatternType <> XLFillPatternValues.Solid Then f.PatternType = XLFillPatternValues.Solid
                    Next
                Next
            End Set
        End Property

        ' The colour of a pattern's lines.
        Public Property PatternColor As Object
            Get
                Return XlColors.ToBgr(Fill.PatternColor, rng.Sheet.Parent.XL, 0)
            End Get
            Set(value As Object)
                Dim c = XlColors.FromBgr(CInt(value))
                rng.Format(Sub(s) s.Fill.PatternColor = c)
            End Set
        End Property

    End Class

    ' A range's font, or (New Font()) the font of a shape's text, kept by the shape.
    Public Class Font
        Inherits NetOffice.COMObject

        Private ReadOnly rng As Range
        Private ownColor As Integer
        Private ownName As String = "Calibri"
        Private ownSize As Double = 11

        Friend Sub New()
        End Sub

        Friend Sub New(r As Range)
            rng = r
        End Sub

        Private ReadOnly Property Style As IXLFont
            Get
                Return rng.TopLeftStyle().Font
            End Get
        End Property

        ' BGR; automatic reads as 0 (black).
        Public Property Color As Object
            Get
                If rng Is Nothing Then Return ownColor
                Return XlColors.ToBgr(Style.FontColor, rng.Sheet.Parent.XL, 0)
            End Get
            Set(value As Object)
                SetColor(XlColors.FromBgr(CInt(value)), CInt(value))
            End Set
        End Property

        ' A palette index (1-56) or xlColorIndexAutomatic.
        Public Property ColorIndex As Object
            Get
                If rng IsNot Nothing AndAlso Style.FontColor.ColorType = XLColorType.Indexed AndAlso Style.FontColor.Indexed >= 64 Then Return XlColorIndex.xlColorIndexAutomatic
                Return XlColors.ToIndex(CInt(Color))
            End Get
            Set(value As Object)
                Dim i = CInt(value)
                Dim c = If(i = Constants.xlAutomatic, XLColor.FromIndex(64), XLColor.FromIndex(i + 7))
                SetColor(c, If(i = Constants.xlAutomatic, 0, XlColors.ToBgr(c, Nothing, 0)))
            End Set
        End Property

        Private Sub SetColor(c As XLColor, bgr As Integer)
            If rng Is Nothing Then ownColor = bgr Else rng.Format(Sub(s) s.Font.FontColor = c)
        End Sub

        Public Property Name As Object
            Get
                Return If(rng Is Nothing, ownName, Style.FontName)
            End Get
            Set(value As Object)
                If rng Is Nothing Then ownName = CStr(value) Else rng.Format(Sub(s) s.Font.FontName = CStr(value))
            End Set
        End Property

        Public Property Size As Object
            Get
                Return If(rng Is Nothing, ownSize, Style.FontSize)
            End Get
            Set(value As Object)
                If rng Is Nothing Then ownSize = CDbl(value) Else rng.Format(Sub(s) s.Font.FontSize = CDbl(value))
            End Set
        End Property

    End Class

    ' The text of a shape and its font; the shape passes how its text is read and written.
    Public Class Characters
        Inherits NetOffice.COMObject

        Private ReadOnly getText As Func(Of String)
        Private ReadOnly setText As Action(Of String)

        Public ReadOnly Property Font As Font

        Friend Sub New(getText As Func(Of String), setText As Action(Of String), font As Font)
            Me.getText = getText
            Me.setText = setText
            Me.Font = font
        End Sub

        Public Property Text As String
            Get
                Return getText()
            End Get
            Set(value As String)
                setText(value)
            End Set
        End Property

    End Class

    ' The borders of a range (edges of the block and lines inside it), or of a conditional
    ' format's style.
    Public Class Borders
        Inherits NetOffice.COMObject

        Friend ReadOnly rng As Range
        Friend ReadOnly style As IXLStyle

        Friend Sub New(r As Range)
            rng = r
        End Sub

        Friend Sub New(style As IXLStyle)
            Me.style = style
        End Sub

        Default Public ReadOnly Property Item(index As XlBordersIndex) As Border
            Get
                Return New Border(Me, index)
            End Get
        End Property

        Private Shared ReadOnly All As XlBordersIndex() = {XlBordersIndex.xlEdgeLeft, XlBordersIndex.xlEdgeTop, XlBordersIndex.xlEdgeBottom,
            XlBordersIndex.xlEdgeRight, XlBordersIndex.xlInsideVertical, XlBordersIndex.xlInsideHorizontal}

        ' Sets the colour of every border; like Excel, a border without a line gets a thin one.
        Public Property ColorIndex As Object
            Get
                Return Item(XlBordersIndex.xlEdgeTop).ColorIndex
            End Get
            Set(value As Object)
                For Each i In All
                    Item(i).ColorIndex = value
                Next
            End Set
        End Property

    End Class

    Public Class Border
        Inherits NetOffice.COMObject

        Private Enum Side
            Left
            Top
            Right
            Bottom
        End Enum

        Private ReadOnly owner As Borders
        Private ReadOnly index As XlBordersIndex

        Friend Sub New(owner As Borders, index As XlBordersIndex)
            Me.owner = owner
            Me.index = index
        End Sub

        ' The ClosedXML cell sides that draw this border: an edge is one side of the outer cells;
        ' a line inside is the touching sides of neighbouring cells.
        Private Function Parts() As List(Of KeyValuePair(Of IXLBorder, Side))
            Dim list As New List(Of KeyValuePair(Of IXLBorder, Side))
            If owner.rng Is Nothing Then
                Dim s = If(index = XlBordersIndex.xlEdgeLeft, Side.Left, If(index = XlBordersIndex.xlEdgeTop, Side.Top, If(index = XlBordersIndex.xlEdgeRight, Side.Right, Side.Bottom)))
                If index <= XlBordersIndex.xlEdgeRight Then list.Add(New KeyValuePair(Of IXLBorder, Side)(owner.style.Border, s))
                Return list
            End If
            Dim ws = owner.rng.Sheet.XL
            Dim add = Sub(r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer, s As Side)
                          If r1 <= r2 AndAlso c1 <= c2 Then list.Add(New KeyValuePair(Of IXLBorder, Side)(ws.Range(r1, c1, r2, c2).Style.Border, s))
                      End Sub
            For Each b In owner.rng.Blocks
                Dim c = owner.rng.Clip(b)
                If c Is Nothing Then Continue For
                Dim a = c.Value
                Select Case index
                    Case XlBordersIndex.xlEdgeTop : add(a.R1, a.C1, a.R1, a.C2, Side.Top)
                    Case XlBordersIndex.xlEdgeBottom : add(a.R2, a.C1, a.R2, a.C2, Side.Bottom)
                    Case XlBordersIndex.xlEdgeLeft : add(a.R1, a.C1, a.R2, a.C1, Side.Left)
                    Case XlBordersIndex.xlEdgeRight : add(a.R1, a.C2, a.R2, a.C2, Side.Right)
                    Case XlBordersIndex.xlInsideHorizontal
                        add(a.R1, a.C1, a.R2 - 1, a.C2, Side.Bottom)
                        add(a.R1 + 1, a.C1, a.R2, a.C2, Side.Top)
                    Case XlBordersIndex.xlInsideVertical
                        add(a.R1, a.C1, a.R2, a.C2 - 1, Side.Right)
                        add(a.R1, a.C1 + 1, a.R2, a.C2, Side.Left)
                End Select
            Next
            Return list
        End Function

        Private Shared Function GetLine(b As IXLBorder, s As Side) As XLBorderStyleValues
            Select Case s
                Case Side.Left : Return b.LeftBorder
                Case Side.Top : Return b.TopBorder
                Case Side.Right : Return b.RightBorder
                Case Else : Return b.BottomBorder
            End Select
        End Function

        Private Shared Sub SetLine(b As IXLBorder, s As Side, v As XLBorderStyleValues)
            Select Case s
                Case Side.Left : b.LeftBorder = v
                Case Side.Top : b.TopBorder = v
                Case Side.Right : b.RightBorder = v
                Case Else : b.BottomBorder = v
            End Select
        End Sub

        Private Shared Function GetColor(b As IXLBorder, s As Side) As XLColor
            Select Case s
                Case Side.Left : Return b.LeftBorderColor
                Case Side.Top : Return b.TopBorderColor
                Case Side.Right : Return b.RightBorderColor
                Case Else : Return b.BottomBorderColor
            End Select
        End Function

        Private Shared Sub SetColor(b As IXLBorder, s As Side, v As XLColor)
            Select Case s
                Case Side.Left : b.LeftBorderColor = v
                Case Side.Top : b.TopBorderColor = v
                Case Side.Right : b.RightBorderColor = v
                Case Else : b.BottomBorderColor = v
            End Select
        End Sub

        Private Sub Change(act As Action(Of IXLBorder, Side))
            If owner.rng IsNot Nothing Then owner.rng.Sheet.Touch()
            For Each p In Parts()
                act(p.Key, p.Value)
            Next
        End Sub

        Private Function Line() As XLBorderStyleValues
            Dim p = Parts().FirstOrDefault()
            Return If(p.Key Is Nothing, XLBorderStyleValues.None, GetLine(p.Key, p.Value))
        End Function

        ' Excel's XlBorderWeight numbers and ClosedXML's continuous lines.
        Private Shared ReadOnly Weights As New Dictionary(Of Integer, XLBorderStyleValues) From {
            {XlBorderWeight.xlHairline, XLBorderStyleValues.Hair}, {XlBorderWeight.xlThin, XLBorderStyleValues.Thin},
            {XlBorderWeight.xlMedium, XLBorderStyleValues.Medium}, {XlBorderWeight.xlThick, XLBorderStyleValues.Thick}}

        ' xlContinuous keeps the weight of a continuous line (thin for a new one); xlNone removes it.
        Public Property LineStyle As Object
            Get
                ' Every drawn line reads as xlContinuous, dashed and dotted ones too, while Excel
                ' gives the line's own style, such as xlDash.
                Return If(Line() = XLBorderStyleValues.None, CInt(Constants.xlNone), CInt(Enums.XlLineStyle.xlContinuous))
            End Get
            Set(value As Object)
                ' Any value but xlNone gives a continuous line, so xlDash or xlDot draw no dashes
                ' here as they do in Excel. A line that is already continuous keeps its weight.
                Dim none = CInt(value) = Constants.xlNone
                Change(Sub(b, s)
                           If none Then
                               SetLine(b, s, XLBorderStyleValues.None)
                           ElseIf Not Weights.ContainsValue(GetLine(b, s)) Then
                               SetLine(b, s, XLBorderStyleValues.Thin)
                           End If
                       End Sub)
            End Set
        End Property

        ' Setting a weight draws a continuous line of that weight.
        Public Property Weight As Object
            Get
                Dim l = Line()
                ' A line that isn't continuous, a medium dashed one too, reads as xlThin here,
                ' while Excel gives its real weight.
                Return If(Weights.ContainsValue(l), Weights.First(Function(kv) kv.Value = l).Key, XlBorderWeight.xlThin)
            End Get
            Set(value As Object)
                Dim l = Weights(CInt(value))
                Change(Sub(b, s) SetLine(b, s, l))
            End Set
        End Property

        ' A palette index (1-56) or xlColorIndexAutomatic; a border without a line gets a thin one.
        Public Property ColorIndex As Object
            Get
                Dim p = Parts().FirstOrDefault()
                If p.Key Is Nothing Then Return XlColorIndex.xlColorIndexAutomatic
                Dim c = GetColor(p.Key, p.Value)
                If c Is Nothing OrElse Not c.HasValue OrElse (c.ColorType = XLColorType.Indexed AndAlso c.Indexed >= 64) Then Return XlColorIndex.xlColorIndexAutomatic
                Return XlColors.ToIndex(XlColors.ToBgr(c, If(owner.rng Is Nothing, Nothing, owner.rng.Sheet.Parent.XL), 0))
            End Get
            Set(value As Object)
                Dim i = CInt(value)
                Dim c = If(i = Constants.xlAutomatic, XLColor.FromIndex(64), XLColor.FromIndex(i + 7))
                Change(Sub(b, s)
                           If GetLine(b, s) = XLBorderStyleValues.None Then SetLine(b, s, XLBorderStyleValues.Thin)
                           SetColor(b, s, c)
                       End Sub)
            End Set
        End Property

        ' Only 0 (the colour as it is) is used; a lighter or darker shade is not kept.
        Public Property TintAndShade As Object
            Get
                ' Excel keeps a value from -1 to 1 and draws the border's colour lighter or darker
                ' by it.
                Return 0
            End Get
            Set(value As Object)
            End Set
        End Property

    End Class

    ' Used by the customization as an Imports alias only.
    Public Class ListObject
        Inherits NetOffice.COMObject
    End Class

    ' Colour conversions between Excel's numbers and ClosedXML colours.
    Friend Module XlColors

        Friend Const White As Integer = 16777215

        Friend Function FromBgr(bgr As Integer) As XLColor
            Return XLColor.FromArgb(bgr And &HFF, (bgr >> 8) And &HFF, (bgr >> 16) And &HFF)
        End Function

        ' automatic: what a colour that is not set (or the system colour) reads as.
        Friend Function ToBgr(c As XLColor, book As XLWorkbook, automatic As Integer) As Integer
            If c Is Nothing OrElse Not c.HasValue Then Return automatic
            Dim rgb As System.Drawing.Color
            Select Case c.ColorType
                Case XLColorType.Indexed
                    If c.Indexed >= 64 Then Return automatic
                    rgb = c.Color
                Case XLColorType.Theme
                    If book Is Nothing Then Return automatic
                    rgb = Tint(book.Theme.ResolveThemeColor(c.ThemeColor).Color, c.ThemeTint)
                Case Else
                    rgb = c.Color
            End Select
            Return rgb.R + 256 * rgb.G + 65536 * rgb.B
        End Function

        ' The palette index of a colour, or of the nearest palette colour.
        Friend Function ToIndex(bgr As Integer) As Integer
            Dim best = 1, bestDistance = Integer.MaxValue
            For i = 1 To 56
                ' The default 56-colour palette is always used here. Excel's ColorIndex follows
                ' the workbook's own palette, which Workbook.Colors can change.
                Dim p = ToBgr(XLColor.FromIndex(i + 7), Nothing, 0)
                Dim d = Math.Abs((p And 255) - (bgr And 255)) + Math.Abs(((p >> 8) And 255) - ((bgr >> 8) And 255)) + Math.Abs(((p >> 16) And 255) - ((bgr >> 16) And 255))
                If d < bestDistance Then best = i : bestDistance = d
            Next
            Return best
        End Function

        ' Excel's theme tint: lightness moved toward white (tint > 0) or black (tint < 0).
        Private Function Tint(rgb As System.Drawing.Color, t As Double) As System.Drawing.Color
            If t = 0 Then Return rgb
            Dim h = rgb.GetHue() / 360, s = rgb.GetSaturation(), l = rgb.GetBrightness()
            l = If(t < 0, l * (1 + t), l * (1 - t) + t)
            Dim q = If(l < 0.5, l * (1 + s), l + s - l * s), p = 2 * l - q
            Dim part = Function(x As Double) As Integer
                           x = If(x < 0, x + 1, If(x > 1, x - 1, x))
                           Dim v = If(x < 1 / 6, p + (q - p) * 6 * x, If(x < 0.5, q, If(x < 2 / 3, p + (q - p) * (2 / 3 - x) * 6, p)))
                           Return CInt(Math.Round(v * 255))
                       End Function
            Return System.Drawing.Color.FromArgb(part(h + 1 / 3), part(h), part(h - 1 / 3))
        End Function

    End Module

End Namespace
