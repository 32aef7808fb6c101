' Shared helpers that read and change entities in the active drawing's database: an entity's
' layer, polyline vertices, the ends of a line, and block definitions that are created, written to
' file, copied into another drawing, inserted or flagged. Every method except InsertBlk opens its
' own transaction on the active document's database, works inside Try, commits on success and
' aborts on a library exception. Most of them report errors through SolneviaMessage. No state is
' kept between calls, but the block helpers need the named block to be in the current drawing
' already, so CreateBlock or InsertDWG must come before WBlock, CopyBlk2Dwg or BlockExplodable for
' a new name.
Option Compare Text

Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports System.Runtime.InteropServices
Imports System.IO

Imports IxveNia.SolneviaEditorInput
Imports IxveNia.AeckCadInput

Partial Public Class Tools

    ''' <summary>
    ''' Assigns LayerName to the entity and returns True only after the commit. The entity is opened
    ''' even if it is erased, because openErased is True. A layer name the database rejects raises a
    ''' library exception, which aborts, reports and leaves the result False. The bare Catch reports
    ''' without calling Abort; the transaction is still rolled back when Using disposes it
    ''' uncommitted.
    ''' </summary>
    Public Shared Function EntLayer(ByVal oId As ObjectId, ByVal LayerName As String) As Boolean

        EntLayer = False

        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tMng As DatabaseServices.TransactionManager = db.TransactionManager
        Using tr As Transaction = tMng.StartTransaction()
            Try
                Dim oEnt As Entity
                oEnt = CType(tr.GetObject(oId, OpenMode.ForWrite, True), Entity)
                oEnt.Layer = LayerName
                oEnt = Nothing

                tr.Commit()

                EntLayer = True
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                tr.Abort()
                Call SolneviaMessage.ErrMessage(ex, "")
            Catch
                Call SolneviaMessage.ErrMessage("")
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Reads the layer name in a read-only transaction and also opens erased objects. On any
    ''' failure it reports the error and returns String.Empty.
    ''' </summary>
    Public Shared Function GetEntLayer(ByVal oId As ObjectId) As String

        GetEntLayer = String.Empty

        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tMng As DatabaseServices.TransactionManager = db.TransactionManager
        Using tr As Transaction = tMng.StartTransaction()
            Try
                Dim oEnt As Entity
                oEnt = CType(tr.GetObject(oId, OpenMode.ForRead, True), Entity)
                GetEntLayer = oEnt.Layer
                oEnt = Nothing

                tr.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                tr.Abort()
                Call SolneviaMessage.ErrMessage(ex, "")
            Catch
                Call SolneviaMessage.ErrMessage("")
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Inserts a vertex built from NextPnt's X and Y into polyline LineId at position Index, so Z
    ''' is dropped. Bulge shapes the segment that starts at the new vertex, and both widths are
    ''' zero. Index runs from 0 to the current vertex count: for a 3-vertex polyline, 3 appends a
    ''' fourth vertex and 0 puts the new one before the first. Returns LineId on success and
    ''' Nothing, the null ObjectId, after a library exception, without reporting it.
    ''' </summary>
    Public Shared Function CreatePLine2(ByVal Index As Integer, ByRef LineId As ObjectId, ByRef NextPnt As Point3d, Optional ByVal Bulge As Double = 0) As ObjectId

        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tMng As DatabaseServices.TransactionManager = db.TransactionManager
        Dim tr As Transaction = tMng.StartTransaction()
        Dim Ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor

        Using tr

            Try
                ' ポリラインにデータを変更

                Dim CurPolyLine2 As Polyline = CType(tr.GetObject(LineId, OpenMode.ForWrite, True), Polyline)

                With CurPolyLine2
                    .AddVertexAt(Index, New Point2d(NextPnt.X, NextPnt.Y), Bulge, 0, 0)
                End With

                tr.Commit()
                Return LineId

            Catch ex As Autodesk.AutoCAD.Runtime.Exception

                tr.Abort()

                Return Nothing

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Moves whichever end of the line equals OldPnt to NewPnt, testing the start first, so on a
    ''' zero-length line only the start moves. If neither end matches, nothing changes and the
    ''' result is still True. The line is fetched through the transaction manager, which opens it in
    ''' the top transaction tr.
    ''' </summary>
    Public Shared Function ChangeLineSE(ByVal oId As ObjectId, _
                                        ByVal OldPnt As Point3d, _
                                        ByVal NewPnt As Point3d) As Boolean

        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tMng As DatabaseServices.TransactionManager = db.TransactionManager
        Using tr As Transaction = tMng.StartTransaction()
            ChangeLineSE = False
            Try
                Dim oLine As Line
                oLine = CType(tMng.GetObject(oId, OpenMode.ForWrite), Line)

                If OldPnt = oLine.StartPoint Then
                    oLine.StartPoint = NewPnt
                ElseIf OldPnt = oLine.EndPoint Then
                    oLine.EndPoint = NewPnt
                End If
                ChangeLineSE = True
                oLine = Nothing

                tr.Commit()

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                tr.Abort()
                Call SolneviaMessage.ErrMessage(ex, "")
            Catch
                Call SolneviaMessage.ErrMessage("")
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Appends each vertex's 2D point, in vertex order, to the caller's collection, which must
    ''' already exist and is not cleared first. A polyline with vertices A, B, C adds three points
    ''' after whatever the collection already held. With no vertices the loop runs 0 to -1, adds
    ''' nothing and still returns True.
    ''' </summary>
    Public Shared Function GetPLinePnt2ds(ByVal oId As ObjectId, _
                                          ByRef Pnt2dCols As Point2dCollection) As Boolean

        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tMng As DatabaseServices.TransactionManager = db.TransactionManager
        Using tr As Transaction = tMng.StartTransaction()
            GetPLinePnt2ds = False
            Try
                Dim oPL As Polyline
                oPL = CType(tMng.GetObject(oId, OpenMode.ForRead), Polyline)

                For i As Integer = 0 To oPL.NumberOfVertices - 1
                    Pnt2dCols.Add(oPL.GetPoint2dAt(i))
                Next
                GetPLinePnt2ds = True
                oPL = Nothing

                tr.Commit()

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                tr.Abort()
                Call SolneviaMessage.ErrMessage(ex, "")
            Catch
                Call SolneviaMessage.ErrMessage("")
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Walks the vertices the same way as GetPLinePnt2ds, but takes each point from GetPoint3dAt,
    ''' so the caller gets 3D points in vertex order, appended to an existing collection.
    ''' </summary>
    Public Shared Function GetPLinePnt3ds(ByVal oId As ObjectId, _
                                          ByRef Pnt3dCols As Point3dCollection) As Boolean

        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tMng As DatabaseServices.TransactionManager = db.TransactionManager
        Using tr As Transaction = tMng.StartTransaction()
            GetPLinePnt3ds = False
            Try
                Dim oPL As Polyline
                oPL = CType(tMng.GetObject(oId, OpenMode.ForRead), Polyline)

                For i As Integer = 0 To oPL.NumberOfVertices - 1
                    Pnt3dCols.Add(oPL.GetPoint3dAt(i))
                Next
                GetPLinePnt3ds = True
                oPL = Nothing

                tr.Commit()

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                tr.Abort()
                Call SolneviaMessage.ErrMessage(ex, "")
            Catch
                Call SolneviaMessage.ErrMessage("")
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Finds the first vertex whose 3D point equals OldPnt, so OldPnt's Z must match the vertex as
    ''' well. It then moves that vertex to NewPnt's X and Y and replaces the bulge of the segment
    ''' starting there with Bulge, which defaults to a straight segment. Exit For stops at the first
    ''' match, so any later duplicate vertex stays put. With no match nothing changes and True is
    ''' still returned.
    ''' </summary>
    Public Shared Function ChangePLinePnt(ByVal oId As ObjectId, _
                                          ByVal OldPnt As Point3d, _
                                          ByVal NewPnt As Point3d, _
                                          Optional ByVal Bulge As Double = 0) As Boolean

        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tMng As DatabaseServices.TransactionManager = db.TransactionManager
        Using tr As Transaction = tMng.StartTransaction()
            ChangePLinePnt = False
            Try
                Dim oPL As Polyline
                oPL = CType(tMng.GetObject(oId, OpenMode.ForWrite), Polyline)

                For i As Integer = 0 To oPL.NumberOfVertices - 1
                    If OldPnt = oPL.GetPoint3dAt(i) Then
                        oPL.SetPointAt(i, New Point2d(NewPnt.X, NewPnt.Y))
                        oPL.SetBulgeAt(i, Bulge)
                        Exit For
                    End If
                Next
                ChangePLinePnt = True
                oPL = Nothing

                tr.Commit()

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                tr.Abort()
                Call SolneviaMessage.ErrMessage(ex, "")
            Catch
                Call SolneviaMessage.ErrMessage("")
            End Try
        End Using
    End Function

    '----------------------------------------------------------------------------------------------------
    Public Shared Function CreateBlock( _
                        ByVal Oids() As ObjectId, _
                        ByVal Bname As String, _
                        ByVal Orign As Point3d, _
                        ByVal IsExplodable As Boolean) As ObjectId

        ' Defines a new block named Bname with base point Orign and fills it with copies of the
        ' entities in Oids; the source entities stay where they are. If the name already exists,
        ' nothing is added and the null ObjectId is returned. Copies keep their own coordinates:
        ' with Orign (10,10,0), a circle centred at (12,10,0) lands 2 units right of each
        ' insertion point.
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tmg As DatabaseServices.TransactionManager = db.TransactionManager
        Dim tr As Transaction = tmg.StartTransaction()
        Dim BlkId As ObjectId = New ObjectId
        Using tr
            Try
                Dim bt As BlockTable
                ' Opened for write up front because bt.Add needs write access when the name is
                ' new.
                bt = CType(tr.GetObject(db.BlockTableId, OpenMode.ForWrite), BlockTable)
                If bt.Has(Bname) = True Then
                    BlkId = Nothing
                Else
                    ' Create our new block table record...
                    Dim btr As New BlockTableRecord()
                    btr.Name = Bname
                    btr.Origin = Orign
                    btr.Explodable = IsExplodable

                    ' Add the new block to the block table
                    BlkId = bt.Add(btr)
                    ' Registers the new record with the transaction, so it is saved on Commit or
                    ' discarded on Abort.
                    tr.AddNewlyCreatedDBObject(btr, True)

                    ' Copy the entities into the block
                    For Each id As ObjectId In Oids
                        Dim ent As Entity = CType(tr.GetObject(id, OpenMode.ForWrite), Entity)
                        ' Clone makes an in-memory copy that belongs to no database until
                        ' AppendEntity puts it in the new record. AddNewlyCreatedDBObject then
                        ' ties it to the transaction like the record itself.
                        Dim newEnt As Entity = CType(ent.Clone, Entity)
                        btr.AppendEntity(newEnt)
                        tr.AddNewlyCreatedDBObject(newEnt, True)
                    Next
                End If

                ' Commit the transaction
                tr.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                tr.Abort()
                ' The block record is rolled back with the transaction, so its id is not returned.
                BlkId = Nothing
                Call SolneviaMessage.ErrMessage(ex, "")
            End Try
            Return BlkId
        End Using
    End Function
    '----------------------------------------------------------------------------------------------------
    Public Shared Function WBlock( _
                        ByVal Bname As String, _
                        ByVal DwgName As String) As Boolean

        ' Writes block Bname out as a separate drawing file at DwgName and returns True. If the
        ' name is not in the block table, it returns False and writes nothing. db.Wblock builds a
        ' separate in-memory database from the block definition; that database is saved in the
        ' DwgVersion.AC1024 format and then disposed.
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tmg As DatabaseServices.TransactionManager = db.TransactionManager
        Dim tr As Transaction = tmg.StartTransaction()
        Dim BlkId As New ObjectId
        Using tr
            WBlock = False
            Try
                ' Open the block table
                Dim bt As BlockTable = CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)

                If bt.Has(Bname) = True Then
                    BlkId = bt.Item(Bname)
                    ' ブロックをファイルへ書き込み
                    Dim tmpDb As Database = db.Wblock(BlkId)
                    tmpDb.SaveAs(DwgName, DwgVersion.AC1024)
                    tmpDb.Dispose()
                    WBlock = True
                Else
                    WBlock = False
                End If
                tr.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                tr.Abort()
                Call SolneviaMessage.ErrMessage(ex, "")
            End Try
        End Using
    End Function
    '----------------------------------------------------------------------------------------------------
    Public Shared Function CopyBlk2Dwg(ByVal Bname As String, _
                                       ByVal DwgName As String) As Boolean

        ' Copies block definition Bname from the active drawing into the existing drawing file
        ' DwgName by opening that file as a document, then queues a save and close for it. It
        ' returns True only on the path where the clone is made. A missing block, a missing file,
        ' or a block of the same name already in the target gives False with a message.
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tmg As DatabaseServices.TransactionManager = db.TransactionManager
        Dim tr As Transaction = tmg.StartTransaction()

        Using tr
            CopyBlk2Dwg = False
            Try
                '---------------------------------------------------------------------------------------------------------
                ' ブロックテーブルを取得
                '---------------------------------------------------------------------------------------------------------
                Dim bt As BlockTable = CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                ' Both preconditions are checked together. The Else branch then reports each one
                ' that failed, so both messages can appear.
                If (bt.Has(Bname) = True) And File.Exists(DwgName) Then
                    '---------------------------------------------------------------------------------------------------------
                    ' コピーするブロックのIDを収集
                    '---------------------------------------------------------------------------------------------------------
                    Dim oblkids As ObjectIdCollection = New ObjectIdCollection()
                    oblkids.Add(bt.Item(Bname))

                    '---------------------------------------------------------------------------------------------------------
                    ' ドキュメントのロック
                    '---------------------------------------------------------------------------------------------------------
                    Dim docl As DocumentLock = Nothing
                    Dim docs As DocumentCollection = Application.DocumentManager
                    ' Opens the file as its own document; False asks for it not to be read-only,
                    ' because the clone and the later save write to it.
                    Dim doc As Document = docs.Open(DwgName, False)
                    Dim dbDst As Database = doc.Database
                    ' Locked before its database is changed from this code. The lock is released
                    ' in the inner Finally whether the copy succeeds or fails.
                    docl = doc.LockDocument

                    '---------------------------------------------------------------------------------------------------------
                    ' トランザクション開始
                    '---------------------------------------------------------------------------------------------------------
                    Dim tmgDst As DatabaseServices.TransactionManager = dbDst.TransactionManager
                    Dim tr1 As Transaction = tmgDst.StartTransaction()

                    Try
                        Dim bt1 As BlockTable = CType(tr1.GetObject(dbDst.BlockTableId, OpenMode.ForWrite), BlockTable)
                        ' Refusing an existing name here means the Ignore cloning mode below never
                        ' silently skips the block record itself.
                        If bt1.Has(Bname) = True Then
                            CopyBlk2Dwg = False
                            Call SolneviaMessage.AcadMessage(DwgName & " 上に '" & Bname & "' ブロックがすでに登録されています")
                        Else
                            '-------------------------------------------------------------------
                            ' インサートするDBへブロックテーブルレコードをWBlock

                            Dim im As IdMapping = New IdMapping()
                            ' Clones the block record, together with the records it depends on,
                            ' into the target's block table. IdMapping collects the
                            ' source-to-target id pairs. DuplicateRecordCloning.Ignore keeps any
                            ' same-named records already in the target, such as layers, instead of
                            ' overwriting them.
                            db.WblockCloneObjects(oblkids, dbDst.BlockTableId, im, DuplicateRecordCloning.Ignore, False)
                            CopyBlk2Dwg = True
                        End If
                        tr1.Commit()
                        ' Queued after tr1 is committed, on both the copied and the refused
                        ' branch. SendStringToExecute is asynchronous, so QSAVE and CLOSE run in
                        ' that document after this method has released the lock, saving and
                        ' closing the file.
                        doc.SendStringToExecute("QSAVE" & vbLf & "CLOSE" & vbLf, False, True, False)
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        CopyBlk2Dwg = False
                        tr1.Abort()
                        Call SolneviaMessage.ErrMessage(ex, "")
                    Finally
                        ' Disposing tr1 after Commit or Abort changes no data. Disposing docl is
                        ' what unlocks the target document.
                        tr1.Dispose()
                        '  ドキュメントのロック解除
                        docl.Dispose()
                    End Try

                Else
                    If (bt.Has(Bname) = False) = True Then
                        Call SolneviaMessage.AcadMessage("図面上に " & Bname & " ブロックが見つかりません")
                    End If
                    If File.Exists(DwgName) = False Then
                        Call SolneviaMessage.AcadMessage("図面ファイル " & DwgName & " ブロックが見つかりません")
                    End If
                    CopyBlk2Dwg = False
                End If

                ' Commit the transaction
                tr.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                tr.Abort()
                Call SolneviaMessage.ErrMessage(ex, "")
            End Try
        End Using
    End Function
    Public Shared Function InsertBlk(ByVal Name As String, _
                                     ByVal Pnt As Point3d, _
                                     Optional ByVal IsPspace As Boolean = False, _
                                     Optional ByVal BlkLayer As String = "", _
                                     Optional ByVal BlkScale As Double = 1.0, _
                                     Optional ByVal BlkRotation As Double = 0.0) As ObjectId

        ' Hands the insertion to a ComTools instance, choosing InsertPS when IsPspace is True and
        ' InsertMS otherwise, and passing the same BlkScale for X, Y and Z. Using disposes the
        ' tool on every path. After a library exception the function reaches its end with no
        ' Return, so it yields the default, null ObjectId.
        Try
            Dim ItemId As New ObjectId
            Using TOOL As New ComTools
                If IsPspace = True Then
                    ItemId = TOOL.InsertPS(Pnt, Name, BlkLayer, BlkScale, BlkScale, BlkScale, BlkRotation)
                Else
                    ItemId = TOOL.InsertMS(Pnt, Name, BlkLayer, BlkScale, BlkScale, BlkScale, BlkRotation)
                End If
                Return ItemId
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Call SolneviaMessage.ErrMessage(ex, "")
        Finally

        End Try

    End Function
    '----------------------------------------------------------------------------------------------------
    'ブロックテーブルへワークスペースにあるブロックを挿入
    '----------------------------------------------------------------------------------------------------
    Public Shared Function InsertDWG(ByVal DwgName As String) As Boolean

        ' Brings the drawing file DwgName into the active drawing as a block definition named
        ' after the file without its folder or extension; a path ending in bolt.dwg gives a block
        ' named bolt. Returns False when the file does not exist or on a library exception. The
        ' side database tDb and the transaction are disposed in Finally on every path.
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tmng As DatabaseServices.TransactionManager = db.TransactionManager
        Dim tr As Transaction = tmng.StartTransaction()

        Dim tDb As Database = New Database
        Try
            Dim Name As String
            Name = System.IO.Path.GetFileNameWithoutExtension(DwgName)

            ' Read the drawing into a database
            If My.Computer.FileSystem.FileExists(DwgName) = True Then
                ' FileShare.ReadWrite lets the file be read while another process has it open, and
                ' True allows code-page conversion.
                tDb.ReadDwgFile(DwgName, FileShare.ReadWrite, True, "")
                Dim ItemId As ObjectId
                ' False tells Insert it need not keep tDb intact, since tDb is disposed in Finally
                ' right after.
                ItemId = db.Insert(Name, tDb, False)
            Else
                ' Returning here skips Commit; Finally still disposes the unused transaction,
                ' which rolls it back.
                Return False
            End If
            tr.Commit()
            Return True

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            InsertDWG = False
            tr.Abort()
        Finally
            tDb.Dispose()
            tr.Dispose()
        End Try
    End Function

    Public Shared Function BlockExplodable(ByVal BlockName As String, _
                                           ByVal blnExplodable As Boolean) As Boolean

        ' Sets whether block BlockName can be exploded by writing the Explodable flag on its block
        ' table record. Returns True after the commit whether or not the name was found, so True
        ' does not mean a block was changed. Only a library exception leaves the initial False.
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tmng As DatabaseServices.TransactionManager = db.TransactionManager
        Dim tr As Transaction = tmng.StartTransaction()
        Dim tDb As Database = New Database
        BlockExplodable = False
        Try
            'ブロックテーブルの取得
            Dim bt As BlockTable = CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
            ' ブロックテーブルのHasメソッドを用いて対象ブロックの存在をチェック
            If bt.Has(BlockName) = True Then
                ' ブロックを取得
                Dim btr As BlockTableRecord
                ' Opened for write only when the block exists. The flag belongs to the definition
                ' record, so it applies to every reference of that block.
                btr = CType(tr.GetObject(bt.Item(BlockName), OpenMode.ForWrite), BlockTableRecord)
                btr.Explodable = blnExplodable
                btr = Nothing
            End If
            tr.Commit()
            Return True
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            tr.Abort()
        Finally
            tDb.Dispose()
            tr.Dispose()
        End Try
    End Function

End Class
