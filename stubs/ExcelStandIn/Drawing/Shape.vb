' Stand-in for NetOffice.ExcelApi.Shape, TextFrame, FillFormat, LineFormat and ColorFormat (Excel's
' drawing objects): plain records of name, kind, position, size, text and colours; nothing draws them.
Imports System.Linq

Namespace NetOffice.ExcelApi

    Public Class Shape
        Inherits NetOffice.COMObject

        Friend Kind As String                 ' "line", "shape", "group" or "chart"
        Friend Owner As List(Of Shape)        ' the sheet's list or the group's Items
        Friend ReadOnly Items As New List(Of Shape)
        Friend AutoShapeType As Integer
        Friend FlipH, FlipV As Boolean        ' a line runs from right to left / bottom to top
        Friend ChartData As Chart
        Friend ReadOnly FillData As New FillFormat()
        Friend ReadOnly LineData As New LineFormat()
        Friend ReadOnly TextData As New TextFrame()
        Private x, y, w, h As Single

        Friend Sub New(kind As String, name As String)
            Me.Kind = kind
            Me.Name = name
        End Sub

        Public Property Name As String

        Public ReadOnly Property Type As NetOffice.OfficeApi.Enums.MsoShapeType
            Get
                Select Case Kind
                    Case "chart" : Return CType(3, NetOffice.OfficeApi.Enums.MsoShapeType)
                    Case "line" : Return CType(9, NetOffice.OfficeApi.Enums.MsoShapeType)
                    Case "group" : Return CType(6, NetOffice.OfficeApi.Enums.MsoShapeType)
                    Case Else : Return CType(1, NetOffice.OfficeApi.Enums.MsoShapeType)
                End Select
            End Get
        End Property

        ' A group's box is the box around its items; moving it moves them.
        Public Property Left As Single
            Get
                If Kind = "group" Then Return Items.Min(Function(s) s.Left)
                Return x
            End Get
            Set(value As Single)
                If Kind = "group" Then
                    Dim d = value - Left
                    For Each s In Items : s.Left += d : Next
                Else
                    x = value
                End If
            End Set
        End Property

        Public Property Top As Single
            Get
                If Kind = "group" Then Return Items.Min(Function(s) s.Top)
                Return y
            End Get
            Set(value As Single)
                If Kind = "group" Then
                    Dim d = value - Top
                    For Each s In Items : s.Top += d : Next
                Else
                    y = value
                End If
            End Set
        End Property

        Friend ReadOnly Property Width As Single
            Get
                If Kind = "group" Then Return Items.Max(Function(s) s.Left + s.Width) - Left
                Return w
            End Get
        End Property

        Friend ReadOnly Property Height As Single
            Get
                If Kind = "group" Then Return Items.Max(Function(s) s.Top + s.Height) - Top
                Return h
            End Get
        End Property

        Friend Sub SetBox(left As Single, top As Single, width As Single, height As Single)
            x = left : y = top : w = width : h = height
        End Sub

        ' A line is kept as its box plus the direction it runs in.
        Friend Sub SetLine(beginX As Single, beginY As Single, endX As Single, endY As Single)
            SetBox(Math.Min(beginX, endX), Math.Min(beginY, endY), Math.Abs(endX - beginX), Math.Abs(endY - beginY))
            FlipH = endX < beginX
            FlipV = endY < beginY
        End Sub

        Friend Function LinePoints() As Single()
            Return {If(FlipH, x + w, x), If(FlipV, y + h, y), If(FlipH, x, x + w), If(FlipV, y, y + h)}
        End Function

        Public ReadOnly Property Fill As FillFormat
            Get
                Return FillData
            End Get
        End Property

        Public ReadOnly Property Line As LineFormat
            Get
                Return LineData
            End Get
        End Property

        Public ReadOnly Property TextFrame As TextFrame
            Get
                Return TextData
            End Get
        End Property

        ' Removes the shape from the sheet (or from its group); a group goes with its items.
        Public Sub Delete()
            Owner.Remove(Me)
        End Sub
    End Class

    Public Class TextFrame
        Inherits NetOffice.COMObject

        Friend Text As String = ""
        Friend ReadOnly Font As New Font()

        Public Property HorizontalAlignment As NetOffice.ExcelApi.Enums.XlHAlign = CType(-4131, NetOffice.ExcelApi.Enums.XlHAlign)
        Public Property MarginLeft As Single = 7.2F
        Public Property MarginRight As Single = 7.2F
        Public Property MarginTop As Single = 3.6F
        Public Property MarginBottom As Single = 3.6F

        ' Only the whole text is used (no start or length is passed).
        Public Function Characters(Optional start As Object = Nothing, Optional length As Object = Nothing) As Characters
            Return New Characters(Function() Text, Sub(v) Text = v, Font)
        End Function
    End Class

    Public Class FillFormat
        Inherits NetOffice.COMObject

        Public ReadOnly Property ForeColor As New ColorFormat()
        Public Property Transparency As Single
    End Class

    Public Class LineFormat
        Inherits NetOffice.COMObject

        Public ReadOnly Property ForeColor As New ColorFormat()
        Public Property Weight As Single = 0.75F
    End Class

    ' Holds either an RGB value or a scheme colour number; Code is its text form in the store
    ' ("" unset, "s<n>" scheme colour, otherwise the RGB number).
    Public Class ColorFormat
        Inherits NetOffice.COMObject

        Friend Code As String = ""

        Public Property RGB As Integer
            Get
                Return If(Code = "" OrElse Code.StartsWith("s"), 0, CInt(Code))
            End Get
            Set(value As Integer)
                Code = CStr(value)
            End Set
        End Property

        Public Property SchemeColor As Integer
            Get
                Return If(Code.StartsWith("s"), CInt(Code.Substring(1)), 0)
            End Get
            Set(value As Integer)
                Code = "s" & CStr(value)
            End Set
        End Property
    End Class

End Namespace
