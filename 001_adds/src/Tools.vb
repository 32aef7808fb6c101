' Helpers for an AutoCAD plug-in that work on the active document. They add entities to model or
' paper space, build multileaders either from three points or by dragging a jig, and register a
' group in the named-object dictionary. They also let the user place a temporary rectangle block
' to pick a point, read a block reference's insertion point, and prompt for integers, doubles,
' distances and angles. Each helper opens its own transaction on the active database and catches
' AutoCAD exceptions, reporting them through SolneviaMessage.ErrMessage. After such an error it
' gives back a null id, Nothing or False instead of rethrowing. Option Compare Text makes the =
' and <> string tests in this file ignore letter case.
Option Compare Text
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime

Partial Public Class Tools

#Region "AddEntity"
    ''' <summary>
    ''' Appends a new, not yet database-resident entity to the model space block in a transaction of
    ''' its own and commits it, returning the new id. If an AutoCAD exception occurs, the
    ''' transaction is aborted, the error is reported and Nothing is returned, which for an ObjectId
    ''' is the null id. When called while another transaction is open, as CreateMLeader does, this
    ''' becomes a nested transaction.
    ''' </summary>
    Private Shared Function AddEntity(ByVal Ent As Entity) As ObjectId


        Dim Acdb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim Trans As TransactionManager = Acdb.TransactionManager

        Using Tr As Transaction = Trans.StartTransaction
            Try
                Dim BT As BlockTable = Tr.GetObject(Acdb.BlockTableId, OpenMode.ForWrite, False)
                Dim BTR As BlockTableRecord = Tr.GetObject(BT(BlockTableRecord.ModelSpace), OpenMode.ForWrite, False)
                Dim oId As ObjectId = BTR.AppendEntity(Ent)

                ' Registering the appended entity with the transaction lets the commit close it
                ' together with the block table record; it must come after AppendEntity, which
                ' gives the entity its id.
                Trans.AddNewlyCreatedDBObject(Ent, True)
                Tr.Commit()
                Return oId

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Tr.Abort()
                IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "")
                Return Nothing
            End Try
        End Using

    End Function
    ''' <summary>
    ''' Same steps as AddEntity, but the target is the block table entry named by
    ''' BlockTableRecord.PaperSpace, so the entity lands in paper space rather than model space.
    ''' </summary>
    Private Shared Function AddEntityOnP(ByVal Ent As Entity) As ObjectId


        Dim Acdb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim Trans As TransactionManager = Acdb.TransactionManager

        Using Tr As Transaction = Trans.StartTransaction
            Try
                Dim BT As BlockTable = Tr.GetObject(Acdb.BlockTableId, OpenMode.ForWrite, False)
                Dim BTR As BlockTableRecord = Tr.GetObject(BT(BlockTableRecord.PaperSpace), OpenMode.ForWrite, False)
                Dim oId As ObjectId = BTR.AppendEntity(Ent)

                Trans.AddNewlyCreatedDBObject(Ent, True)
                Tr.Commit()
                Return oId

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Tr.Abort()
                IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "")
                Return Nothing
            End Try
        End Using

    End Function
    ''' <summary>
    ''' Adds each entity through AddEntity, so every entity is committed in its own transaction and
    ''' an earlier one stays in the drawing if a later one fails. Because AddEntity reports its own
    ''' errors and returns the null id, a failed add still puts a null id in the result. Nothing
    ''' entries fail the TypeOf test and are skipped without an entry, so the result can be shorter
    ''' than the input.
    ''' </summary>
    Public Shared Function AddEntities(ByVal Ents As List(Of Entity)) As List(Of ObjectId)


        Dim Ret As New List(Of ObjectId)
        Try
            For Each o As Object In Ents
                If TypeOf o Is Entity Then
                    Dim Ent As Entity = DirectCast(o, Entity)
                    Try
                        Dim oId As ObjectId = AddEntity(Ent)
                        Ret.Add(oId)
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "")
                    Finally
                        ' The caller's entity is disposed whether or not the add succeeded, so
                        ' callers must not touch the entities in Ents after this call.
                        Ent.Dispose()
                    End Try
                End If
            Next
            Return Ret
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "")
            Return Nothing
        End Try

    End Function
#End Region

