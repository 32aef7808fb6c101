' Stand-in for AutoCAD: its DIMLINEAR command (the add-in sends it): two extension line origins, then the dimension
' line location; a horizontal or vertical rotated dimension in the current dimension style, layer and space.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Namespace AcadStandIn

    Partial Module CommandRegistry

        ''' <summary>DIMLINEAR: horizontal when the location lies above or below the two origins, vertical when it lies
        ''' beside them (the axis it lies farther out along decides), in the current UCS.</summary>
        Private Sub DimLinearCommand()
            Dim doc = Application.DocumentManager.MdiActiveDocument
            Dim ed = doc.Editor
            Dim r1 = ed.GetPoint(New PromptPointOptions(vbLf & "Specify first extension line origin: "))
            If r1.Status <> PromptStatus.OK Then Return
            Dim r2 = ed.GetPoint(New PromptPointOptions(vbLf & "Specify second extension line origin: ") With {.UseBasePoint = True, .BasePoint = r1.Value})
            If r2.Status <> PromptStatus.OK Then Return
            Dim r3 = ed.GetPoint(New PromptPointOptions(vbLf & "Specify dimension line location: "))
            If r3.Status <> PromptStatus.OK Then Return
            Dim p1 = r1.Value, p2 = r2.Value, p = r3.Value
            Dim outX = Math.Max(0, Math.Max(Math.Min(p1.X, p2.X) - p.X, p.X - Math.Max(p1.X, p2.X)))
            Dim outY = Math.Max(0, Math.Max(Math.Min(p1.Y, p2.Y) - p.Y, p.Y - Math.Max(p1.Y, p2.Y)))
            Dim ucs = ed.CurrentUserCoordinateSystem
            Dim xAxis = Vector3d.XAxis.TransformBy(ucs)
            Dim rotation = Math.Atan2(xAxis.Y, xAxis.X) + If(outX > outY, Math.PI / 2, 0.0)
            Dim db = doc.Database
            Using tr = db.TransactionManager.StartTransaction()
                Dim space = DirectCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                Dim d As New RotatedDimension(rotation, p1.TransformBy(ucs), p2.TransformBy(ucs), p.TransformBy(ucs), "", db.Dimstyle)
                d.SetDatabaseDefaults(db)
                space.AppendEntity(d)
                tr.AddNewlyCreatedDBObject(d, True)
                ed.WriteMessage(vbLf & "Dimension text = " & d.FormattedMeasurement)
                tr.Commit()
            End Using
        End Sub

    End Module

End Namespace
