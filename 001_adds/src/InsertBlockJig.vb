' Places a block reference in model space by letting the user drag it into position and,
' optionally, turn it to an angle. InsertBlockJig holds the rotation and scale settings and
' resolves the block name through GetBlockId. It hands the settings to the nested InsertJig, an
' EntityJig over a new in-memory BlockReference. JigPromptCounter selects the jig's phase: 0
' samples the insertion point and 1 samples the angle, with Sampler storing the input and Update
' applying it to the reference. StartInsert always runs the position drag and runs the angle drag
' only when no preset rotation is used. It then appends the reference inside a transaction and
' returns its ID, or a null ID when nothing was inserted.
Option Compare Text

Imports System.Runtime.InteropServices
Imports adJig = Autodesk.AutoCAD.EditorInput
Imports adsL = Autodesk.AutoCAD.ApplicationServices
Imports adsR = Autodesk.AutoCAD.Runtime
Imports adsx = Autodesk.AutoCAD.DatabaseServices
Imports adGeo = Autodesk.AutoCAD.Geometry
Imports acAppApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports aesl = Autodesk.AutoCAD.EditorInput
Public Class InsertBlockJig

''' <summary>
''' Preset rotation handed to the jig; BlockReference.Rotation takes radians.
''' </summary>
Private vRotationVal As Double = 0
''' <summary>
''' True applies the preset rotation and skips the angle drag; False makes StartInsert run a second
''' drag in which the user picks the angle.
''' </summary>
Private vRotationUse As Boolean = True
''' <summary>
''' Uniform scale applied to X, Y and Z; the setter keeps it from becoming 0.
''' </summary>
Private vScaleVal As Double = 1

''' <summary>デフォルトコンストラクタ</summary>
''' <remarks>コンストラクタ</remarks>
Public Sub New()

End Sub

''' <summary>回転角度選択プロパティ</summary>
''' <value>角度選択する場合はTrue、しない場合はFalse</value>
''' <returns>なし</returns>
''' <remarks>角度選択する場合はTrue、しない場合はFalse</remarks>
Public Property RotationAngleUse() As Boolean
    Get
        Return vRotationUse
    End Get
    Set(ByVal Value As Boolean)
        vRotationUse = Value
    End Set
End Property


''' <summary>ブロックの回転角度プロパティ</summary>
''' <value>回転角度</value>
''' <returns>回転角度</returns>
''' <remarks>ブロックの回転角度を設定する場合は渡す値を変える。</remarks>
Public Property RotationAngleValue() As Double
    Get
        Return vRotationVal
    End Get
    Set(ByVal Value As Double)
        vRotationVal = Value
    End Set
End Property

''' <summary>ブロックの尺度プロパティ</summary>
''' <value>なし</value>
''' <returns>なし</returns>
''' <remarks>ブロックの尺度を設定する場合は渡す値を変える</remarks>
Public Property ScaleValue() As Double
    Get
        Return vScaleVal
    End Get
    Set(ByVal Value As Double)
        ' Zero is ignored and the previous scale kept, so the factor never becomes 0; negative
        ' values are accepted.
        If Not (Value = 0) Then
            vScaleVal = Value
        End If
    End Set
End Property