#Region "MLeader"
    ''' <summary>
    ''' Builds an MLeader whose single leader line runs Pnt1, Pnt2, Pnt3, with LText placed at Pnt3.
    ''' It then applies each optional setting only when that setting is given and adds the result to
    ''' paper space or model space. The outer transaction is used to read the multileader style; the
    ''' entity itself is committed by the nested transaction in AddEntity or AddEntityOnP. The null
    ''' id is returned if an AutoCAD error occurs before the add.
    ''' </summary>
    Public Shared Function CreateMLeader(ByVal Pnt1 As Point3d, ByVal Pnt2 As Point3d, ByVal Pnt3 As Point3d, _
                                         ByVal LText As String, _
                                         Optional ByVal dStyle As String = "", _
                                         Optional ByVal dRotate As Double = 0, _
                                         Optional ByVal LyrName As String = "", _
                                         Optional ByVal Color As Autodesk.AutoCAD.Colors.Color = Nothing, _
                                         Optional ByVal LineTypeName As String = "", _
                                         Optional ByVal LinetypeScale As Double = 1.0, _
                                         Optional ByVal LineWeight As LineWeight = LineWeight.ByLayer, _
                                         Optional ByVal Annotation As Boolean = False, _
                                         Optional ByVal IsPspace As Boolean = False) As ObjectId

        Dim Acdb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim Trans As TransactionManager = Acdb.TransactionManager

        Using Tr As Transaction = Trans.StartTransaction
            Dim oId As New ObjectId
            Try

                Dim Text As New MText
                Text.Contents = LText
                Text.Location = Pnt3
                Text.SetDatabaseDefaults()

                Using mLdr As New MLeader

                    '引出線を２本の引き出し線をつくる
                    mLdr.AddLeader()

                    ' The leader is new, so the line created here is index 0; the two
                    ' AddLastVertex calls extend that same line, giving vertices Pnt1, Pnt2 and
                    ' Pnt3 in that order.
                    mLdr.AddLeaderLine(Pnt1)
                    mLdr.AddLastVertex(0, Pnt2)
                    mLdr.AddLastVertex(0, Pnt3)
                    'テキストを追加

                    mLdr.MText = Text
                    mLdr.SetDatabaseDefaults()

                    'テキスト角度タイプを指定
                    mLdr.TextAngleType = TextAngleType.InsertAngle

                    ' Once assigned, the local MText is released; the later style and rotation
                    ' steps each read MText back from the leader, change it and assign it again,
                    ' so edits reach the leader only through that reassignment.
                    Text.Dispose()

                    ' The style is applied only when a name is given and ComTools finds an id for
                    ' it; the style's text style and text color are then copied into the leader's
                    ' MText so the label follows the style.
                    If dStyle <> "" Then
                        Dim SId As New ObjectId
                        Using Cmt As New ComTools
                            SId = Cmt.GetMLeaderStyleoId(dStyle)
                        End Using
                        If SId <> Nothing Then
                            mLdr.MLeaderStyle = SId
                            Dim Lst As MLeaderStyle = Tr.GetObject(SId, OpenMode.ForRead)
                            Dim LTx As MText = mLdr.MText
                            LTx.TextStyleId = Lst.TextStyleId
                            LTx.Color = Lst.TextColor
                            mLdr.MText = LTx
                        End If
                    End If

                    If LyrName <> "" Then
                        ' The layer is looked up or obtained through GetLayer, with 7 passed as
                        ' its second argument; the leader's layer is set from the returned id.
                        Dim LyrId As ObjectId = GetLayer(LyrName, 7)
                        If Not IsNothing(LyrId) Then
                            mLdr.LayerId = LyrId
                        End If

                    End If

                    If Not IsNothing(Color) Then
                        mLdr.Color = Color
                    End If

                    If LineTypeName <> "" Then
                        Dim LpId As ObjectId = GetLineType(LineTypeName)
                        If Not IsNothing(LpId) Then
                            mLdr.LinetypeId = LpId
                        End If
                    End If

                    'ラインタイプスケール変更
                    mLdr.LinetypeScale = LinetypeScale

                    If Not IsNothing(LineWeight) Then
                        mLdr.LineWeight = LineWeight
                    End If

                    ' The text rotation is taken from dRotate, in radians.
                    Dim RTx As MText = mLdr.MText
                    ' dRotate is in radians, so 90 degrees must be passed as about 1.5708.
                    RTx.Rotation = dRotate
                    mLdr.MText = RTx

                    If Annotation Then
                        mLdr.Annotative = AnnotativeStates.True
                    End If

                    ' AddEntity and AddEntityOnP commit the leader in their own nested transaction
                    ' before EntUpdate runs on the new id; the Using block then disposes this
                    ' wrapper once it has been appended.
                    oId = If(IsPspace, AddEntityOnP(mLdr), AddEntity(mLdr))
                    EntUpdate(oId)
                End Using
                Tr.Commit()
                Return oId
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Tr.Abort()
                IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "")
            End Try
            Return oId
        End Using

    End Function

    ''' <summary>
    ''' Lets the user place a multileader by repeated drags of an MLeaderJig configured from the
    ''' arguments, then adds the jig's entity to paper space or model space. The null id is returned
    ''' when the user cancels or an AutoCAD error is caught.
    ''' </summary>
    Public Shared Function CreateMLeaderJig(ByVal LText As String, _
                                     Optional ByVal dStyle As String = "", _
                                     Optional ByVal dRotate As Double = 0, _
                                     Optional ByVal LyrName As String = "", _
                                     Optional ByVal Color As Autodesk.AutoCAD.Colors.Color = Nothing, _
                                     Optional ByVal TxtColor As Autodesk.AutoCAD.Colors.Color = Nothing, _
                                     Optional ByVal LineTypeName As String = "", _
                                     Optional ByVal LinetypeScale As Double = 1.0, _
                                     Optional ByVal LineWeight As LineWeight = LineWeight.ByLayer, _
                                     Optional ByVal Annotation As Boolean = False, _
                                     Optional ByVal IsPspace As Boolean = False) As ObjectId

        Dim oId As New ObjectId

        Try
            Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
            Dim LJig As New MLeaderJig(LText, dStyle, dRotate, LyrName, Color, TxtColor, LineTypeName, LinetypeScale, LineWeight, Annotation)


            Dim Flg As Boolean = False
            Dim st As Boolean = True
            ' Each drag that returns OK adds a vertex. The loop stops on any non-OK status, on
            ' Enter (status None) or once the jig holds more than two points. Flg is true only for
            ' Enter or for the point limit, and then the trailing vertex is removed. A cancel with
            ' two points or fewer leaves Flg false, so nothing is added.
            While st And Not Flg
                Dim Res As PromptResult = ed.Drag(LJig)
                st = Res.Status = PromptStatus.OK
                If st Then LJig.AddVertex()
                Flg = Res.Status = PromptStatus.None Or LJig.Points.Count > 2
                If Flg Then
                    LJig.RemoveLastVertex()
                End If
            End While

            If Flg Then
                oId = If(IsPspace, AddEntityOnP(LJig.GetEntity()), AddEntity(LJig.GetEntity()))
            Else
                oId = Nothing
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "")
        End Try

        Return oId
    End Function

