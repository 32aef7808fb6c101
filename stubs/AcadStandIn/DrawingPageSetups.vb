' Stand-in for AutoCAD: the named page setups a stand-in drawing file holds (read by ReadDwgFile, so ObjectDBX's
' AxDbDocument.PlotConfigurations lists them), one line each:
'   # pagesetup="A3横" device="DWG To PDF.pc3" media="ISO_full_bleed_A3_(420.00_x_297.00_MM)" rotation=90 type=Extents
'     centered=1 origin=5,7 stylesheet="A3.ctb" scale=1:100
' (on one line). rotation is 0, 90, 180 or 270; type a PlotType name; scale "N:D" (custom) or "fit". A key left out keeps
' the value of a new page setup.
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.DatabaseServices

    Friend Module DrawingPageSetups
        Friend Sub ReadPageSetup(db As Database, line As String)
            Dim kv As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For Each m As Match In Regex.Matches(line, "(\w+)=(?:""([^""]*)""|(\S+))")
                kv(m.Groups(1).Value) = If(m.Groups(2).Success, m.Groups(2).Value, m.Groups(3).Value)
            Next
            If Not kv.ContainsKey("pagesetup") OrElse kv("pagesetup") = "" Then Return
            Dim n = Function(s As String) Double.Parse(s, CultureInfo.InvariantCulture)
            Dim ps As New PlotSettings(False) With {.PlotSettingsName = kv("pagesetup")}
            If kv.ContainsKey("device") Then ps.PlotConfigurationName = kv("device")
            If kv.ContainsKey("media") Then ps.CanonicalMediaName = kv("media")
            If kv.ContainsKey("rotation") Then ps.PlotRotation = CType(CInt(n(kv("rotation"))) \ 90 Mod 4, PlotRotation)
            If kv.ContainsKey("type") Then ps.PlotType = CType([Enum].Parse(GetType(PlotType), kv("type"), True), PlotType)
            If kv.ContainsKey("centered") Then ps.PlotCentered = kv("centered") = "1"
            If kv.ContainsKey("origin") Then
                Dim xy = kv("origin").Split(","c)
                ps.PlotOrigin = New Point2d(n(xy(0)), n(xy(1)))
            End If
            If kv.ContainsKey("stylesheet") Then ps.CurrentStyleSheet = kv("stylesheet")
            If kv.ContainsKey("scale") Then
                If kv("scale").Equals("fit", StringComparison.OrdinalIgnoreCase) Then
                    ps.UseStandardScale = True : ps.StdScaleType = StdScaleType.ScaleToFit
                Else
                    Dim nd = kv("scale").Split(":"c)
                    ps.UseStandardScale = False : ps.CustomPrintScale = New CustomScale(n(nd(0)), n(nd(1)))
                End If
            End If
            DirectCast(db.PlotSettingsDictionaryId.Obj, DBDictionary).SetAtRaw(ps.PlotSettingsName, ps, db)
        End Sub
    End Module

End Namespace
