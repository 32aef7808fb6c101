' Helper routines for the active AutoCAD drawing: erasing what a crossing window touches, deleting
' anonymous block definitions, switching the active viewport to a named view, asking the user for
' a color, and turning a managed ObjectId into a COM object. DelCrossing works through the managed
' database inside one transaction, while the other routines go through the COM AcadApplication and
' its ActiveDocument. Each routine reports its own failures through SolneviaMessage.ErrMessage
' instead of rethrowing, so callers only see a return value, Nothing, or no effect.
Option Compare Text

Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Module CommonAcad

    '******************************************************************
    '*  関数名 : Friend Function DelCrossing(ByVal Point3DMin As Point3d, _
    '*                                       ByVal Point3DMax As Point3d) As Boolean
    '*  機能   : 交差選択で削除
    '*  引数   : Point3DMin - 交差選択の始点
    '*           Point3DMax - 交差選択の終点
    '*  戻り値 : 図形を削除した場合 True
    '*****************************************************************
    Friend Function DelCrossing(ByVal Point3DMin As Point3d, ByVal Point3DMax As Point3d) As Boolean

        Dim oDbase As Database
        Dim oTrans As TransactionManager
        Dim oTransaction As Transaction
        Dim flg As Boolean = False

        ' The transaction is opened before selecting, and every erased object is opened through
        ' this same manager, so all erasures commit or abort together.
        oDbase = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        oTrans = oDbase.TransactionManager

        oTransaction = oTrans.StartTransaction

        Try
            Dim ObjEditor As Editor
            Dim PromptResult As PromptSelectionResult
            ObjEditor = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
            ' 交差選択
            PromptResult = ObjEditor.SelectCrossingWindow(Point3DMin, Point3DMax)

            '図形の削除
            Try
                Dim ObjSelSet As SelectionSet
                ' If the crossing selection is empty or cancelled, Value is Nothing and the next
                ' call throws; the inner handler reports it, flg stays False, and the transaction
                ' is still committed below.
                ObjSelSet = PromptResult.Value

                Dim sIdArray() As ObjectId
                sIdArray = ObjSelSet.GetObjectIds

                ' UBound of an empty array is -1, so this guard skips the loop when nothing was
                ' caught.
                If UBound(sIdArray) > -1 Then
                    Dim oId As ObjectId
                    For Each oId In sIdArray
                        Dim oObj As DBObject
                        oObj = oTrans.GetObject(oId, OpenMode.ForWrite, True)
                        oObj.Erase(True)
                        flg = True
                    Next
                End If
            Catch exp As System.Exception
                IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(exp, "図形の削除に失敗しました")
            End Try

            ' Commit runs even after the inner handler reported an error, so objects erased before
            ' that error stay erased.
            oTransaction.Commit()

        Catch exp As System.Exception
            oTransaction.Abort()
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(exp, "図形の交差選択に失敗しました")
        Finally
            oTransaction.Dispose()
            ' Set in Finally so the caller gets True once Erase was called on at least one object,
            ' whichever path was taken.
            DelCrossing = flg
        End Try
    End Function

    '******************************************************************
    '*  関数名 : Friend Sub BlockPurge()
    '*  機能   : 名前の無いブロックを消去にて削除する
    '*  引数   : 無し
    '*  戻り値 : 無し
    '*****************************************************************
    Friend Sub BlockPurge()

        Dim m_objAppac As AcadApplication = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
        Dim m_objDoc As AcadDocument = m_objAppac.ActiveDocument

        Try
            Dim listBlock As ArrayList = New ArrayList

            Dim blk As AcadBlock
            ' Names starting with "*" that are not layout blocks (for example "*U12") are gathered
            ' first; deleting happens in a second loop so the Blocks collection is not changed
            ' while it is being enumerated.
            For Each blk In m_objDoc.Blocks
                If Mid(blk.Name, 1, 1) = "*" And Not blk.IsLayout Then
                    listBlock.Add(blk.Name)
                End If
            Next

            Dim blkName As String
            For Each blkName In listBlock
                blk = m_objDoc.Blocks(blkName)
                ' Each delete has its own handler, so a block that cannot be deleted is reported
                ' and the remaining names are still tried.
                Try
                    blk.Delete()
                Catch exp As System.Exception
                    IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(exp, "名前のないブロックの削除に失敗しました")
                End Try
            Next

        Catch exp As System.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(exp, "名前のないブロックの選択に失敗しました")
        Finally

        End Try
    End Sub

    '******************************************************************
    '*  関数名 : Friend Sub SetPlanViewName(ByVal ViewName As String)
    '*  機能   : 指定された現在のビューを設定する
    '*  引数   : ViewName - ビュー名
    '*  戻り値 : 無し
    '*****************************************************************
    Friend Sub SetPlanViewName(ByVal ViewName As String)

        Dim m_objAppac As AcadApplication = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
        Dim m_objDoc As AcadDocument = m_objAppac.ActiveDocument

        Try
            'ビュー設定
            m_objDoc.SendCommand("-VIEW R " & ViewName & vbLf)
            m_objDoc.Regen(AcRegenType.acActiveViewport)

        Catch exp As Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(exp, "現在のビュー設定に失敗しました")
        Finally
        End Try

    End Sub

    '******************************************************************
    '*  関数名 : Friend Sub SetPlanView(ByVal ViewName As String)
    '*  機能   : 指定された現在のビューを設定する
    '*  引数   : ViewName - ビュー名
    '*  戻り値 : 無し
    '*****************************************************************
    Friend Sub SetPlanView(ByVal ViewName As String)

        Dim m_objAppac As AcadApplication = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
        Dim m_objDoc As AcadDocument = m_objAppac.ActiveDocument
        Dim View As Common.AcadViewport = m_objDoc.ActiveViewport

        Try
            'ビュー設定
            Dim View1 As AcadView = m_objDoc.Views(ViewName)
            View.SetView(View1)
            ' The changed viewport is assigned back to ActiveViewport because changes made to a
            ' viewport object through COM only show once it is made active again.
            m_objDoc.ActiveViewport = View

            '図面状態を復元
            adds.Tools.RestoreLayerStateManager(ViewName)

            m_objAppac.Application.Update()

            m_objDoc.Regen(AcRegenType.acActiveViewport)

        Catch exp As Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(exp, "現在のビュー設定に失敗しました")
        Finally
        End Try

    End Sub

    '************************************************************************
    '* 関数名  : Public Function GetAciColorValue()
    '* 機能　  : AciColor値を取得する
    '* 戻り値　: ACI Color オブジェクト
    '************************************************************************
    Public Function GetAciColorValue() As Autodesk.AutoCAD.Colors.Color

        Try

            ' Nothing is returned when the dialog is cancelled or fails, so callers must test for
            ' Nothing before using the color.
            GetAciColorValue = Nothing

            'ダイアログを表示する
            Dim ColorDlg As New Autodesk.AutoCAD.Windows.ColorDialog

            If ColorDlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                Dim AciColor As New Autodesk.AutoCAD.Colors.Color
                AciColor = ColorDlg.Color
                GetAciColorValue = AciColor
            Else
                GetAciColorValue = Nothing
            End If

        Catch exp As Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(exp, " ACIカラーの取得に失敗しました")

            GetAciColorValue = Nothing

        Finally

        End Try
    End Function

    '************************************************************************
    '* 関数名  : Function AcadNid2Oid(ByVal nid As ObjectId) As Common.AcadObject
    '* 機能　  : ObjectIDからAcadObjectに変換する
    '* 引　数　: nid  - ObjectID
    '* 戻り値　: AcadObject Object
    '************************************************************************
    Friend Function AcadNid2Oid(ByVal Nid As ObjectId) As Common.AcadObject

        Dim m_objAppac As AcadApplication = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
        Dim m_objDoc As AcadDocument = m_objAppac.ActiveDocument

        Dim oid As Common.AcadObject
        Dim strObjectId As String

        '()を除去
        strObjectId = Nid.ToString 'エレメント番号取得
        ' ObjectId.ToString wraps the id in parentheses, e.g. "(8796087801104)"; trimming both
        ' characters leaves "8796087801104", the numeric form ObjectIdToObject accepts.
        Dim chars() As Char = {"(", ")"}
        Dim NidText As String = strObjectId.Trim(chars)

        oid = m_objDoc.ObjectIdToObject(NidText)

        ' Only the document and application references are released here; the looked-up object is
        ' returned to the caller.
        System.Runtime.InteropServices.Marshal.ReleaseComObject(m_objDoc)
        System.Runtime.InteropServices.Marshal.ReleaseComObject(m_objAppac)

        Return oid

    End Function

End Module