''' <summary>ブロックの挿入動作開始関数</summary>
''' <param name="JigBlockName">挿入ブロック名</param>
''' <returns>挿入ブロックの図形ID</returns>
''' <remarks>なし</remarks>
Public Function StartInsert(ByVal JigBlockName As String) As adsx.ObjectId
    Dim db As adsx.Database
    Dim ed As adJig.Editor = acAppApp.DocumentManager.MdiActiveDocument.Editor
    ' Stays a null ID unless the block is appended, which tells both the caller and the dispose
    ' check below that nothing was inserted.
    Dim retID As adsx.ObjectId = New adsx.ObjectId

    ' The block lookup and the append use the working database, while the editor and the document
    ' lock come from the active document.
    db = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase
    ' The UCS X axis crossed with the Y axis gives the UCS Z direction, used as the block's normal
    ' so it lies in the current UCS plane.
    Dim normal As adGeo.Vector3d = db.Ucsxdir.CrossProduct(db.Ucsydir)
    ' An empty name skips everything and returns the null ID.
    If JigBlockName <> String.Empty Then
        Dim BlkId As adsx.ObjectId = GetBlockId(db, JigBlockName)
        ' A missing block prints a message and returns a null ID.
        If BlkId.IsNull Then
            ed.WriteMessage(vbLf & "ブロック {0} がありません", JigBlockName)
            Dim void As New adsx.ObjectId
            Return void
        End If

        ' The reference starts at the origin; the first drag moves it to the picked point.
        Dim jig As New InsertJig(BlkId, adGeo.Point3d.Origin, normal.GetNormal())
        If vRotationUse Then
            jig.RotationAngleUse = True
            jig.RotationAngleValue = vRotationVal
        Else
            jig.RotationAngleUse = False
        End If
        jig.ScaleValue = vScaleVal
        ' Phase 0 makes the first Drag sample the insertion point.
        jig.JigPromptCounter = 0

        ' The lock spans both drags and the append to model space.
        Using dLock As adsL.DocumentLock = acAppApp.DocumentManager.MdiActiveDocument.LockDocument()

        Dim res As adJig.PromptResult
        res = ed.Drag(jig)
        ' A cancelled or failed first drag skips the angle drag and the append, leaving retID
        ' null.
        If res.Status = aesl.PromptStatus.OK Then
            If vRotationUse Then
                ' 上のDrag()ですでに角度選択済み
            Else
                ' Switching to phase 1 makes the same jig, already positioned, sample the rotation
                ' angle about its insertion point.
                jig.JigPromptCounter = 1
                res = ed.Drag(jig)
            End If
            Dim tm As adsx.TransactionManager = db.TransactionManager
            ' res holds the second drag's result when that drag ran, otherwise the first one's.
            If res.Status = adJig.PromptStatus.OK Then
                Using ta As adsx.Transaction = tm.StartTransaction
                Dim bt As adsx.BlockTable = _
                CType(ta.GetObject(db.BlockTableId, adsx.OpenMode.ForRead, False), adsx.BlockTable)
                ' Only model space is opened for write; the block table is read to find it.
                Dim btr As adsx.BlockTableRecord = _
                    CType(ta.GetObject(bt(adsx.BlockTableRecord.ModelSpace), adsx.OpenMode.ForWrite, False), adsx.BlockTableRecord)


                btr.AppendEntity(jig.BlockReference)
                ' Hands the new entity to the transaction so it is committed with it; from here on
                ' the database owns the reference.
                ta.AddNewlyCreatedDBObject(jig.BlockReference, True)
                retID = jig.BlockReference.ObjectId
                ta.Commit()
                End Using
            End If
        End If
        ' A reference that was never appended is not owned by the database, so it is disposed
        ' here; an appended one is left alone.
        If retID.IsNull Then jig.BlockReference.Dispose()
        End Using

    End If
    Return retID

End Function

''' <summary>ブロック定義かある場合その図形IDを返す関数</summary>
''' <param name="name">挿入ブロック名</param>
''' <returns>挿入ブロックの図形ID</returns>
''' <remarks>なし</remarks>
Private Shared Function GetBlockId(ByVal db As adsx.Database, _
                   ByVal name As String) As adsx.ObjectId
    ' Stays Null unless the table holds the name.
    Dim retId As adsx.ObjectId = adsx.ObjectId.Null
    Using tr As adsx.Transaction = db.TransactionManager.StartTransaction()

    Dim bt As adsx.BlockTable
    bt = CType(tr.GetObject(db.BlockTableId, adsx.OpenMode.ForRead), adsx.BlockTable)
    If bt.Has(name) Then
        retId = bt(name)
        ' The indexer can return an erased record's ID. In that case every record is scanned for a
        ' non-erased one whose name matches ignoring case, and the last such match wins. If none
        ' is found, the erased ID is returned.
        If retId.IsErased Then
            Using btr As adsx.SymbolTableEnumerator = bt.GetEnumerator()
                Dim record As adsx.ObjectId
                While btr.MoveNext
                    record = btr.Current
                    If Not record.IsErased Then
                        Dim br As adsx.BlockTableRecord
                        br = CType(tr.GetObject(record, adsx.OpenMode.ForRead), adsx.BlockTableRecord)
                        If String.Compare(br.Name, name, True) = 0 Then
                            retId = record
                        End If
                    End If
                End While
            End Using
        End If
    End If
    ' Ends the transaction, which only read records.
    tr.Commit()
    End Using
    Return retId
