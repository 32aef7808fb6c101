' Provides AutoCAD helpers for the active drawing: two small point-geometry tests on Tools, and a
' Views class that finds, lists, deletes, restores and creates named views in the drawing's view
' table. Each method that opens the view table starts its own transaction on the database's
' transaction manager, commits on success and aborts on an exception, reporting the error through
' SolneviaMessage instead of rethrowing. Creation runs in layers: CreateViewNow and the
' point-based CreateView overloads measure screen and UCS state, skip names CheckView already
' finds, then delegate to one of the two record-building CreateView overloads. Option Compare Text
' makes every = and <> string comparison here case-insensitive.
Option Compare Text
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Application = Autodesk.AutoCAD.ApplicationServices.Application

Partial Public Class Tools
#Region "IntersectWith_4Point(4点による交点座標を求める)"
    ' Parameters: (入力)PntA,PntB,PntC,PntD 
    ' Parameters:  (出力)交点座標(Point3d)
    ' Return: True（成功）,False（失敗）--- 
    '
    '
#End Region
    ''' <summary>
    ''' Builds two unbounded Line3d objects, one through PntA and PntB and one through PntC and
    ''' PntD, and returns the first point IntersectWith reports. Because they are infinite lines,
    ''' A=(0,0,0), B=(1,0,0), C=(5,-1,0), D=(5,1,0) yields (5,0,0) even though the first pair stops
    ''' at x=1.
    ''' </summary>
    Public Shared Function IntersectWith_4Point(PntA As Point3d, PntB As Point3d, PntC As Point3d, PntD As Point3d) As Point3d
        Dim Intpnt As Point3d
        ' Starts as the origin and stays there when the lines do not meet or an Autodesk runtime
        ' exception is caught, so callers receive (0,0,0) in those cases.
        Intpnt = New Point3d
        Dim ObjL1 As New Line3d(PntA, PntB)
        Dim ObjL2 As New Line3d(PntC, PntD)
        Try
            Dim Pnts() As Point3d
            Pnts = ObjL1.IntersectWith(ObjL2)
            ' IntersectWith can give Nothing or an empty array when there is no crossing; both are
            ' checked before indexing.
            If Pnts IsNot Nothing AndAlso Pnts.Length > 0 Then Intpnt = Pnts(0)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        Finally
            ObjL1 = Nothing : ObjL2 = Nothing
        End Try
        Return Intpnt
    End Function

#Region "Check_Points(点座標が指定範囲内かをチェックします)"
    ' Parameters: (入力)PntA,PntB,Len 
    ' Parameters:  (出力)True:指定範囲内　False:指定範囲外
    ' Return: True（成功）,False（失敗）--- 
    '
    '
