Option Compare Text

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Namespace SolneviaGeometry

    Public Class SolneviaGeometory
        Public Shared Function IsPaperSpace() As Boolean

            Dim ret As Boolean = False
            Dim psf_fg As Boolean = False

            Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
            Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor

            If db.TileMode = True Then psf_fg = False
            If db.PaperSpaceVportId = ed.CurrentViewportObjectId Then
                '--用紙空間にいると判定
                psf_fg = True
            End If

            ret = psf_fg

            Return ret
        End Function

        ''' <summary>
        ''' UserCoodinateSystemに相対的にするためのMatrix3dを出力する
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetUcsMatrix() As Matrix3d
            Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database

            Dim origin As Point3d
            Dim xdir As Vector3d
            Dim ydir As Vector3d

            If IsPaperSpace() Then
                origin = db.Pucsorg
                xdir = db.Pucsxdir
                ydir = db.Pucsydir
            Else
                origin = db.Ucsorg
                xdir = db.Ucsxdir
                ydir = db.Ucsydir
            End If

            Dim zdir As Vector3d = xdir.CrossProduct(ydir)

            Return Matrix3d.AlignCoordinateSystem(New Point3d(0, 0, 0), _
                                                  New Vector3d(1, 0, 0), _
                                                  New Vector3d(0, 1, 0), _
                                                  New Vector3d(0, 0, 1), _
                                                  origin, _
                                                  xdir, _
                                                  ydir, _
                                                  zdir)
        End Function

        ''' <summary>
        ''' 現在のUserCoodinateSystem内での座標をWorldCoodinateSystem内での座標に変換する
        ''' </summary>
        ''' <param name="Point">変換する点</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function UcsToWcs(ByVal Point As Point3d) As Point3d
            Dim matrix As Matrix3d = GetUcsMatrix()
            Return Point.TransformBy(matrix)
        End Function

        ''' <summary>
        ''' An entity is translated to its bounds max-min point multiplied by factor.
        ''' </summary>
        ''' <param name="Id"></param>
        ''' <param name="Factor"></param>
        ''' <remarks></remarks>
        Private Sub translateEntity(ByVal Id As ObjectId, ByVal Factor As Double)
            Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
            Dim trans As Transaction = db.TransactionManager.StartTransaction

            Try
                Dim ent As Entity = CType(trans.GetObject(Id, OpenMode.ForWrite), Entity)
                Dim bounds As Extents3d = CType(ent.Bounds, Extents3d)

                'Get a vector to translate the entity.
                Dim facePoint As Point3d = New Point3d(bounds.MaxPoint.X, _
                                                       bounds.MinPoint.Y, _
                                                       bounds.MinPoint.Z)
                Dim translateVector As Vector3d = Factor * (facePoint - bounds.MinPoint)

                'Get the displacement matrix.
                Dim m As Matrix3d = Matrix3d.Displacement(translateVector)

                'Transform the Entity using the translation matrix.
                ent.TransformBy(m)
                'Commit the transaction.
                trans.Commit()

            Finally
                If Not trans Is Nothing Then
                    trans.Dispose()
                End If
            End Try
        End Sub

    End Class
End Namespace