#End Region

#Region "Group"

    ''' <summary>
    ''' Creates a group holding the given ids and files it in the ACAD_GROUP dictionary of the
    ''' named-object dictionary under GroupName. When no name is given, the first id's string form
    ''' is used as the key. It returns the group's id, or the null id if an AutoCAD exception
    ''' occurs.
    ''' </summary>
    Public Shared Function CreateGroup(ByVal oIds() As ObjectId,
                                       Optional ByVal GroupName As String = "",
                                       Optional ByVal Selectable As Boolean = True) As ObjectId
        Dim oId As New ObjectId
        Dim Acdb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim Trans As TransactionManager = Acdb.TransactionManager
        Using Tr As Transaction = Trans.StartTransaction
            Try
                If GroupName = "" Then
                    GroupName = oIds(0).ToString
                End If

                ' The first constructor argument is the group's description, left empty here; the
                ' dictionary key set below is what names the group.
                Using GrpObj As New Group("", Selectable)
                    If oIds.Length > 0 Then
                        For Each id As ObjectId In oIds
                            GrpObj.Append(id)
                        Next
                    End If

                    Dim GDic As DBDictionary = Tr.GetObject(Acdb.NamedObjectsDictionaryId, _
                                                            OpenMode.ForWrite, False)
                    Dim Dic As DBDictionary = Tr.GetObject(GDic("ACAD_GROUP"), OpenMode.ForWrite, False)
                    Dic.SetAt(GroupName, GrpObj)

                    Trans.AddNewlyCreatedDBObject(GrpObj, True)
                    GDic.Dispose()
                    Tr.Commit()
                    ' The id is read after commit, while GrpObj is still undisposed inside the
                    ' Using block.
                    oId = GrpObj.ObjectId
                End Using

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Tr.Abort()
                IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "")
                oId = Nothing
            End Try
        End Using
        Return oId

    End Function

#End Region

