Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports IxveNia.SolneviaRuntime.SolneviaDefine




Namespace SolneviaDataExtraction
''' <summary>
''' sample class
''' </summary>
Public Class sample
End Class
End Namespace
