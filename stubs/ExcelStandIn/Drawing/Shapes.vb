' Stand-in for NetOffice.ExcelApi.Shapes and ShapeRange (the drawing layer of a worksheet): the
' sheet's shapes and chart objects in z-order, kept in the workbook by DrawingStore.
Imports System.Linq

Namespace NetOffice.ExcelApi

    Public Class Shapes
        Inherits NetOffice.COMObject
        Implements IEnumerable

        Friend ReadOnly Sheet As Worksheet
        Friend ReadOnly List As New List(Of Shape)
        Private lastId As Integer

        Public Sub New(sheet As Worksheet)
            Me.Sheet = sheet
        End Sub

        ' Adds a shape at the top of the z-order, named like Excel does until the caller renames it.
        Friend Function Append(kind As String, name As String, Optional into As List(Of Shape) = Nothing) As Shape
            lastId += 1
            Dim s As New Shape(kind, If(name, StrConv(kind, VbStrConv.ProperCase) & " " & lastId))
            s.Owner = If(into, List)
            s.Owner.Add(s)
            Return s
        End Function

        ' By 1-based position or by name; a name also finds an item inside a group.
        Default Public ReadOnly Property Item(index As Object) As Shape
            Get
                If TypeOf index Is String Then
                    Dim s = Find(List, CStr(index))
                    If s Is Nothing Then Throw New ArgumentException("The item with the specified name wasn't found.")
                    Return s
                End If
                Return List(CInt(index) - 1)
            End Get
        End Property

        Private Function Find(items As List(Of Shape), name As String) As Shape
            Dim s = items.FirstOrDefault(Function(x) String.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase))
            If s IsNot Nothing Then Return s
            For Each g In items
                s = Find(g.Items, name)
                If s IsNot Nothing Then Return s
            Next
            Return Nothing
        End Function

        Public Function AddLine(beginX As Single, beginY As Single, endX As Single, endY As Single) As Shape
            Sheet.Touch()
            Dim s = Append("line", Nothing)
            s.SetLine(beginX, beginY, endX, endY)
            Return s
        End Function

        Public Function AddShape(type As NetOffice.OfficeApi.Enums.MsoAutoShapeType, left As Single, top As Single, width As Single, height As Single) As Shape
            Sheet.Touch()
            Dim s = Append("shape", Nothing)
            s.AutoShapeType = CInt(type)
            s.SetBox(left, top, width, height)
            Return s
        End Function

        ' index: one name or position, or an array of them.
        Public Function Range(index As Object) As ShapeRange
            Dim keys As IEnumerable = If(TypeOf index Is Array, CType(index, IEnumerable), {index})
            Return New ShapeRange(Me, (From k As Object In keys Select Item(k)).ToList())
        End Function

        ' Worksheet.ChartObjects(): no index gives the collection, an index gives one ChartObject.
        Friend Function GetChartObjects(index As Object) As Object
            Dim all As New ChartObjects(Me)
            If index Is Nothing OrElse TypeOf index Is System.Reflection.Missing Then Return all
            Return all(index)
        End Function

        ' A copy, so that a loop may delete the shapes it visits.
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.ToArray().GetEnumerator()
        End Function
    End Class

    Public Class ShapeRange
        Inherits NetOffice.COMObject

        Private ReadOnly parent As Shapes
        Private ReadOnly members As List(Of Shape)

        Friend Sub New(parent As Shapes, members As List(Of Shape))
            Me.parent = parent
            Me.members = members
        End Sub

        ' The shapes leave the sheet's list and become the items of a new group shape.
        Public Function Group() As Shape
            parent.Sheet.Touch()
            Dim g = parent.Append("group", Nothing)
            For Each s In members
                s.Owner.Remove(s)
                s.Owner = g.Items
                g.Items.Add(s)
            Next
            Return g
        End Function
    End Class

End Namespace