#Region "指定したデータを使ってブロックを作成後、ドラッグジグを生成してブロックを挿入する"

    ''' <summary>
    ''' Lets the user pick a point by dragging a temporary rectangle of the given size, returning
    ''' True and the picked point in Ret when an insertion happened. For Width 10 and Height 4, the
    ''' polyline corners are (-5,-2), (5,-2), (5,2) and (-5,2), so the rectangle is centred on the
    ''' origin. The polyline is turned into block "Rectang10x4" with base point at the origin and
    ''' the source polyline is deleted. The inserted reference is removed again after its position
    ''' is read, so only the block definition stays in the drawing.
    ''' </summary>
    Public Shared Function GetPointRectJig(ByVal Width As Double, _
                                             ByVal Height As Double, ByRef Ret As Point3d) As Boolean
        Dim flg As Boolean = False
        Ret = New Point3d

        Dim Jg As InsertBlockJig
        Dim Id As ObjectId
        Dim BlkName As String
        Dim oIds() As ObjectId
        Try
            '四角のポリラインを描く
            Dim Cn As New Point2dCollection

            Cn.Add(New Point2d(-Width / 2, -Height / 2))
            Cn.Add(New Point2d(Width / 2, -Height / 2))
            Cn.Add(New Point2d(Width / 2, Height / 2))
            Cn.Add(New Point2d(-Width / 2, Height / 2))
            Dim oId As ObjectId = IxveNia.SolneviaLibrary.SolneviaLibrary.SolneviaAddPolyline(Cn, True, "", Nothing, "", 1.0, LineWeight.ByLayer, False, 0, 1)

            ReDim oIds(0)
            oIds(0) = oId
            BlkName = "Rectang" & Width.ToString & "x" & Height.ToString
            CreateBlock(oIds, BlkName, New Point3d(0, 0, 0), True)
            EntDel(oId)

            Jg = New InsertBlockJig
            Jg.RotationAngleUse = True
            '座標変換
            Dim Pnt0 As Point3d = UcsToWcs(New Point3d(0, 0, 0))
            Dim Pnt1 As Point3d = UcsToWcs(New Point3d(1, 0, 0))
            '角度変換
            Dim Vec As New Vector2d(Pnt1.X - Pnt0.X, Pnt1.Y - Pnt0.Y)
            Jg.RotationAngleValue = Vec.Angle
            Id = Jg.StartInsert(BlkName)
            Jg = Nothing
            ' The position must be read before EntDel removes the temporary reference.
            Ret = GetBlockPosition(Id)
            EntDel(Id)
            ' A cancelled drag inserts nothing, and no point was picked.
            flg = Not Id.IsNull

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "")
            flg = False
        End Try

        Return flg
    End Function
#End Region

#Region "ブロックのポインタ取得"
    ''' <summary>
    ''' Returns the insertion point of the block reference with the given id, or the origin when the
    ''' object is not a block reference or an error occurs, since Ret starts as the default Point3d.
    ''' Because the transaction is disposed by Using, the System.Exception path, which does not
    ''' abort explicitly, still ends the uncommitted transaction.
    ''' </summary>
    Public Shared Function GetBlockPosition(ByVal oId As ObjectId) As Point3d
        Dim Ret As New Point3d


        Dim acDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim Trans As TransactionManager = acDb.TransactionManager
        Using Tr As Transaction = Trans.StartTransaction
            Try
                Dim Ent As DBObject = Trans.GetObject(oId, OpenMode.ForRead)
                If TypeOf Ent Is BlockReference Then
                    Dim Blk As BlockReference = DirectCast(Ent, BlockReference)
                    Ret = Blk.Position

                End If
                Tr.Commit()

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Ret = Nothing
                Tr.Abort()
                IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "")

            Catch ex As System.Exception
                IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage("")
            End Try

        End Using

        Return Ret

    End Function
#End Region


