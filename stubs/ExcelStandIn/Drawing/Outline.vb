' Stand-in for NetOffice.ExcelApi.Outline (a worksheet's row/column outline): works on the ClosedXML
' outline levels of the sheet's rows and columns.
Imports ClosedXML.Excel

Namespace NetOffice.ExcelApi

    Public Class Outline
        Inherits NetOffice.COMObject

        Private ReadOnly sheet As Worksheet

        Public Sub New(sheet As Worksheet)
            Me.sheet = sheet
        End Sub

        ' Showing n levels hides every grouped row/column of level n or deeper and shows the
        ' shallower ones; ungrouped ones and an omitted argument are left alone.
        Public Function ShowLevels(Optional rowLevels As Object = Nothing, Optional columnLevels As Object = Nothing) As Object
            sheet.Touch()
            If IsLevel(rowLevels) Then
                For Each r As IXLRow In sheet.XL.Rows()
                    If r.OutlineLevel > 0 Then If r.OutlineLevel >= CInt(rowLevels) Then r.Hide() Else r.Unhide()
                Next
            End If
            If IsLevel(columnLevels) Then
                For Each c As IXLColumn In sheet.XL.Columns()
                    If c.OutlineLevel > 0 Then If c.OutlineLevel >= CInt(columnLevels) Then c.Hide() Else c.Unhide()
                Next
            End If
            Return True
        End Function

        Private Shared Function IsLevel(v As Object) As Boolean
            Return v IsNot Nothing AndAlso Not TypeOf v Is System.Reflection.Missing AndAlso CInt(v) > 0
        End Function
    End Class

End Namespace