#End Region
    ''' <summary>
    ''' Tests whether PntB lies inside an axis-aligned box reaching Len in each direction from PntA,
    ''' with a strict comparison on every axis. With Len=1, an offset of (0.5,0.9,0) passes, an
    ''' offset of exactly 1 on any axis fails, and a zero or negative Len always gives False.
    ''' </summary>
    Public Shared Function Check_Points(PntA As Point3d, PntB As Point3d, Len As Double) As Boolean
        Dim st As Boolean = False
        Try
            If Math.Abs(PntA.X - PntB.X) < Len And Math.Abs(PntA.Y - PntB.Y) < Len And Math.Abs(PntA.Z - PntB.Z) < Len Then
                st = True
            End If
        Catch e As Autodesk.AutoCAD.Runtime.Exception
        Finally
        End Try
        Return st
    End Function
End Class

Public Class Views

#Region "GetView(ビュー名からビュー識別子を取得)"
    ' Parameters: (入力)ViewName(ビュー名）
    '(出力)ビュー識別子(ObjectID)
    ' Return: True（成功）,False（失敗）---
    Public Shared Function GetView(ByVal ViewName As String) As ObjectId
        ' Opens the view table for read in a new transaction and returns the record's ObjectId, or
        ' a null ObjectId when no view has that name. DelView and SetView call this while their
        ' own transactions are open, so it then runs nested inside theirs.
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
        Dim myT As Transaction = tm.StartTransaction()

        GetView = New ObjectId
        Try
            'シンボルテーブルを開く
            Dim acViewTbl As ViewTable
            acViewTbl = myT.GetObject(db.ViewTableId, OpenMode.ForRead, False)
            'シンボルが存在するかチェック
            If acViewTbl.Has(ViewName) = True Then
                Dim oid As ObjectId = acViewTbl.Item(ViewName)
                GetView = oid
            End If
            ' Committing a read-only transaction just ends it; the returned ObjectId identifies
            ' the record and stays usable after Dispose.
            myT.Commit()
        Catch ex As Exception
            myT.Abort()
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "")
        Finally
            myT.Dispose()
        End Try
    End Function
#End Region

#Region "DelView(ビュー名からビュー識別子を取得)"
    ' Parameters: (入力)ViewName(ビュー名）
    '(出力)ビュー識別子(ObjectID)
    ' Return: True（成功）,False（失敗）---
    Public Shared Function DelView(ByVal ViewName As String) As Boolean
        ' Erases the named view and returns True only when a re-read of the table confirms the
        ' name is gone. A name that is not present returns False with no message, and a failure
        ' aborts the transaction so the erase is rolled back.
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim ed As Editor
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
        Dim myT As Transaction = tm.StartTransaction()
        ed = Application.DocumentManager.MdiActiveDocument.Editor

        DelView = False
        Try
            'シンボルテーブルを開く
            Dim acViewTbl As ViewTable
            acViewTbl = myT.GetObject(db.ViewTableId, OpenMode.ForWrite, False)
            'シンボルが存在するかチェック
            If acViewTbl.Has(ViewName) = True Then
                Dim tblRec As ViewTableRecord
                Dim oid As ObjectId = GetView(ViewName)
                tblRec = myT.GetObject(oid, OpenMode.ForWrite)

                Dim Dobj As DBObject
                ' Opened through the transaction manager with openErased set to True, so the open
                ' does not fail if the record is already erased.
                Dobj = tm.GetObject(oid, OpenMode.ForWrite, True)
                'オブジェクトを消去する
                Dobj.Erase(True)

                ' The check below relies on Has no longer matching the erased record to confirm
                ' the erase.
                acViewTbl = myT.GetObject(db.ViewTableId, OpenMode.ForRead, False)

                '消去判定
                If acViewTbl.Has(ViewName) = False Then
                    DelView = True
                    acViewTbl = Nothing
                    IxveNia.SolneviaEditorInput.SolneviaMessage.AcadMessage("ビュー '" & ViewName & "' を削除しました")
                End If
            End If
            ' The erase becomes permanent only here; the Abort in the Catch undoes it.
            myT.Commit()
        Catch ex As Exception
            myT.Abort()
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "")
            IxveNia.SolneviaEditorInput.SolneviaMessage.AcadMessage("ビュー '" & ViewName & "' の削除に失敗しました")
        Finally
            myT.Dispose()
        End Try
    End Function
#End Region

#Region "getViewNames(シンボルテーブルレコード名を取得する)"
    ' Parameters: (返り値)ViewNames(シンボルテーブルレコード名のコレクション)
    ' Return: True（成功）,False（失敗）---
    ' コレクションの取り出し方法
    ' For i = 0 to ViewNames.Count - 1
    '     Dim a As String = ViewNames.Item(i)
    ' Next i
    Public Shared Function getViewNames(ByRef ViewNames As ArrayList) As Boolean
        ' Collects the Name of every record the view table enumerates into a new ArrayList.
        ' ViewNames is replaced and True returned only when at least one name was found, so with
        ' an empty table or an error the caller's list is left as it was and False comes back.
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
        Dim myT As Transaction = tm.StartTransaction()
        getViewNames = False
        Try
            Dim oar As New ArrayList
            Dim oid As ObjectId
            Dim viewTbl As ViewTable
            viewTbl = myT.GetObject(db.ViewTableId, OpenMode.ForRead)

            'シンボルテーブルのIndexを抽出する
            For Each oid In viewTbl
                Dim viewTblRec As ViewTableRecord
                viewTblRec = myT.GetObject(oid, OpenMode.ForRead)

                oar.Add(viewTblRec.Name)
            Next
            If oar.Count > 0 Then
                ViewNames = oar
                getViewNames = True
            End If
            myT.Commit()
        Catch ex As Exception
            myT.Abort()
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "")
        Finally
            myT.Dispose()
        End Try
    End Function
#End Region

#Region "CheckView(ビューが登録されているかチェックする）"
    ' Parameters: (入力)ViewName(ビュー名）
    '(出力)True(存在する),False(存在しない) 
    ' Return: 
    Public Shared Function CheckView(ByVal ViewName As String) As Boolean
        ' Compares ViewName with every name from getViewNames and stops at the first match; no
        ' views, a failed listing or any exception all give False. Example: a stored view 'Plan1'
        ' matches the argument 'PLAN1'.
        Dim ViewNames As ArrayList = Nothing
        CheckView = False
        Try
            If getViewNames(ViewNames) = True Then
                Dim vn As String = String.Empty
                For Each vn In ViewNames
                    If UCase(vn) = UCase(ViewName) Then
                        CheckView = True
                        Exit Function
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
    End Function
#End Region

#Region "ビューを変更する(UCS名がある場合は、UCSの向きも変更する)"
    ' Parameters: (入力)ViewName(ビュー名）
    '(出力)True(UCSの向きも変更,UCS名無し),False(失敗)
    ' Return: 有効なUCS名が存在し、UCS名を変更した場合はTrue,UCS名が存在しない場合はFalseを返す。ビュー変更に失敗した場合はNothing
    Public Shared Function SetView(ByVal ViewName As String) As Boolean
        ' Looks up the view with GetView, makes it current in the editor and, when the record
        ' carries a named UCS, also makes that UCS current. It returns True once the view switch
        ' succeeds, with or without a UCS; an unknown name leaves ViewId null, GetObject then
        ' fails, and the Catch reports the error and returns False.
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim ed As Editor
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
        Dim myT As Transaction = tm.StartTransaction()
        ed = Application.DocumentManager.MdiActiveDocument.Editor

        SetView = False
        Try
            Dim ViewId As ObjectId
            ViewId = GetView(ViewName)
            Dim ViewTblRec As ViewTableRecord = myT.GetObject(ViewId, OpenMode.ForRead)
            'ビューを変更する
            ed.SetCurrentView(ViewTblRec)
            'UCS名前が登録されている場合はUCSも変更する
            If Not (ViewTblRec.UcsName.IsNull) Then
                Dim UCSTblRec As UcsTableRecord = myT.GetObject(ViewTblRec.UcsName, OpenMode.ForRead)

                ' Maps the WCS axes onto the stored UCS origin and axes, with Z rebuilt as X cross
                ' Y; for example X=(0,1,0) and Y=(-1,0,0) give Z=(0,0,1).
                Dim ucs As Matrix3d = _
                           Matrix3d.AlignCoordinateSystem(Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis, _
                           UCSTblRec.Origin, UCSTblRec.XAxis, UCSTblRec.YAxis, UCSTblRec.XAxis.CrossProduct(UCSTblRec.YAxis))
                ' Assigning the matrix makes this UCS current in the editor.
                ed.CurrentUserCoordinateSystem = ucs
            Else
                ' A view without a named UCS is only reported here; SetView still returns True
                ' below.
                IxveNia.SolneviaEditorInput.SolneviaMessage.AcadMessage("ビュー '" & ViewName & "' には名前の付いたUCSが登録されていません。UCSの変更に失敗しました")
            End If
            SetView = True
            myT.Commit()
        Catch ex As Exception
            myT.Abort()
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "")
        Finally
            myT.Dispose()
        End Try
    End Function
#End Region

#Region "GetScreenHW(スクリーンのW/H値を求める、Width=1:n)"
    '*
    '* Parameters: (返り値)縦横比(単位無し)
    '*
    '* Return: 
    '*
    '*
    Public Shared Function GetScreenHW() As Double
        ' Returns height divided by width of the SCREENSIZE value, so 1000 by 500 pixels gives
        ' 0.5. Any exception leaves 0.0, and a zero width gives infinity or NaN from Double
        ' division rather than an exception.
        Dim rtn As Double = 0.0
        Try
            Dim wk As Point2d = SysVar.SysVarPoint2d("SCREENSIZE")
            rtn = wk.Y / wk.X
        Catch ex As Exception
        End Try
        Return rtn
    End Function
#End Region

#Region "現在のビューをビューリストに追加する"
    ' Parameters: (入力)ViewName(ビュー名)、IsUcsName(UCS名称の登録、デフォルトTrue:登録)
    '(出力)オブジェクトID(ViewTableRecord)
    ' Return: True（成功）,False（失敗）---
    Public Shared Function CreateViewNow(ByVal ViewName As String, Optional IsUcsName As Boolean = True) As ObjectId
        ' Saves the current display as a new named view: VIEWSIZE gives the height and dividing it
        ' by GetScreenHW gives the width, so VIEWSIZE 100 on a 0.5 screen gives width 200. VIEWCTR
        ' goes through Tools.UcsToWcs, and that center is rotated into the twisted view's frame
        ' before a record-building overload is called with twist enabled. An existing name is only
        ' reported and yields a null ObjectId.
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
        Dim myT As Transaction = tm.StartTransaction()

        CreateViewNow = New ObjectId
        Try
            If CheckView(ViewName) = False Then
                Dim vsize As Double = SysVar.SysVarDouble("VIEWSIZE") '垂直方向の高さ値
                Dim vHW As Double = vsize / GetScreenHW() '横値は縦値→横比率(n:1)
                Dim VCpnt As Point3d = SysVar.SysVarPoint3d("VIEWCTR") 'ビューの中心点
                Dim Wpnt As Point3d = Tools.UcsToWcs(VCpnt) '中心点をワールド座標化
                Dim VCwpnt As New Point2d(Wpnt.X, Wpnt.Y) 'ビューのワールド中心点
                Dim vucsID As ObjectId = db.Ucsname
                Dim vucsNM As String = Tools.getUcsName(vucsID)
                ' A named current UCS is linked by name through the six-argument overload;
                ' otherwise the current origin and axes go to the nine-argument overload, which
                ' saves them as a new UCS named after the view when IsUcsName is True.
                If vucsNM <> String.Empty And Not IsNothing(vucsID) Then
                    ' Rotates the WCS center by 2π minus the angle of the UCS X direction,
                    ' matching the twist the overload applies; with X along (0,1,0) the angle is
                    ' π/2, the rotation 3π/2, and a center (0,10) becomes (10,0).
                    CreateViewNow = CreateView(ViewName, VCwpnt.RotateBy((Math.PI * 2) - (New Vector2d(db.Ucsxdir.X, db.Ucsxdir.Y)).Angle, Point2d.Origin), vHW, vsize, vucsNM, True)
                Else
                    Dim Upnt As Point3d = db.Ucsorg
                    Dim Uxv As Vector3d = db.Ucsxdir
                    Dim Uyv As Vector3d = db.Ucsydir
                    ' The center is first taken relative to the UCS origin, because the
                    ' nine-argument overload sets the view target to that origin and a view's
                    ' center point is measured from its target.
                    Dim VCdpnt As Point2d = (New Point2d(Wpnt.X - Upnt.X, Wpnt.Y - Upnt.Y)).RotateBy((Math.PI * 2) - (New Vector2d(Uxv.X, Uxv.Y)).Angle, Point2d.Origin)
                    CreateViewNow = CreateView(ViewName, VCdpnt, vHW, vsize, Upnt, Uxv, Uyv, IsUcsName, True)
                End If
            Else
                IxveNia.SolneviaEditorInput.SolneviaMessage.AcadMessage("ビュー '" & ViewName & "' は既に存在します")
            End If
            ' This transaction spans the nested ones started by CheckView and CreateView and is
            ' committed even when the name already existed.
            myT.Commit()
        Catch ex As Exception
            myT.Abort()
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "")
        Finally
            myT.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Defines a view from two UCS points: their distance is the width and the height follows the
    ''' screen ratio, so points 40 apart on a 0.5 screen give 40 by 20. The axes come from
    ''' Tools.GetUcsMatrix on the two WCS points, wPnt1 becomes the UCS origin and target, and the
    ''' center (20,10) lies half the size away from it, putting wPnt1 at a corner. An error here is
    ''' only reported and a null ObjectId returned.
    ''' </summary>
    Public Shared Function CreateView(ByVal ViewName As String, ByVal Pnt1 As Point3d, ByVal Pnt2 As Point3d, Optional IsUcsName As Boolean = True) As ObjectId
        CreateView = New ObjectId
        Try
            If CheckView(ViewName) = False Then
                Dim oUcs As Matrix3d
                Dim wPnt1 As Point3d = Tools.UcsToWcs(Pnt1)
                Dim wPnt2 As Point3d = Tools.UcsToWcs(Pnt2)
                Dim wpnt As Point2d
                Dim width As Double = wPnt1.DistanceTo(wPnt2) '幅値
                Dim height As Double = width * GetScreenHW() '高さ値
                oUcs = Tools.GetUcsMatrix(New Point2d(wPnt1.X, wPnt1.Y), New Point2d(wPnt2.X, wPnt2.Y))
                Dim XV As Vector3d = oUcs.CoordinateSystem3d.Xaxis
                Dim YV As Vector3d = oUcs.CoordinateSystem3d.Yaxis
                wpnt = New Point2d(width / 2.0, height / 2.0)
                CreateView = CreateView(ViewName, wpnt, width, height, wPnt1, XV, YV, IsUcsName, True)
            Else
                IxveNia.SolneviaEditorInput.SolneviaMessage.AcadMessage("ビュー '" & ViewName & "' は既に存在します")
            End If
        Catch ex As Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "")
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Works like the two-point form except the height is the distance from Pnt1 to Pnt3 instead of
    ''' a screen-ratio value; Pnt1 (0,0), Pnt2 (40,0), Pnt3 (0,30) give a 40 by 30 view centred at
    ''' (20,15). Pnt3 affects only the height, not the axes.
    ''' </summary>
    Public Shared Function CreateView(ByVal ViewName As String, ByVal Pnt1 As Point3d, ByVal Pnt2 As Point3d, ByVal Pnt3 As Point3d, Optional IsUcsName As Boolean = True) As ObjectId
        CreateView = New ObjectId
        Try
            If CheckView(ViewName) = False Then
                Dim oUcs As Matrix3d
                Dim wPnt1 As Point3d = Tools.UcsToWcs(Pnt1)
                Dim wPnt2 As Point3d = Tools.UcsToWcs(Pnt2)
                Dim wPnt3 As Point3d = Tools.UcsToWcs(Pnt3)
                Dim wpnt As Point2d
                Dim width As Double = wPnt1.DistanceTo(wPnt2) '幅値
                Dim height As Double = wPnt1.DistanceTo(wPnt3) '高さ値
                oUcs = Tools.GetUcsMatrix(New Point2d(wPnt1.X, wPnt1.Y), New Point2d(wPnt2.X, wPnt2.Y))
                Dim XV As Vector3d = oUcs.CoordinateSystem3d.Xaxis
                Dim YV As Vector3d = oUcs.CoordinateSystem3d.Yaxis
                wpnt = New Point2d(width / 2.0, height / 2.0)
                CreateView = CreateView(ViewName, wpnt, width, height, wPnt1, XV, YV, IsUcsName, True)
            Else
                IxveNia.SolneviaEditorInput.SolneviaMessage.AcadMessage("ビュー '" & ViewName & "' は既に存在します")
            End If
        Catch ex As Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "")
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Builds and adds a ViewTableRecord from a center, a size and an optional UCS name; the record
    ''' is linked to that UCS only when the name is non-empty, and IsViewTwist twists it by 2π minus
    ''' the angle of the current UCS X direction. A duplicate name or other failure aborts the
    ''' transaction and returns a null ObjectId.
    ''' </summary>
    Public Shared Function CreateView(ByVal ViewName As String, ByVal ViewCPoint As Point2d, ByVal ViewWidth As Double, ByVal ViewHeight As Double, _
    Optional UcsName As String = "", Optional IsViewTwist As Boolean = False) As ObjectId
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
        Dim myT As Transaction = tm.StartTransaction()

        CreateView = New ObjectId
        Try
            'シンボルテーブルを開く
            Dim acViewTbl As ViewTable
            acViewTbl = myT.GetObject(db.ViewTableId, OpenMode.ForWrite)
            'ビューテーブルレコードの生成
            Dim ViewTblRec As ViewTableRecord = New ViewTableRecord
            'レコード名の決定
            ViewTblRec.Name = ViewName
            '中心点の決定
            ViewTblRec.CenterPoint = ViewCPoint
            '幅の決定
            ViewTblRec.Width = ViewWidth
            '高さの決定
            ViewTblRec.Height = ViewHeight
            'ビューにUCSを関連付ける
            Dim UCSoId As ObjectId = Tools.GetUCS(UcsName)
            If UcsName <> String.Empty And Not IsNothing(UCSoId) Then
                ViewTblRec.SetUcs(UCSoId)

            End If
            'ビューの回転
            If IsViewTwist Then
                Dim XV As Vector3d = db.Ucsxdir
                Dim YV As Vector3d = db.Ucsydir
                ' Vector2d.Angle is measured from the X axis, so an X direction of (1,0,0) gives a
                ' twist of 2π, one full turn, and (0,1,0) gives 3π/2.
                Dim vang As Double = (New Vector2d(XV.X, XV.Y)).Angle
                vang = (Math.PI * 2) - vang
                ViewTblRec.ViewTwist = vang
            End If
            '作成したレコードをテーブルに追加する
            acViewTbl.Add(ViewTblRec)
            ' Add puts the record into the table and gives it its ObjectId;
            ' AddNewlyCreatedDBObject then hands it to the transaction, so an Abort discards it.
            tm.AddNewlyCreatedDBObject(ViewTblRec, True)
            'ビューIDを生成する
            CreateView = ViewTblRec.ObjectId
            IxveNia.SolneviaEditorInput.SolneviaMessage.AcadMessage("ビュー '" & ViewName & "' を作成しました")
            myT.Commit()
        Catch ex As Exception
            myT.Abort()
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "")
        Finally
            myT.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Builds a plan view record whose UCS is given by an origin and two axes: the view looks along
    ''' +Z at UcsBPnt, so ViewCPoint is measured from that origin. With IsUcsName True,
    ''' Tools.CreateUcs makes a UCS named after the view and it replaces the unnamed UCS set first;
    ''' IsViewTwist takes the twist from UcsXVPnt the same way as the other overload.
    ''' </summary>
    Public Shared Function CreateView(ByVal ViewName As String, ByVal ViewCPoint As Point2d, ByVal ViewWidth As Double, ByVal ViewHeight As Double, _
    ByVal UcsBPnt As Point3d, ByVal UcsXVPnt As Vector3d, ByVal UcsYVPnt As Vector3d, _
    Optional IsUcsName As Boolean = True, Optional IsViewTwist As Boolean = False) As ObjectId
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
        Dim myT As Transaction = tm.StartTransaction()

        CreateView = New ObjectId
        Try
            'シンボルテーブルを開く
            Dim acViewTbl As ViewTable
            acViewTbl = myT.GetObject(db.ViewTableId, OpenMode.ForWrite)
            'ビューテーブルレコードの生成
            Dim ViewTblRec As ViewTableRecord = New ViewTableRecord
            'レコード名の決定
            ViewTblRec.Name = ViewName
            '中心点の決定
            ViewTblRec.CenterPoint = ViewCPoint
            '幅の決定
            ViewTblRec.Width = ViewWidth
            '高さの決定
            ViewTblRec.Height = ViewHeight
            'ビューにUCSを関連付ける
            ViewTblRec.SetUcs(UcsBPnt, UcsXVPnt, UcsYVPnt)
            'TVIEW方向を決定する
            Dim Vdir As New Vector3d(0.0, 0.0, 1.0)
            ' A direction of (0,0,1) gives a plan view onto the WCS XY plane whatever UCS axes
            ' were passed in.
            ViewTblRec.ViewDirection = Vdir
            '注視点を決定する
            Dim Tpnt As Point3d = UcsBPnt
            ViewTblRec.Target = Tpnt
            If IsUcsName = True Then
                Dim UCSoId As ObjectId
                UCSoId = Tools.CreateUcs(ViewName, UcsBPnt, UcsXVPnt, UcsYVPnt)
                ViewTblRec.SetUcs(UCSoId)
            End If
            'ビューの回転
            If IsViewTwist = True Then
                Dim vang As Double = (New Vector2d(UcsXVPnt.X, UcsXVPnt.Y)).Angle
                vang = (Math.PI * 2) - vang
                ViewTblRec.ViewTwist = vang
            End If
            '作成したレコードをテーブルに追加する
            acViewTbl.Add(ViewTblRec)
            tm.AddNewlyCreatedDBObject(ViewTblRec, True)
            'ビューIDを生成する
            CreateView = ViewTblRec.ObjectId
            IxveNia.SolneviaEditorInput.SolneviaMessage.AcadMessage("ビュー '" & ViewName & "' を作成しました")
            myT.Commit()
        Catch ex As Exception
            myT.Abort()
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "")
        Finally
            myT.Dispose()
        End Try
    End Function
#End Region

#Region "ビュー内に点が含まれるかを判断する"
    ' Parameters: (入力)PntCols(点のコレクション)
    '(返り値)True(すべての点がビュー内に含まれる),False(一点だけでも含まれない)
    ' Return: 
    Public Shared Function CheckPointInView(ByVal PntCols As Point3dCollection) As Boolean
        ' Starts as True, so an empty collection, or an exception before any point fails, yields
        ' True; the first point outside the rectangle returns False at once.
        CheckPointInView = True
        Try
            Dim viewCenter As Point3d = SysVar.SysVarPoint3d("VIEWCTR")
            Dim vsize As Double = SysVar.SysVarDouble("VIEWSIZE") '垂直方向の高さ値
            Dim vmin As Point3d = SysVar.SysVarPoint3d("VSMIN") '元視範囲決定用
            Dim vmax As Point3d = SysVar.SysVarPoint3d("VSMAX") '最大視範囲決定用
            ' Width is VIEWSIZE scaled by the aspect of the VSMIN to VSMAX extents; with VIEWSIZE
            ' 10 and extents twice as wide as high, a center (0,0) gives the rectangle (-10,-5) to
            ' (10,5). Point X and Y are compared with these values directly, with no coordinate
            ' conversion or twist.
            Dim vHW As Double = vsize * ((vmax.X - vmin.X) / (vmax.Y - vmin.Y)) '横値は縦値→横比率(n:1)
            Dim vrecmin As New Point2d(viewCenter.X - vHW / 2.0, viewCenter.Y - vsize / 2.0) '最小点
            Dim vrecmax As New Point2d(viewCenter.X + vHW / 2.0, viewCenter.Y + vsize / 2.0) '最大点
            For Each pnt As Point3d In PntCols
                ' A product of the two differences is zero or negative only when the coordinate
                ' lies between the bounds, inclusive: x=10 gives 20×0=0 and counts as inside, x=11
                ' gives 21×1 and fails.
                If (pnt.X - vrecmin.X) * (pnt.X - vrecmax.X) <= 0 And (pnt.Y - vrecmin.Y) * (pnt.Y - vrecmax.Y) <= 0 Then
                Else
                    CheckPointInView = False
                    Exit Function
                End If
            Next
        Catch ex As Exception
        Finally
        End Try
    End Function
#End Region
End Class