End Function

''' <summary>挿入ブロック挿入用Jigクラスの定義</summary>
''' <remarks>なし</remarks>
Public Class InsertJig
    Inherits adJig.EntityJig

    ''' <summary>
    ''' 0 means the position phase and 1 the angle phase; any other value makes Sampler report no
    ''' change and Update do nothing.
    ''' </summary>
    Private vJigPromptCounter As Integer
    Private vRotationAngleUse As Boolean = False
    Private vRotationAngleValue As Double = 0
    Private vScaleValue As Double = 1
    ''' <summary>
    ''' Last point accepted by Sampler in phase 0; Update copies it to the reference.
    ''' </summary>
    Private jigPosition As Autodesk.AutoCAD.Geometry.Point3d
    ''' <summary>
    ''' Last angle sampled in phase 1, applied by Update.
    ''' </summary>
    Private blockRotation As Double

    ''' <summary>デフォルトコンストラクタ</summary>
    ''' <remarks>コンストラクタ</remarks>
    Public Sub New( _
    ByVal BlockId As adsx.ObjectId, _
    ByVal Position As Autodesk.AutoCAD.Geometry.Point3d, _
    ByVal Normal As Autodesk.AutoCAD.Geometry.Vector3d)
        ' The base EntityJig is built around this new BlockReference, which the BlockReference
        ' property exposes.
        MyBase.New(New Autodesk.AutoCAD.DatabaseServices.BlockReference(Position, BlockId))
        BlockReference.Normal = Normal
        Position = Position
    End Sub

    ''' <summary>回転角度選択プロパティ</summary>
    ''' <value>角度選択する場合はTrue、しない場合はFalse</value>
    ''' <returns>なし</returns>
    ''' <remarks>角度選択する場合はTrue、しない場合はFalse</remarks>
    Public Property RotationAngleUse() As Boolean
        Get
            Return vRotationAngleUse
        End Get
        Set(ByVal Value As Boolean)
            vRotationAngleUse = Value
        End Set
    End Property


    ''' <summary>ブロックの回転角度プロパティ</summary>
    ''' <value>回転角度</value>
    ''' <returns>回転角度</returns>
    ''' <remarks>ブロックの回転角度を設定する場合は渡す値を変える。</remarks>
    Public Property RotationAngleValue() As Double
        Get
            Return vRotationAngleValue
        End Get
        Set(ByVal Value As Double)
            vRotationAngleValue = Value
        End Set
    End Property

    ''' <summary>ブロックの尺度プロパティ</summary>
    ''' <value>なし</value>
    ''' <returns>なし</returns>
    ''' <remarks>ブロックの尺度を設定する場合は渡す値を変える</remarks>
    Public Property ScaleValue() As Double
        Get
            Return vScaleValue
        End Get
        Set(ByVal Value As Double)
            If Not (Value = 0) Then
                vScaleValue = Value
            End If
        End Set
    End Property

    ''' <summary>ブロックカウンタのプロパティ</summary>
    ''' <value>なし</value>
    ''' <returns>なし</returns>
    ''' <remarks>(backingfieldjigPromptCounter) で現在の位置をたもつ</remarks>
    Public Property JigPromptCounter() As Integer
        Get
            Return vJigPromptCounter
        End Get
        Set(ByVal Value As Integer)
            vJigPromptCounter = Value
        End Set
    End Property

    ''' <summary> Seamless access to the BlockReference being "jigged" by this Jig </summary>
    ''' <value>挿入図形の情報</value>
    ''' <returns>(backingfield Entity as BlockReference) で現在の位置キャパシティを保つ</returns>
    ''' <remarks>なし</remarks>
    Public ReadOnly Property BlockReference() As Autodesk.AutoCAD.DatabaseServices.BlockReference
        Get
            ' Casts the entity the base jig was built with.
            Return CType(Entity, Autodesk.AutoCAD.DatabaseServices.BlockReference)
        End Get
    End Property

    ''' <summary>サンプラーのオーバーライド関数</summary>
    ''' <returns>なし</returns>
    ''' <remarks>なし</remarks>
    Protected Overrides Function Sampler( _
       ByVal prompts As adJig.JigPrompts _
    ) As adJig.SamplerStatus
        Dim vPosition As Autodesk.AutoCAD.Geometry.Point3d
        If (vJigPromptCounter = 0) Then
            ' Scale and any preset rotation are reapplied on every phase 0 sample, so the preview
            ' shows them while the cursor moves.
            BlockReference.ScaleFactors() = New Autodesk.AutoCAD.Geometry.Scale3d(vScaleValue, vScaleValue, vScaleValue)
            If vRotationAngleUse = True Then
                BlockReference.Rotation = vRotationAngleValue
            End If
            Dim jppo As adJig.JigPromptPointOptions _
                = New adJig.JigPromptPointOptions()
            ' Accept3dCoordinates lets typed points carry a Z value.
            jppo.UserInputControls = _
                Autodesk.AutoCAD.EditorInput.UserInputControls.Accept3dCoordinates

            jppo.Message = vbLf & "挿入位置を指定 : "
            Dim ppr As adJig.PromptPointResult
            ppr = prompts.AcquirePoint(jppo)
            vPosition = ppr.Value
            ' Moves of 0.01 units or less count as no change. From (5,5,0) to (5.005,5,0) the
            ' distance is 0.005, so NoChange is returned and the preview stays put.
            If jigPosition.DistanceTo(vPosition) > 0.01 Then
                jigPosition = vPosition
            Else
                Return adJig.SamplerStatus.NoChange
            End If
            ' Cancel ends the drag; otherwise OK makes the jig call Update.
            If (ppr.Status = adJig.PromptStatus.Cancel) Then
                Return adJig.SamplerStatus.Cancel
            Else
                Return adJig.SamplerStatus.OK
            End If

        ElseIf (vJigPromptCounter = 1) Then
            Dim jpao As New adJig.JigPromptAngleOptions()
            ' The angle is measured around the insertion point picked in phase 0, with
            ' UseBasePoint drawing a rubber band line from there.
            jpao.BasePoint = BlockReference.Position
            jpao.DefaultValue = 0.0
            jpao.Message = "回転角度 : "
            jpao.UseBasePoint = True
            jpao.UserInputControls = adJig.UserInputControls.Accept3dCoordinates
            Dim pdrAngle As Autodesk.AutoCAD.EditorInput.PromptDoubleResult = prompts.AcquireAngle(jpao)
            Dim vRotation As Double = pdrAngle.Value
            ' An exact match with the current rotation returns NoChange; any other angle is stored
            ' for Update.
            If BlockReference.Rotation <> vRotation Then
                Me.blockRotation = vRotation
            Else
                Return aesl.SamplerStatus.NoChange
            End If
            If (pdrAngle.Status = adJig.PromptStatus.Cancel) Then
                Return aesl.SamplerStatus.Cancel
            Else
                Return aesl.SamplerStatus.OK
            End If

        Else
            ' Counter values other than 0 and 1 never change the preview.
            Return aesl.SamplerStatus.NoChange
        End If
    End Function


    ''' <summary>更新オーバーライド関数</summary>
    ''' <returns>なし</returns>
    ''' <remarks>なし</remarks>
    Protected Overrides Function Update() As Boolean
        ' Exceptions while updating are caught and turned into a False result.
        Try
            Dim retVal As Boolean = False
            ' Returns True only when the reference actually changed, so the preview is redrawn
            ' only then.
            Select Case vJigPromptCounter
                Case 0
                    ' Uses a finer 0.0001 tolerance than Sampler's 0.01 check.
                    If BlockReference.Position.DistanceTo(jigPosition) > _
                                    0.0001 Then
                        BlockReference.Position = jigPosition
                        retVal = True
                    End If
                Case 1
                    If BlockReference.Rotation <> blockRotation Then
                        BlockReference.Rotation = blockRotation
                        retVal = True
                    End If
            End Select
            Return retVal
        Catch ex As System.Exception

        End Try

        Return False
    End Function
End Class

End Class