#Region "正しい値の入力"

    ''' <summary>
    ''' Prompts for an integer and writes Ret only when the result is OK, which is also the only
    ''' case returning True. A cancel prints a cancel message, an input error asks for an integer,
    ''' and any other status, such as None, returns False silently. A non-empty DefaultStr goes
    ''' through CInt, which rounds halves to even, so "2.5" gives 2 and "3.5" gives 4.
    ''' </summary>
    Public Shared Function GetInteger(ByVal Prompt As String, _
                        ByRef Ret As Integer, _
                        Optional ByVal DefaultStr As String = "") As Boolean
        Dim flg As Boolean = False
        Dim Ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Try
            '整数入力オブジェクト作成
            Dim iOpt As New PromptIntegerOptions(Prompt)

            If Len(DefaultStr) > 0 Then
                iOpt.DefaultValue = CInt(DefaultStr)
            End If
            'メッセージ表示
            Dim Pt As PromptIntegerResult = Ed.GetInteger(iOpt)
            Select Case Pt.Status
                'ESC キー
                Case PromptStatus.Cancel
                    IxveNia.SolneviaEditorInput.SolneviaMessage.AcadMessage("*キャンセル*")
                    flg = False
                    '入力値エラー
                Case PromptStatus.Error
                    Ed.WriteMessage(vbLf & "整数を入力してください。")
                    flg = False
                    '正常（入力値）
                Case PromptStatus.OK
                    Ret = Pt.Value
                    flg = True
            End Select

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "")
            flg = False
        End Try
        Return flg
    End Function
    ''' <summary>
    ''' Same flow as GetInteger for a real number. DefaultStr is parsed with CDbl, which follows the
    ''' current culture's decimal separator, so "1.5" may be read differently under a culture that
    ''' uses a comma.
    ''' </summary>
    Public Shared Function GetDouble(ByVal Prompt As String, _
                          ByRef Ret As Double, _
                          Optional ByVal DefaultStr As String = "") As Boolean
        Dim flg As Boolean = False
        Dim Ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Try
            '数値入力オブジェクト作成
            Dim iOpt As New PromptDoubleOptions(Prompt)

            If Len(DefaultStr) > 0 Then
                iOpt.DefaultValue = CDbl(DefaultStr)
            End If
            'メッセージ表示
            Dim Pt As PromptDoubleResult = Ed.GetDouble(iOpt)
            Select Case Pt.Status
                'ESC キー
                Case PromptStatus.Cancel
                    IxveNia.SolneviaEditorInput.SolneviaMessage.AcadMessage("*キャンセル*")
                    flg = False
                    '入力値エラー
                Case PromptStatus.Error
                    Ed.WriteMessage(vbLf & "数値を入力してください。")
                    flg = False
                    '正常（入力値）
                Case PromptStatus.OK
                    Ret = Pt.Value
                    flg = True
            End Select

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "")
            flg = False
        End Try
        Return flg
    End Function
    ''' <summary>
    ''' Same flow as GetDouble, but Editor.GetDistance lets the user either type a length or pick
    ''' two points, and the measured distance is returned in Ret.
    ''' </summary>
    Public Shared Function GetDistance(ByVal Prompt As String, _
                          ByRef Ret As Double, _
                          Optional ByVal DefaultStr As String = "") As Boolean
        Dim flg As Boolean = False
        Dim Ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Try
            '距離入力オブジェクト作成
            Dim iOpt As New PromptDistanceOptions(Prompt)

            If Len(DefaultStr) > 0 Then
                iOpt.DefaultValue = CDbl(DefaultStr)
            End If
            'メッセージ表示
            Dim Pt As PromptDoubleResult = Ed.GetDistance(iOpt)
            Select Case Pt.Status
                'ESC キー
                Case PromptStatus.Cancel
                    IxveNia.SolneviaEditorInput.SolneviaMessage.AcadMessage("*キャンセル*")
                    flg = False
                    '入力値エラー
                Case PromptStatus.Error
                    Ed.WriteMessage(vbLf & "距離を入力してください。")
                    flg = False
                    '正常（入力値）
                Case PromptStatus.OK
                    Ret = Pt.Value
                    flg = True
            End Select

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "")
            flg = False
        End Try
        Return flg
    End Function
    ''' <summary>
    ''' Same flow as the other prompts without a default value; Editor.GetAngle returns the angle in
    ''' radians, so Ret holds radians on success and is left unchanged otherwise.
    ''' </summary>
    Public Shared Function GetAngle(ByVal Prompt As String, _
                          ByRef Ret As Double) As Boolean
        Dim flg As Boolean = False
        Dim Ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Try
            '角度入力オブジェクト作成
            Dim iOpt As New PromptAngleOptions(Prompt)

            'メッセージ表示
            Dim Pt As PromptDoubleResult = Ed.GetAngle(iOpt)
            Select Case Pt.Status
                'ESC キー
                Case PromptStatus.Cancel
                    IxveNia.SolneviaEditorInput.SolneviaMessage.AcadMessage("*キャンセル*")
                    flg = False
                    '入力値エラー
                Case PromptStatus.Error
                    Ed.WriteMessage(vbLf & "角度を入力してください。")
                    flg = False
                    '正常（入力値）
                Case PromptStatus.OK
                    Ret = Pt.Value
                    flg = True
            End Select

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "")
            flg = False
        End Try
        Return flg
    End Function
#End Region


End Class
