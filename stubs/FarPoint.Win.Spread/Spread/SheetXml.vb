' Part of the FarPoint Spread stand-in: writes and reads a SheetView's values, formulas, spans, row heights and column
' widths as XML (used by Serializer to copy sheets).
Imports System.Xml.Linq

Namespace FarPoint.Win.Spread

    Friend Module SheetXml

        ''' <summary>
        ''' Cell styles, cell types, custom names, page breaks and print settings are not written,
        ''' unlike Spread's own sheet XML, so a copy made through this loses them.
        ''' </summary>
        Public Function Write(sv As SheetView, name As String) As XElement
            Dim root As New XElement("Sheet", New XAttribute("Name", If(name, "")), New XAttribute("SheetName", If(sv.SheetName, "")),
                                     New XAttribute("Rows", sv.RowCount), New XAttribute("Columns", sv.ColumnCount))
            For Each kv In sv.CellMap
                Dim c = kv.Value
                root.Add(New XElement("Cell", New XAttribute("R", c.Row.Index), New XAttribute("C", c.Column.Index),
                                      New XAttribute("RS", c.RowSpan), New XAttribute("CS", c.ColumnSpan), New XAttribute("F", If(c.Formula, "")),
                                      New XAttribute("T", If(c.Value Is Nothing, "", c.Value.GetType().FullName)),
                                      If(c.Value Is Nothing, "", Convert.ToString(c.Value, Globalization.CultureInfo.InvariantCulture))))
            Next
            For r = 0 To sv.RowCount - 1
                root.Add(New XElement("Row", New XAttribute("I", r), New XAttribute("H", sv.Rows(r).Height), New XAttribute("V", sv.Rows(r).Visible)))
            Next
            For c = 0 To sv.ColumnCount - 1
                root.Add(New XElement("Col", New XAttribute("I", c), New XAttribute("W", sv.Columns(c).Width), New XAttribute("V", sv.Columns(c).Visible)))
            Next
            Return root
        End Function

        Public Function Read(x As XElement) As SheetView
            Dim sv As New SheetView(CStr(x.Attribute("SheetName")))
            sv.RowCount = CInt(x.Attribute("Rows"))
            sv.ColumnCount = CInt(x.Attribute("Columns"))
            For Each e In x.Elements("Cell")
                Dim c = sv.Cells(CInt(e.Attribute("R")), CInt(e.Attribute("C")))
                c.RowSpan = CInt(e.Attribute("RS"))
                c.ColumnSpan = CInt(e.Attribute("CS"))
                If CStr(e.Attribute("F")) <> "" Then c.Formula = CStr(e.Attribute("F"))
                Dim t = CStr(e.Attribute("T"))
                If t <> "" Then
                    Dim tp = Type.GetType(t)
                    c.Value = If(tp Is Nothing, CObj(e.Value), Convert.ChangeType(e.Value, tp, Globalization.CultureInfo.InvariantCulture))
                End If
            Next
            For Each e In x.Elements("Row")
                sv.Rows(CInt(e.Attribute("I"))).Height = CSng(Val(CStr(e.Attribute("H"))))
                sv.Rows(CInt(e.Attribute("I"))).Visible = CBool(e.Attribute("V"))
            Next
            For Each e In x.Elements("Col")
                sv.Columns(CInt(e.Attribute("I"))).Width = CSng(Val(CStr(e.Attribute("W"))))
                sv.Columns(CInt(e.Attribute("I"))).Visible = CBool(e.Attribute("V"))
            Next
            Return sv
        End Function

    End Module

End Namespace
