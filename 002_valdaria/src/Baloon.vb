Option Compare Text

Imports adds.SysVar
Imports adds.Tools

Imports ac = Autodesk.AutoCAD
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports acDB = Autodesk.AutoCAD.DatabaseServices
Imports acEd = Autodesk.AutoCAD.EditorInput
Imports acGe = Autodesk.AutoCAD.Geometry

Imports aeck = IxveNia.SolneviaEditorInput

''' <summary>
''' Runs the BALOON command: each pass of the prompt loop asks for an arrow point, a balloon centre
''' and a number, then hands them to InsertBaloon, which places one block reference per pass.
''' </summary>
Module Baloon

    '=====================================================================
    '   'ADDS Command:  BALOON / 風船記号挿入
    '=====================================================================
    Friend Sub AECK_Baloon()

        '実寸の角度の参照
        Dim Vec As New acGe.Vector3d(1, 0, 0)
        ' The current UCS X axis is expressed in world coordinates, and its angle from world X
        ' about world Z becomes the block rotation, so the balloon reads level in the UCS; for
        ' example, a UCS turned 90 degrees gives nVec (0,1,0) and Rotation = π/2.
        Dim nVec = adds.Tools.UcsToWcs(Vec)
        Dim AppDir As New acGe.Vector3d(1, 0, 0)
        Dim Rotation As Double = AppDir.GetAngleTo(nVec, acGe.Vector3d.ZAxis)

        Try
            Dim Pnt1 As New acGe.Point3d
            Dim Pnt2 As New acGe.Point3d '風船記号
            Dim NumberString As String = ""
            Dim Bool As Boolean = True
            ' Each prompt returns False on Enter or cancel, and any False ends the loop, so the
            ' user can stop at any of the three prompts.
            Do While Bool
                Bool = aeck.SolneviaPrompt.GetPoint("矢印の位置を指定(Enterで終了)", Pnt1)
                If Bool Then
                    Bool = aeck.SolneviaPrompt.GetPointRubberBandArea("風船記号中心の位置を指定", Pnt1, Pnt2)
                    If Bool Then
                        ' NumberString keeps its value across passes: the first balloon gets no
                        ' default, and each later one offers INumber.GetNextNumber of the previous
                        ' number as the default.
                        If NumberString = "" Then
                            Bool = aeck.SolneviaPrompt.GetString("番号", NumberString, "")
                        Else
                            Bool = aeck.SolneviaPrompt.GetString("番号", NumberString, INumber.GetNextNumber(NumberString))
                        End If
                        If Bool Then InsertBaloon(Pnt1, Pnt2, Rotation, NumberString)
                    End If
                End If
            Loop
            ' The screen is refreshed once, after the whole loop has finished.
            acApp.UpdateScreen()

        Catch myErr As System.Exception
            aeck.SolneviaMessage.AcadMessage("「風船記号」を挿入できません")
        Finally

        End Try
    End Sub

    '=====================================================================
    '   'ADDS Command: 風船記号挿入
    '   BALOON
    '   引数 
    '       Pnt1:矢印指定位置 
    '       Pnt2:風船記号中央
    '       Rotation:見掛けの表示角度
    '       NumberString:風船記号内に表示する番号
    '=====================================================================
    Private Sub InsertBaloon(ByVal Pnt1 As acGe.Point3d, _
                           ByVal Pnt2 As acGe.Point3d, _
                           ByVal Rotation As Double, _
                           ByVal NumberString As String)

        '見掛けの適用
        '縮尺設定の参照
        Dim nDIMSCALE As Double = SysVarDouble("DIMSCALE")
        Dim nCANNOSCALEVALUE As Double = SysVarDouble("CANNOSCALEVALUE")

        'ブロック及び注釈モードの取得
        Dim nEntId As acDB.ObjectId
        Dim strBlockName As String = "BALOON"
        Dim bAnnoBlock As Boolean = False

        ' With DIMANNO = 1 the annotative variant BALOON_A is used and the scale is forced to 1,
        ' because the annotation scale, not DIMSCALE, sizes that block.
        If SysVarInteger("DIMANNO") = 1 Then
            strBlockName &= "_A"
            nDIMSCALE = 1 '注釈ブロックなのでSF1で作成
            bAnnoBlock = True
        End If

        '風船記号ブロック定義確認
        If GetBlockId(strBlockName).IsNull Then
            '読み込み
            Dim strResult As String = FindFile(strBlockName & ".DWG")
            ' If the drawing file cannot be found, the command returns without inserting anything.
            If IsNothing(strResult) Then
                aeck.SolneviaMessage.AcadMessage("「断面記号」のファイルが見つかりません")
                Exit Sub
            End If
            Call InsertDWG(strResult)
            aeck.SolneviaMessage.AcadMessage("「断面記号」ブロック定義をファイルから読み込みました")

            'オブジェクトハンドル取得
            nEntId = InsertBlk(strBlockName, Pnt1, IsPaperSpace(), "", nDIMSCALE, Rotation)
            '注釈ブロックフラグセット
            SetBlockAnno(nEntId, bAnnoBlock)
            '一旦消す
            EntDel(nEntId)
        End If

        Dim Pnt1_2D As New acGe.Point2d(Pnt1.X, Pnt1.Y)
        Dim Pnt2_2D As New acGe.Point2d(Pnt2.X, Pnt2.Y)
        ' The vector runs from the arrow point to the balloon centre, in the UCS coordinates the
        ' prompts returned.
        Dim Vec As New acGe.Vector2d(Pnt2_2D.X - Pnt1_2D.X, Pnt2_2D.Y - Pnt1_2D.Y)
        Dim xVec As New acGe.Vector2d(1, 0)

        ' Vec.Angle is measured counterclockwise from +X in the range 0 to 2π; for Pnt1 (0,0) and
        ' Pnt2 (3,4), Rotate ≈ 0.927 rad and Distance = 5.
        Dim Rotate As Double = Vec.Angle
        Dim Distance As Double = Pnt1_2D.GetDistanceTo(Pnt2_2D)

        Try
            ' Only the insertion point is converted to world coordinates; the leader length and
            ' angle stay relative to the UCS, because the block is already turned by Rotation.
            Pnt1 = UcsToWcs(Pnt1)
            nEntId = InsertBlk(strBlockName, Pnt1, IsPaperSpace(), "", nDIMSCALE, Rotation)
            '注釈ブロックフラグセット
            SetBlockAnno(nEntId, bAnnoBlock)

            ChangeAttVal(nEntId, NumberString) '番号
            ' The dynamic parameter names "引出線" and "角度" must match those defined in the block for
            ' these calls to take effect.
            SetPara(nEntId, "引出線", Distance) '引出線長さ
            SetPara(nEntId, "角度", Rotate) '角度


        Catch myErr As System.Exception
            aeck.SolneviaMessage.AcadMessage("「風船記号」を挿入できません")
        End Try

    End Sub

End Module
