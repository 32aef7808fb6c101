' Lets the user show or hide model-space entities of the active drawing by category through a tree
' of checkboxes. ReadDwg scans model space, sorts each entity's ObjectId into one of seventeen
' lists by its exact runtime type name, then labels and enables each leaf checkbox from its list's
' count and enables a group box when any of its children is enabled. Group boxes only copy their
' state down to their children. Each leaf's change runs CheckBox_CheckedChanged, which sets
' Visible on every entity in the matching list inside a locked, committed transaction. The lists
' are the state shared between scan and toggles and stay as they are until the next scan, so until
' ReadDwg has run every list is empty and a toggle changes nothing.
Option Compare Text
Option Explicit On

Imports System
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports adds180.Win32
Imports adds180.AcadSysVar
Imports adds180.DataControl
Imports adds180.Util
Imports adds180.adds
Imports adds180.DorvaliaFunctions
Imports AcadApp = Autodesk.AutoCAD.ApplicationServices.Application

Public Class ControlViewByObj

    ''' <summary>
    ''' Each list holds ObjectIds rather than opened entities. ReadDwg fills them and
    ''' CheckBox_CheckedChanged reads them; ids stay usable across transactions, while opened
    ''' objects do not.
    ''' </summary>
    Dim PlineList As New ArrayList
    Dim SPLineList As New ArrayList
    Dim LineList As New ArrayList
    Dim ArcList As New ArrayList
    Dim PointList As New ArrayList
    Dim EllipseList As New ArrayList
    Dim BlockList As New ArrayList
    Dim CircleList As New ArrayList
    Dim DimList As New ArrayList
    Dim TextList As New ArrayList
    Dim MTextList As New ArrayList
    Dim MlineList As New ArrayList
    Dim TableList As New ArrayList
    Dim RegionList As New ArrayList
    Dim HatchList As New ArrayList
    Dim LeaderList As New ArrayList
    Dim OthersList As New ArrayList


    '全ての操作
    Private Sub CheckBoxAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxAll.CheckedChanged
        ' Setting Checked to the value it already has raises no CheckedChanged, so only boxes
        ' whose state really changes pass the change further down and on to the leaf handler.
        CheckBoxEnts.Checked = Me.CheckBoxAll.Checked
        CheckBoxOthers.Checked = Me.CheckBoxAll.Checked
    End Sub
    '一般図形の操作
    Private Sub CheckBoxEnts_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxEnts.CheckedChanged
        ' Point, Hatch, Region, Table and Block have no subgroup and are leaf boxes set directly
        ' here; Others is set only from CheckBoxAll.
        CheckBoxLines.Checked = CheckBoxEnts.Checked
        CheckBoxArcs.Checked = CheckBoxEnts.Checked
        CheckBoxPoint.Checked = CheckBoxEnts.Checked
        CheckBoxAno.Checked = CheckBoxEnts.Checked
        CheckBoxHatch.Checked = CheckBoxEnts.Checked
        CheckBoxRegion.Checked = CheckBoxEnts.Checked
        CheckBoxTable.Checked = CheckBoxEnts.Checked
        CheckBoxBlock.Checked = CheckBoxEnts.Checked
    End Sub

    '線の操作
    Private Sub CheckBoxLines_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxLines.CheckedChanged
        CheckBoxLine.Checked = CheckBoxLines.Checked
        CheckBoxSPLine.Checked = CheckBoxLines.Checked
        CheckBoxPline.Checked = CheckBoxLines.Checked
        CheckBoxMline.Checked = CheckBoxLines.Checked
    End Sub

    '円・曲線の操作
    Private Sub CheckBoxArcs_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxArcs.CheckedChanged
        CheckBoxEllipse.Checked = CheckBoxArcs.Checked
        CheckBoxCircle.Checked = CheckBoxArcs.Checked
        CheckBoxArc.Checked = CheckBoxArcs.Checked
    End Sub

    '文字・寸法の操作
    Private Sub CheckBoxAno_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxAno.CheckedChanged
        CheckBoxLeader.Checked = CheckBoxAno.Checked
        CheckBoxDim.Checked = CheckBoxAno.Checked
        CheckBoxText.Checked = CheckBoxAno.Checked
        CheckBoxMText.Checked = CheckBoxAno.Checked
    End Sub

    ''' <summary>
    ''' The button is the usual way to scan the drawing, and a failed toggle also calls this handler
    ''' to rescan.
    ''' </summary>
    Private Sub ButtonForInit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonForInit.Click
        ReadDwg()
    End Sub

    ''' <summary>
    ''' Shows the list's count in the box's label and enables the box only when the list has ids.
    ''' Everything from the first space on is treated as an earlier count and cut off first, so
    ''' repeated scans don't stack counts: "Line (12)" becomes "Line", then "Line (5)" for five ids.
    ''' </summary>
    Private Sub CheckThisDrawing(ByVal pLst As ArrayList, ByRef CheckBox As CheckBox)

        If pLst.Count > 0 Then
            CheckBox.Enabled = True
            If InStr(CheckBox.Text, " ") > 0 Then
                CheckBox.Text = Mid(CheckBox.Text, 1, InStr(CheckBox.Text, " ") - 1)
            End If
            CheckBox.Text = CheckBox.Text & " (" & pLst.Count.ToString & ")"
        Else
            ' An empty list disables the box and drops the count from its text.
            CheckBox.Enabled = False
            If InStr(CheckBox.Text, " ") > 0 Then
                CheckBox.Text = Mid(CheckBox.Text, 1, InStr(CheckBox.Text, " ") - 1)
            End If
        End If

    End Sub

    ''' <summary>
    ''' One handler for all seventeen leaf boxes: a checked box makes every entity in its list
    ''' visible, an unchecked one hides them all.
    ''' </summary>
    Private Sub CheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        CheckBoxBlock.CheckedChanged, _
        CheckBoxMText.CheckedChanged, _
        CheckBoxText.CheckedChanged, _
        CheckBoxTable.CheckedChanged, _
        CheckBoxSPLine.CheckedChanged, _
        CheckBoxRegion.CheckedChanged, _
        CheckBoxPoint.CheckedChanged, _
        CheckBoxPline.CheckedChanged, _
        CheckBoxOthers.CheckedChanged, _
        CheckBoxMline.CheckedChanged, _
        CheckBoxLine.CheckedChanged, _
        CheckBoxLeader.CheckedChanged, _
        CheckBoxHatch.CheckedChanged, _
        CheckBoxEllipse.CheckedChanged, _
        CheckBoxDim.CheckedChanged, _
        CheckBoxCircle.CheckedChanged, _
        CheckBoxArc.CheckedChanged

        'メモリの鍵
        Dim docLock = _
         AcadApp.DocumentManager.MdiActiveDocument.LockDocument()
        '作業中の図面のデータベース
        Dim db As Database = _
         AcadApp.DocumentManager.MdiActiveDocument.Database
        ' The transaction is opened before the list is chosen so that the Finally block can always
        ' dispose it together with the document lock.
        Dim tm As TransactionManager = db.TransactionManager
        Dim myT As Transaction = tm.StartTransaction()
        Try
            Dim tmpLst As ArrayList = Nothing
            ' The sender is matched by reference to pick the list that belongs to the clicked box.
            If sender Is CheckBoxPline Then
                tmpLst = PlineList
            ElseIf sender Is CheckBoxSPLine Then
                tmpLst = SPLineList
            ElseIf sender Is CheckBoxLine Then
                tmpLst = LineList
            ElseIf sender Is CheckBoxArc Then
                tmpLst = ArcList
            ElseIf sender Is CheckBoxPoint Then
                tmpLst = PointList
            ElseIf sender Is CheckBoxEllipse Then
                tmpLst = EllipseList
            ElseIf sender Is CheckBoxBlock Then
                tmpLst = BlockList
            ElseIf sender Is CheckBoxCircle Then
                tmpLst = CircleList
            ElseIf sender Is CheckBoxDim Then
                tmpLst = DimList
            ElseIf sender Is CheckBoxText Then
                tmpLst = TextList
            ElseIf sender Is CheckBoxMText Then
                tmpLst = MTextList
            ElseIf sender Is CheckBoxMline Then
                tmpLst = MlineList
            ElseIf sender Is CheckBoxTable Then
                tmpLst = TableList
            ElseIf sender Is CheckBoxRegion Then
                tmpLst = RegionList
            ElseIf sender Is CheckBoxHatch Then
                tmpLst = HatchList
            ElseIf sender Is CheckBoxLeader Then
                tmpLst = LeaderList
            ElseIf sender Is CheckBoxOthers Then
                tmpLst = OthersList
            End If

            ' With an empty list nothing is committed; disposing the transaction in Finally then
            ' ends it without changes.
            If tmpLst.Count > 0 Then
                Try
                    Dim chkBx As CheckBox = DirectCast(sender, CheckBox)
                    '非表示属性の編集
                    For Each obj As ObjectId In tmpLst
                        ' The ids come from the last ReadDwg. An object erased since then, or an
                        ' id from another drawing after the active document changed, is skipped.
                        If obj.Database IsNot db OrElse obj.IsErased Then Continue For
                        ' The entity is opened for write without forcing locked layers open, so an
                        ' entity on a locked layer raises an AutoCAD exception here, caught below.
                        Dim ent As Entity = tm.GetObject(obj, OpenMode.ForWrite, False, False)
                        If chkBx.Checked Then
                            ent.Visible = True
                        Else
                            ent.Visible = False
                        End If
                    Next
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    ' On failure the drawing is rescanned to rebuild the lists and labels. This
                    ' runs while myT is still open, so ReadDwg's transaction nests inside it, and
                    ' entities changed before the failure keep their new visibility because myT is
                    ' still committed afterwards.
                    ButtonForInit_Click(Me, e)
                End Try
                myT.Commit()
                '再生成なし
                AcadApp.UpdateScreen()
                'ツリー再描画
                Dim pane As AppPane = AppPane.GetInstance()
                ' The pane is refreshed after the commit so that it reads the new visibility.
                pane.Refresh()
            End If

            ' Exit Sub still passes through Finally, so the transaction and the lock are disposed
            ' on every path.
            Exit Sub
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            '異常じゃ、中止じゃ！
            myT.Abort()
        Finally
            myT.Dispose()
            docLock.Dispose()
        End Try

    End Sub


    ''' <summary>
    ''' Rebuilds all seventeen lists from the model-space block record only, so entities in
    ''' paper-space layouts or inside block definitions are never listed. Objects are opened only
    ''' for read, and the transaction is committed at the end.
    ''' </summary>
    Friend Sub ReadDwg()

        '作業中の図面のデータベース
        Dim db As Database = _
         AcadApp.DocumentManager.MdiActiveDocument.Database

        Dim tm As TransactionManager = db.TransactionManager
        Dim myT As Transaction = tm.StartTransaction()
        Try
            ' Clearing first keeps a rescan from adding the same ids twice.
            PlineList.Clear()
            SPLineList.Clear()
            LineList.Clear()
            ArcList.Clear()
            PointList.Clear()
            EllipseList.Clear()
            BlockList.Clear()
            CircleList.Clear()
            DimList.Clear()
            TextList.Clear()
            MTextList.Clear()
            MlineList.Clear()
            TableList.Clear()
            RegionList.Clear()
            HatchList.Clear()
            LeaderList.Clear()
            OthersList.Clear()

            ' 図面の全てのモデル空間にあるオブジェクトを読み取り
            Dim btbl As BlockTable = _
                tm.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord = _
                tm.GetObject(btbl(BlockTableRecord.ModelSpace), _
                OpenMode.ForRead, False)

            For Each btrObj As ObjectId In btr
                Dim obj As DBObject = tm.GetObject(btrObj, OpenMode.ForRead, False, False)
                ' Matching is on the exact runtime type name, so any type not named here, such as
                ' a Solid3d or a subclass of a listed type, falls into OthersList. Under Option
                ' Compare Text the Select Case comparison ignores case.
                Select Case obj.GetType.ToString
                    Case "Autodesk.AutoCAD.DatabaseServices.Dimension", _
                    "Autodesk.AutoCAD.DatabaseServices.AlignedDimension", _
                    "Autodesk.AutoCAD.DatabaseServices.ArcDimension", _
                    "Autodesk.AutoCAD.DatabaseServices.DiametricDimension", _
                    "Autodesk.AutoCAD.DatabaseServices.Point3AngularDimension", _
                    "Autodesk.AutoCAD.DatabaseServices.LineAngularDimension2", _
                    "Autodesk.AutoCAD.DatabaseServices.OrdinateDimension", _
                    "Autodesk.AutoCAD.DatabaseServices.RadialDimension", _
                    "Autodesk.AutoCAD.DatabaseServices.RadialDimensionLarge", _
                    "Autodesk.AutoCAD.DatabaseServices.RotatedDimension"
                        DimList.Add(btrObj)
                        Continue For
                    ' Old-style 2D and 3D polylines and the lightweight Polyline share one list
                    ' and one checkbox.
                    Case "Autodesk.AutoCAD.DatabaseServices.Polyline2d", _
                    "Autodesk.AutoCAD.DatabaseServices.Polyline3d", _
                    "Autodesk.AutoCAD.DatabaseServices.Polyline"
                        PlineList.Add(btrObj)
                        Continue For
                    Case "Autodesk.AutoCAD.DatabaseServices.Line"
                        LineList.Add(btrObj)
                    Case "Autodesk.AutoCAD.DatabaseServices.Arc"
                        ArcList.Add(btrObj)
                    Case "Autodesk.AutoCAD.DatabaseServices.Circle"
                        CircleList.Add(btrObj)
                    Case "Autodesk.AutoCAD.DatabaseServices.Ellipse"
                        EllipseList.Add(btrObj)
                    Case "Autodesk.AutoCAD.DatabaseServices.DBPoint"
                        PointList.Add(btrObj)
                    ' Block references and multi-insert blocks (MInsertBlock, below) both go to
                    ' BlockList, so one checkbox controls both.
                    Case "Autodesk.AutoCAD.DatabaseServices.BlockReference"
                        BlockList.Add(btrObj)
                    Case "Autodesk.AutoCAD.DatabaseServices.Spline"
                        SPLineList.Add(btrObj)
                    Case "Autodesk.AutoCAD.DatabaseServices.Mline"
                        MlineList.Add(btrObj)
                    Case "Autodesk.AutoCAD.DatabaseServices.DBText"
                        TextList.Add(btrObj)
                    Case "Autodesk.AutoCAD.DatabaseServices.Leader"
                        LeaderList.Add(btrObj)
                    Case "Autodesk.AutoCAD.DatabaseServices.MText"
                        MTextList.Add(btrObj)
                    Case "Autodesk.AutoCAD.DatabaseServices.Hatch"
                        HatchList.Add(btrObj)
                    Case "Autodesk.AutoCAD.DatabaseServices.Region"
                        RegionList.Add(btrObj)
                    Case "Autodesk.AutoCAD.DatabaseServices.Table"
                        TableList.Add(btrObj)
                    Case "Autodesk.AutoCAD.DatabaseServices.MInsertBlock"
                        BlockList.Add(btrObj)
                    Case Else
                        OthersList.Add(btrObj)
                End Select
            Next

            ' Reached only when the scan completes. If it throws an AutoCAD exception, the lists
            ' keep the ids gathered before the failure and the labels and enabled states stay as
            ' they were.
            CheckThisDrawing(PlineList, CheckBoxPline)
            CheckThisDrawing(SPLineList, CheckBoxSPLine)
            CheckThisDrawing(LineList, CheckBoxLine)
            CheckThisDrawing(ArcList, CheckBoxArc)
            CheckThisDrawing(PointList, CheckBoxPoint)
            CheckThisDrawing(EllipseList, CheckBoxEllipse)
            CheckThisDrawing(BlockList, CheckBoxBlock)
            CheckThisDrawing(CircleList, CheckBoxCircle)
            CheckThisDrawing(DimList, CheckBoxDim)
            CheckThisDrawing(TextList, CheckBoxText)
            CheckThisDrawing(MTextList, CheckBoxMText)
            CheckThisDrawing(MlineList, CheckBoxMline)
            CheckThisDrawing(TableList, CheckBoxTable)
            CheckThisDrawing(RegionList, CheckBoxRegion)
            CheckThisDrawing(HatchList, CheckBoxHatch)
            CheckThisDrawing(LeaderList, CheckBoxLeader)
            CheckThisDrawing(OthersList, CheckBoxOthers)
            ' A group box is enabled when any of its children is enabled. The order matters: Ents
            ' reads Lines, Arcs and Ano, and All reads Ents, so each line must run after the lines
            ' it depends on.
            CheckBoxLines.Enabled = CheckBoxPline.Enabled Or CheckBoxSPLine.Enabled Or CheckBoxMline.Enabled Or CheckBoxLine.Enabled
            CheckBoxArcs.Enabled = CheckBoxArc.Enabled Or CheckBoxCircle.Enabled Or CheckBoxEllipse.Enabled
            CheckBoxAno.Enabled = CheckBoxMText.Enabled Or CheckBoxText.Enabled Or CheckBoxDim.Enabled Or CheckBoxLeader.Enabled
            CheckBoxEnts.Enabled = CheckBoxLines.Enabled Or CheckBoxArcs.Enabled Or CheckBoxPoint.Enabled Or CheckBoxAno.Enabled Or CheckBoxHatch.Enabled Or CheckBoxRegion.Enabled Or CheckBoxTable.Enabled Or CheckBoxBlock.Enabled
            CheckBoxAll.Enabled = CheckBoxEnts.Enabled Or CheckBoxOthers.Enabled

            '変更をコミット
            myT.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            '異常じゃ、中止じゃ！
            myT.Abort()
        Finally
            ' Disposing here ends the transaction on both paths; after an abort the dispose only
            ' frees it.
            myT.Dispose()
        End Try

    End Sub

End Class
