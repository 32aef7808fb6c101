' Stand-in for AutoCAD: the drawing as plain text, one entity a line ("handle Type layer name=value ..."), which is
' both the host's printout of a drawing and the stand-in's drawing file format (read back by ReadDwgFile).
Imports System.IO
Imports System.Globalization
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.DatabaseServices

    Friend Module DrawingText
        Friend Sub Write(db As Database, w As TextWriter)
            Dim ld = DirectCast(db.LayoutDictionaryId.Obj, DBDictionary)
            Dim layouts = ld.Select(Function(e) DirectCast(e.Value.Obj, Layout)).OrderBy(Function(l) l.TabOrder).ToList()
            For Each lay In layouts
                Dim btr = DirectCast(lay.BlockTableRecordId.Obj, BlockTableRecord)
                For Each id In btr.EntityIds
                    If id.IsErased Then Continue For
                    Dim e = DirectCast(id.Obj, Entity)
                    ' Viewport number 1 is the paper-space viewport that AutoCAD keeps on each
                    ' initialized layout. It is left out of the text, so only the viewports a
                    ' drawing adds appear there.
                    If TypeOf e Is Viewport AndAlso DirectCast(e, Viewport).Number = 1 Then Continue For
                    Dim line = e.Handle.ToString() & " " & e.GetType().Name & " " & Quote(e.Layer)
                    Dim d = e.Describe()
                    If d <> "" Then line &= " " & d
                    If e._color IsNot Nothing AndAlso Not e._color.IsByLayer Then line &= " color=" & e._color.ColorIndex
                    If Not e.Visible Then line &= " visible=0"
                    If e.Annotative = AnnotativeStates.True Then line &= " annotative=1"
                    If lay.LayoutName <> "Model" Then line &= " space=" & Quote(lay.LayoutName)
                    w.WriteLine(line)
                Next
            Next
            w.Flush()
        End Sub

        Private Function Tokens(line As String) As List(Of String)
            Dim r As New List(Of String)
            Dim sb As New Text.StringBuilder()
            Dim inQ = False, i = 0
            While i < line.Length
                Dim c = line(i)
                If inQ Then
                    If c = "\"c AndAlso i + 1 < line.Length Then
                        i += 1
                        sb.Append(If(line(i) = "n"c, vbLf, line(i).ToString()))
                    ElseIf c = """"c Then
                        inQ = False
                    Else
                        sb.Append(c)
                    End If
                ElseIf c = """"c Then
                    inQ = True
                ElseIf c = " "c Then
                    If sb.Length > 0 Then r.Add(sb.ToString()) : sb.Clear()
                Else
                    sb.Append(c)
                End If
                i += 1
            End While
            If sb.Length > 0 Then r.Add(sb.ToString())
            Return r
        End Function

        Private Function D(s As String) As Double
            Return Double.Parse(s, CultureInfo.InvariantCulture)
        End Function
        Private Function P3(s As String) As Point3d
            Dim a = s.Split(","c)
            Return New Point3d(D(a(0)), D(a(1)), If(a.Length > 2, D(a(2)), 0))
        End Function

        Friend Sub Read(db As Database, lines As IEnumerable(Of String))
            Dim bt = DirectCast(db.BlockTableId.Obj, BlockTable)
            Dim ms = DirectCast(bt(BlockTableRecord.ModelSpace).Obj, BlockTableRecord)
            Dim lt = DirectCast(db.LayerTableId.Obj, LayerTable)
            ' Records made while reading (layers, blocks, attributes) take handles above those the lines show.
            For Each raw In lines
                Dim shown As Long
                If Long.TryParse(raw.Trim().Split(" "c)(0), NumberStyles.HexNumber, CultureInfo.InvariantCulture, shown) Then db.NextHandle = Math.Max(db.NextHandle, shown + 1)
            Next
            For Each raw In lines
                Dim line = raw.Trim()
                If line = "" Then Continue For
                If line.StartsWith("#") Then
                    If line.StartsWith("# insbase=") Then db.Insbase = P3(line.Substring(10))
                    If line.StartsWith("# pagesetup=") Then DrawingPageSetups.ReadPageSetup(db, line)
                    ' named objects that are not entities: an (empty) group, a layer filter
                    If line.StartsWith("# group=") Then DirectCast(db.GroupDictionaryId.Obj, DBDictionary).SetAtRaw(line.Substring(8).Trim(""""c), New Group(), db)
                    If line.StartsWith("# layerfilter=") Then db.LayerFilters.Root.NestedFilters.Add(New LayerManager.LayerFilter() With {.Name = line.Substring(14).Trim(""""c), .Parent = db.LayerFilters.Root})
                    Continue For
                End If
                Dim t = Tokens(line)
                If t.Count < 3 Then Continue For
                Dim kv As New Dictionary(Of String, String)
                Dim attrs As New List(Of KeyValuePair(Of String, String))
                For Each tok In t.Skip(3)
                    Dim eq = tok.IndexOf("="c)
                    If eq < 0 Then Continue For
                    Dim k = tok.Substring(0, eq), v = tok.Substring(eq + 1)
                    If k.StartsWith("attr:") Then attrs.Add(New KeyValuePair(Of String, String)(k.Substring(5), v)) Else kv(k) = v
                Next
                Dim g = Function(k As String, dflt As String) If(kv.ContainsKey(k), kv(k), dflt)
                Dim e As Entity
                Select Case t(1)
                    Case "Line" : e = New Line(P3(g("start", "0,0")), P3(g("end", "0,0")))
                    ' The normal is always the Z axis, because the text keeps no normal. A circle
                    ' read back therefore lies parallel to the world XY plane, while an AutoCAD
                    ' drawing can hold circles with any normal.
                    Case "Circle" : e = New Circle(P3(g("center", "0,0")), Vector3d.ZAxis, D(g("radius", "1")))
                    ' The text gives angles in degrees, but the AutoCAD API takes radians, so each
                    ' angle is multiplied by pi/180. For example, start=90 becomes about 1.5708.
                    Case "Arc" : e = New Arc(P3(g("center", "0,0")), D(g("radius", "1")), D(g("start", "0")) * Math.PI / 180, D(g("end", "0")) * Math.PI / 180)
                    Case "DBPoint" : e = New DBPoint(P3(g("position", "0,0")))
                    Case "Polyline"
                        Dim pl As New Polyline()
                        Dim i = 0
                        For Each v In g("vertices", "").Split(";"c)
                            If v = "" Then Continue For
                            Dim bulge = 0.0
                            Dim m = Text.RegularExpressions.Regex.Match(v, "^([^bw]+)(?:b([^w]+))?(?:w([^/]+)/(.+))?$")
                            Dim xy = m.Groups(1).Value.Split(","c)
                            If m.Groups(2).Success Then bulge = D(m.Groups(2).Value)
                            Dim sw = If(m.Groups(3).Success, D(m.Groups(3).Value), 0), ew = If(m.Groups(4).Success, D(m.Groups(4).Value), 0)
                            pl.AddVertexAt(i, New Point2d(D(xy(0)), D(xy(1))), bulge, sw, ew)
                            i += 1
                        Next
                        pl.Closed = g("closed", "0") = "1"
                        pl.Elevation = D(g("elevation", "0"))
                        e = pl
                    Case "DBText", "AttributeDefinition"
                        Dim tx As DBText = If(t(1) = "DBText", New DBText(), New AttributeDefinition() With {.Tag = g("tag", ""), .Prompt = g("prompt", g("tag", ""))})
                        tx._pos = P3(g("position", "0,0")) : tx._h = D(g("height", "2.5")) : tx._rot = D(g("rotation", "0")) * Math.PI / 180
                        tx._text = g("text", "")
                        e = tx
                    Case "MText"
                        Dim mt As New MText()
                        mt._loc = P3(g("location", "0,0")) : mt._h = D(g("height", "2.5")) : mt._rot = D(g("rotation", "0")) * Math.PI / 180
                        mt._contents = g("text", "")
                        e = mt
                    Case "RotatedDimension"
                        Dim dst = DirectCast(db.DimStyleTableId.Obj, DimStyleTable)
                        e = New RotatedDimension(D(g("rotation", "0")) * Math.PI / 180, P3(g("xline1", "0,0")), P3(g("xline2", "0,0")), P3(g("dimline", "0,0")), g("text", ""), If(dst.Has(g("style", "")), dst(g("style", "")), ObjectId.Null))
                    Case "MLeader"
                        Dim ml As New MLeader()
                        For Each ln In g("lines", "").Split("|"c)
                            If ln = "" Then Continue For
                            ml._leaders.Add(New List(Of Integer) From {ml._lines.Count})
                            ml._lines.Add(ln.Split(";"c).Select(Function(p) P3(p)).ToList())
                        Next
                        If kv.ContainsKey("text") Then ml._mtext = New MText() With {._loc = P3(g("textlocation", "0,0")), ._contents = g("text", "")} : ml.TextHeight = D(g("height", "4"))
                        e = ml
                    Case "BlockReference"
                        If Not bt.Has(g("name", "")) Then bt.AddRaw(New BlockTableRecord() With {.Name = g("name", "")}, db)
                        Dim sc = P3(g("scale", "1,1,1"))
                        e = New BlockReference(P3(g("position", "0,0")), bt(g("name", ""))) With {._rot = D(g("rotation", "0")) * Math.PI / 180, ._scale = New Scale3d(sc.X, sc.Y, sc.Z)}
                    Case "Table"
                        Dim tb As New Table() With {.Position = P3(g("position", "0,0"))}
                        For Each row In g("cells", "").Split("|"c)
                            tb._cells.Add(row.Split(";"c).Select(Function(c) New Cell() With {.TextString = c}).ToList())
                        Next
                        e = tb
                    Case Else
                        Continue For
                End Select
                Dim layer = t(2)
                If Not lt.Has(layer) Then lt.AddRaw(New LayerTableRecord() With {.Name = layer}, db)
                e._layer = layer
                If kv.ContainsKey("color") Then e._color = Colors.Color.FromColorIndex(Colors.ColorMethod.ByAci, CShort(kv("color")))
                If kv.ContainsKey("visible") Then e.Visible = kv("visible") <> "0"
                If kv.ContainsKey("annotative") AndAlso kv("annotative") = "1" Then e._annotative = AnnotativeStates.True
                Dim space = ms
                If kv.ContainsKey("space") Then
                    Dim ld = DirectCast(db.LayoutDictionaryId.Obj, DBDictionary)
                    If ld.Contains(kv("space")) Then space = DirectCast(DirectCast(ld.GetAt(kv("space")).Obj, Layout).BlockTableRecordId.Obj, BlockTableRecord)
                End If
                ' block="NAME": the entity belongs to that block's definition (made when first named)
                If kv.ContainsKey("block") Then
                    If Not bt.Has(kv("block")) Then bt.AddRaw(New BlockTableRecord() With {.Name = kv("block")}, db)
                    space = DirectCast(bt(kv("block")).Obj, BlockTableRecord)
                End If
                Dim h As Long
                ' AutoCAD assigns a handle itself when an entity is added. Here, the hex handle
                ' from the line is set through WantedHandle before AppendRaw, so the entity gets
                ' the handle the text shows.
                If Long.TryParse(t(0), Globalization.NumberStyles.HexNumber, CultureInfo.InvariantCulture, h) Then db.WantedHandle = h
                space.AppendRaw(e)
                ' attr:TAG="value": an attribute of the insert, placed as its block's definition of that tag places it
                For Each a In attrs
                    Dim br = DirectCast(e, BlockReference)
                    Dim ar As New AttributeReference(br.Position, "", a.Key, ObjectId.Null) With {._layer = br._layer}
                    Dim def = DirectCast(br._btr.Obj, BlockTableRecord).EntityIds.Select(Function(i) TryCast(i.Obj, AttributeDefinition)).FirstOrDefault(Function(x) x IsNot Nothing AndAlso x.Tag = a.Key)
                    If def IsNot Nothing Then ar.SetAttributeFromBlock(def, br.BlockTransform)
                    ar._text = a.Value
                    db.AddObject(ar, br.ObjectId) : br._attrs.Add(ar.ObjectId)
                Next
            Next
        End Sub
    End Module

End Namespace
