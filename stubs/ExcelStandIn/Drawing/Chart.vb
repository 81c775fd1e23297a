' Stand-in for NetOffice.ExcelApi.Chart, ChartObject, ChartObjects, ChartArea, ChartFormat, ChartTitle,
' Axis, AxisTitle, TextFrame2 and NetOffice.OfficeApi.TextRange2, Font2 (an embedded Excel chart):
' the chart keeps its title, axis titles, source range address and text font; nothing draws it.
Imports System.Linq

Namespace NetOffice.ExcelApi

    Public Class Chart
        Inherits NetOffice.COMObject

        Friend Title As String = ""
        Friend Source As String = ""          ' address of the source range, "" when none
        Friend CategoryTitle As String = ""
        Friend ValueTitle As String = ""
        Friend ReadOnly Font As New NetOffice.OfficeApi.Font2()

        Public ReadOnly Property ChartArea As ChartArea
            Get
                Return New ChartArea(Me)
            End Get
        End Property

        Public ReadOnly Property ChartTitle As ChartTitle
            Get
                ' The title is given without a HasTitle check, unlike Excel, which raises an error
                ' when the chart has no title.
                Return New ChartTitle(Me)
            End Get
        End Property

        ' type: xlCategory (1) or xlValue (2); the chart has primary axes only.
        Public Function Axes(Optional type As Object = Nothing, Optional axisGroup As NetOffice.ExcelApi.Enums.XlAxisGroup = CType(1, NetOffice.ExcelApi.Enums.XlAxisGroup)) As Object
            ' In this stub, axisGroup is ignored, unlike Excel, which returns a secondary axis for
            ' xlSecondary. An omitted type becomes kind 0, which reads and writes the value-axis
            ' title, whereas Excel returns the Axes collection.
            Return New Axis(Me, CInt(type))
        End Function

        Public Sub SetSourceData(source As Range, Optional plotBy As Object = Nothing)
            ' This stub ignores plotBy and only records the range address, while Excel also
            ' rebuilds the chart's series from that data.
            Me.Source = source.Address
        End Sub
    End Class

    Public Class ChartTitle
        Inherits NetOffice.COMObject

        Private ReadOnly owner As Chart

        Friend Sub New(owner As Chart)
            Me.owner = owner
        End Sub

        Public Property Text As String
            Get
                Return owner.Title
            End Get
            Set(value As String)
                owner.Title = value
            End Set
        End Property
    End Class

    Public Class Axis
        Inherits NetOffice.COMObject

        Private ReadOnly owner As Chart
        Private ReadOnly kind As Integer

        Friend Sub New(owner As Chart, kind As Integer)
            Me.owner = owner
            Me.kind = kind
        End Sub

        Public ReadOnly Property AxisTitle As AxisTitle
            Get
                Return New AxisTitle(owner, kind)
            End Get
        End Property
    End Class

    Public Class AxisTitle
        Inherits NetOffice.COMObject

        Private ReadOnly owner As Chart
        Private ReadOnly kind As Integer

        Friend Sub New(owner As Chart, kind As Integer)
            Me.owner = owner
            Me.kind = kind
        End Sub

        Public Property Text As String
            Get
                Return If(kind = 1, owner.CategoryTitle, owner.ValueTitle)
            End Get
            Set(value As String)
                If kind = 1 Then owner.CategoryTitle = value Else owner.ValueTitle = value
            End Set
        End Property
    End Class

    Public Class ChartArea
        Inherits NetOffice.COMObject

        Private ReadOnly owner As Chart

        Friend Sub New(owner As Chart)
            Me.owner = owner
        End Sub

        Public ReadOnly Property Format As ChartFormat
            Get
                Return New ChartFormat(owner)
            End Get
        End Property
    End Class

    Public Class ChartFormat
        Inherits NetOffice.COMObject

        Private ReadOnly owner As Chart

        Friend Sub New(owner As Chart)
            Me.owner = owner
        End Sub

        Public ReadOnly Property TextFrame2 As TextFrame2
            Get
                Return New TextFrame2(owner)
            End Get
        End Property
    End Class

    Public Class TextFrame2
        Inherits NetOffice.COMObject

        Private ReadOnly owner As Chart

        Friend Sub New(owner As Chart)
            Me.owner = owner
        End Sub

        Public ReadOnly Property TextRange As NetOffice.OfficeApi.TextRange2
            Get
                Return New NetOffice.OfficeApi.TextRange2(owner.Font)
            End Get
        End Property
    End Class

    ' The chart shape as a member of the sheet's chart objects; its position is the shape's.
    Public Class ChartObject
        Inherits NetOffice.COMObject

        Friend ReadOnly Shape As Shape

        Friend Sub New(shape As Shape)
            Me.Shape = shape
        End Sub

        Public ReadOnly Property Chart As Chart
            Get
                Return Shape.ChartData
            End Get
        End Property
    End Class

    Public Class ChartObjects
        Inherits NetOffice.COMObject

        Private ReadOnly charts As List(Of Shape)

        Friend Sub New(shapes As Shapes)
            charts = shapes.List.Where(Function(s) s.Kind = "chart").ToList()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return charts.Count
            End Get
        End Property

        ' By 1-based position or by name.
        Default Public ReadOnly Property Item(index As Object) As ChartObject
            Get
                If TypeOf index Is String Then Return New ChartObject(charts.First(Function(s) String.Equals(s.Name, CStr(index), StringComparison.OrdinalIgnoreCase)))
                Return New ChartObject(charts(CInt(index) - 1))
            End Get
        End Property
    End Class

End Namespace

Namespace NetOffice.OfficeApi

    Public Class TextRange2
        Inherits NetOffice.COMObject

        Private ReadOnly fontData As Font2

        Friend Sub New(font As Font2)
            fontData = font
        End Sub

        Public ReadOnly Property Font As Font2
            Get
                Return fontData
            End Get
        End Property
    End Class

    Public Class Font2
        Inherits NetOffice.COMObject

        Public Property Name As String = ""
        Public Property NameFarEast As String = ""
        Public Property NameComplexScript As String = ""
    End Class

End Namespace
