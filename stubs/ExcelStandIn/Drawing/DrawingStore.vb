' Stand-in for the drawing part of an .xlsx (shapes and charts): keeps each sheet's shapes in the
' text custom document property "StandIn.Shapes.<sheet name>", one drawing per line, fields split
' by TAB, numbers in invariant culture:
'   chart  name left top width height title source-address category-title value-title
'   line   name beginX beginY endX endY weight colour
'   shape  name left top width height autoshape-type text fill transparency line-weight line-colour
'          h-align margin-left margin-right margin-top margin-bottom font-name font-size font-colour
'   group  name item-count        (followed by its item lines)
' Colours: "" unset, "s<n>" scheme colour, otherwise the RGB number.
Imports System.Globalization
Imports System.Linq

Namespace NetOffice.ExcelApi

    Friend Module DrawingStore

        Private Const Prefix As String = "StandIn.Shapes."

        Friend Sub Load(book As Workbook)
            For Each ws In book.WorksheetList
                Dim shapes = ws.Shapes
                shapes.List.Clear()
                Dim prop = book.XL.CustomProperties.FirstOrDefault(Function(p) p.Name = Prefix & ws.Name)
                If prop Is Nothing Then Continue For
                Dim lines = CStr(prop.Value).Replace(vbCr, "").Split(ChrW(10)).Where(Function(l) l.Trim() <> "").ToArray()
                Dim i = 0
                While i < lines.Length
                    Read(shapes, shapes.List, lines, i)
                End While
            Next
        End Sub

        Friend Sub Save(book As Workbook)
            For Each name In book.XL.CustomProperties.Select(Function(p) p.Name).Where(Function(n) n.StartsWith(Prefix)).ToList()
                book.XL.CustomProperties.Delete(name)
            Next
            For Each ws In book.WorksheetList
                Dim lines As New List(Of String)
                For Each s In ws.Shapes.List : Write(s, lines) : Next
                If lines.Count > 0 Then book.XL.CustomProperties.Add(Prefix & ws.Name, String.Join(vbLf, lines))
            Next
        End Sub

        Private Sub Write(s As Shape, lines As List(Of String))
            Dim t = s.TextFrame
            Select Case s.Kind
                Case "chart"
                    Dim c = s.ChartData
                    lines.Add(Join("chart", s.Name, N(s.Left), N(s.Top), N(s.Width), N(s.Height), c.Title, c.Source, c.CategoryTitle, c.ValueTitle))
                Case "line"
                    Dim p = s.LinePoints()
                    lines.Add(Join("line", s.Name, N(p(0)), N(p(1)), N(p(2)), N(p(3)), N(s.Line.Weight), s.Line.ForeColor.Code))
                Case "group"
                    lines.Add(Join("group", s.Name, CStr(s.Items.Count)))
                    For Each item In s.Items : Write(item, lines) : Next
                Case Else
                    lines.Add(Join("shape", s.Name, N(s.Left), N(s.Top), N(s.Width), N(s.Height), CStr(s.AutoShapeType), t.Text,
                        s.Fill.ForeColor.Code, N(s.Fill.Transparency), N(s.Line.Weight), s.Line.ForeColor.Code, CStr(CInt(t.HorizontalAlignment)),
                        N(t.MarginLeft), N(t.MarginRight), N(t.MarginTop), N(t.MarginBottom), CStr(t.Font.Name), CStr(t.Font.Size), CStr(t.Font.Color)))
            End Select
        End Sub

        ' Reads the drawing at lines(i) (a group with its items) into list and moves i past it.
        Private Sub Read(shapes As Shapes, list As List(Of Shape), lines As String(), ByRef i As Integer)
            Dim f = lines(i).Split(ControlChars.Tab)
            i += 1
            Dim Fld = Function(k As Integer) If(k < f.Length, f(k), "")
            Dim s = shapes.Append(f(0), Fld(1), list)
            Select Case f(0)
                Case "chart"
                    s.SetBox(P(Fld(2)), P(Fld(3)), P(Fld(4)), P(Fld(5)))
                    s.ChartData = New Chart() With {.Title = Fld(6), .Source = Fld(7), .CategoryTitle = Fld(8), .ValueTitle = Fld(9)}
                Case "line"
                    s.SetLine(P(Fld(2)), P(Fld(3)), P(Fld(4)), P(Fld(5)))
                    s.Line.Weight = P(Fld(6))
                    s.Line.ForeColor.Code = Fld(7)
                Case "group"
                    For k = 1 To CInt(Fld(2))
                        Read(shapes, s.Items, lines, i)
                    Next
                Case Else
                    Dim t = s.TextFrame
                    s.SetBox(P(Fld(2)), P(Fld(3)), P(Fld(4)), P(Fld(5)))
                    s.AutoShapeType = CInt(P(Fld(6)))
                    t.Text = Fld(7)
                    s.Fill.ForeColor.Code = Fld(8)
                    s.Fill.Transparency = P(Fld(9))
                    s.Line.Weight = P(Fld(10))
                    s.Line.ForeColor.Code = Fld(11)
                    t.HorizontalAlignment = CType(CInt(P(Fld(12))), NetOffice.ExcelApi.Enums.XlHAlign)
                    t.MarginLeft = P(Fld(13)) : t.MarginRight = P(Fld(14)) : t.MarginTop = P(Fld(15)) : t.MarginBottom = P(Fld(16))
                    If Fld(17) <> "" Then t.Font.Name = Fld(17)
                    If Fld(18) <> "" Then t.Font.Size = P(Fld(18))
                    If Fld(19) <> "" Then t.Font.Color = CInt(P(Fld(19)))
            End Select
        End Sub

        Private Function Join(ParamArray fields As String()) As String
            Return String.Join(vbTab, fields.Select(Function(v) If(v, "").Replace(vbTab, " ").Replace(vbCr, " ").Replace(vbLf, " ")))
        End Function

        Private Function N(v As Single) As String
            Return v.ToString("R", CultureInfo.InvariantCulture)
        End Function

        Private Function P(v As String) As Single
            Return If(v = "", 0, CSng(Double.Parse(v, CultureInfo.InvariantCulture)))
        End Function

    End Module

End Namespace
