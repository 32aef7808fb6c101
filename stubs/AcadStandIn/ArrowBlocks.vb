' Stand-in for AutoCAD: its built-in dimension arrowheads. Setting DIMBLK, DIMBLK1, DIMBLK2 or DIMLDRBLK to one of their
' names loads that arrowhead's block definition ("_DotSmall", "_None", ...) into the drawing, as AutoCAD does.
Namespace Autodesk.AutoCAD.DatabaseServices

    Friend Module ArrowBlocks
        Private ReadOnly Names As String() = {"ClosedBlank", "Closed", "Dot", "ArchTick", "Oblique", "Open", "Origin", "Origin2", "Open90", "Open30", "DotSmall", "DotBlank", "Small", "BoxBlank", "BoxFilled", "DatumBlank", "DatumFilled", "Integral", "None"}

        ''' <summary>Defines the block of a built-in arrowhead named by value (with or without its "_"), if the drawing
        ''' lacks it. Other values ("", ".", a user block's name) load nothing.</summary>
        Friend Sub Load(db As Database, value As String)
            Dim n = If(value, "").Trim().TrimStart("_"c)
            Dim known = Names.FirstOrDefault(Function(a) String.Equals(a, n, StringComparison.OrdinalIgnoreCase))
            If known Is Nothing OrElse db Is Nothing Then Return
            Dim bt = DirectCast(db.BlockTableId.Obj, BlockTable)
            If Not bt.Has("_" & known) Then bt.AddRaw(New BlockTableRecord() With {.Name = "_" & known}, db)
        End Sub
    End Module

End Namespace
