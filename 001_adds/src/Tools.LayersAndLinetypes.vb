' Queries and changes layers, linetypes and saved layer states in the active AutoCAD document's
' database, as shared helpers on the partial Tools class. Each method takes the active document's
' Database, starts its own transaction, reads or writes the layer or linetype table, and then
' commits or aborts, with the transaction disposed in a Finally block. Results come back as
' Boolean success flags, ObjectIds, or lists passed ByRef. CreateLayer resolves its linetype
' through GetLineType, which runs a second transaction nested inside the caller's. SetClayer,
' setLayerAllOn and the layer-state methods lock the document themselves; the other methods take
' no lock. Option Compare Text makes the = comparisons on strings here ignore case.
Option Compare Text

Imports System
Imports System.Collections
Imports System.Runtime.InteropServices
Imports acAp = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.LayerManager
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors

Imports IxveNia
Imports IxveNia.AeckConst
Imports IxveNia.AeckArrayOprator
Imports IxveNia.AeckGeometOperator
Imports IxveNia.SolneviaEditorInput
Imports IxveNia.AeckFileIO
Imports IxveNia.AeckStrOperator
Imports IxveNia.AeckDataConverter
Imports IxveNia.AeckDbOperator
Imports IxveNia.AeckDbOperator.Ent
Imports IxveNia.AeckDbOperator.Lay


Partial Public Class Tools
    ''' <summary>
    ''' Reports whether a layer with this name exists by scanning the list that getLayerNames fills.
    ''' Names are matched after UCase on both sides, so "walls" matches a layer named "WALLS".
    ''' </summary>
    Public Shared Function CheckLayer2(ByVal LayerName As String) As Boolean
        Dim uMsg As String
        Dim layNames As ArrayList = Nothing
        Dim FlgFind As Boolean

        FlgFind = False
        Try
            ' layNames starts as Nothing and is filled ByRef by getLayerNames.
            getLayerNames(layNames)
            For Each layname As String In layNames
                If (UCase(layname) = UCase(LayerName)) Then
                    FlgFind = True
                    Exit For
                End If
            Next
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' On an AutoCAD exception the scan stops and the method returns the flag as it stood,
            ' which is False unless a match was already found.
            Exit Try
        Finally
        End Try
        Return FlgFind
    End Function

    ''' <summary>
    ''' Adds a layer with the given Color and linetype name when none exists. It returns True both
    ''' when the layer already existed and when it was created, and False only when an AutoCAD
    ''' exception occurs.
    ''' </summary>
    Overloads Shared Function CreateLayer(ByVal LayerName As String,
                                          ByVal LayerColor As Autodesk.AutoCAD.Colors.Color,
                                          ByVal LayerLinetype As String
                                         ) As Boolean

        Dim db As Database
        db = Application.DocumentManager.MdiActiveDocument.Database
        Dim mgr As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
        ' Every exit path, including the early Return True, runs the Finally that disposes this
        ' transaction.
        Dim myT As Transaction = mgr.StartTransaction

        Dim ed As Editor
        ed = Application.DocumentManager.MdiActiveDocument.Editor

        Try

            Dim lt As LayerTable
            Dim ltr As LayerTableRecord
            lt = myT.GetObject(db.LayerTableId,
                                         OpenMode.ForWrite,
                                         False)

            ' An existing layer is left untouched: nothing is committed, and disposing the
            ' uncommitted transaction discards the write-open of the table.
            If lt.Has(LayerName) Then
                Return True
            End If


            ltr = New LayerTableRecord()
            ltr.Name = LayerName
            Dim LintytypeId As ObjectId
            ' GetLineType returns ObjectId.Null when the name is not in the linetype table. In
            ' that case the new record keeps its default linetype, so asking for an unloaded
            ' "DASHED" still creates the layer, just without that linetype.
            LintytypeId = GetLineType(LayerLinetype)
            If Not LintytypeId.IsNull Then
                ltr.LinetypeObjectId = LintytypeId
            End If

            ltr.Color = LayerColor

            ' Add must come before AddNewlyCreatedDBObject so the new record belongs to the
            ' database and is committed or rolled back together with this transaction.
            lt.Add(ltr)
            mgr.AddNewlyCreatedDBObject(ltr, True)

            ' This off-then-on pair changes the new record but leaves the layer on.
            ltr.IsOff = True
            ltr.IsOff = False
            ' The message reports the linetype name as requested, even when GetLineType found no
            ' such linetype and none was assigned.
            SolneviaMessage.AcadMessage("画層 '" + LayerName + "' を作成しました。" +
                                    "色 " + LayerColor.ToString + "：線種" + LayerLinetype)
            myT.Commit()
            Return True

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            myT.Abort()
            Return False
        Finally
            myT.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Behaves the same as the Color overload, but builds the layer color from an ACI index such as
    ''' 7 and reports that index in the message.
    ''' </summary>
    Overloads Shared Function CreateLayer(ByVal LayerName As String,
                                          ByVal LayerColorIndex As Short,
                                          ByVal LayerLinetype As String
                                         ) As Boolean

        Dim db As Database
        db = Application.DocumentManager.MdiActiveDocument.Database
        Dim mgr As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
        Dim myT As Transaction = mgr.StartTransaction

        Dim ed As Editor
        ed = Application.DocumentManager.MdiActiveDocument.Editor

        Try

            Dim lt As LayerTable
            Dim ltr As LayerTableRecord
            lt = myT.GetObject(db.LayerTableId,
                                         OpenMode.ForWrite,
                                         False)

            If lt.Has(LayerName) Then
                Return True
            End If


            ltr = New LayerTableRecord()
            ltr.Name = LayerName
            Dim LintytypeId As ObjectId
            LintytypeId = GetLineType(LayerLinetype)
            If Not LintytypeId.IsNull Then
                ltr.LinetypeObjectId = LintytypeId
            End If

            ' ColorMethod.ByAci turns the Short index into an AutoCAD Color value.
            ltr.Color = Color.FromColorIndex(ColorMethod.ByAci, LayerColorIndex)

            lt.Add(ltr)
            mgr.AddNewlyCreatedDBObject(ltr, True)

            ltr.IsOff = True
            ltr.IsOff = False
            SolneviaMessage.AcadMessage("画層 '" + LayerName + "' を作成しました。" +
                                    "色番号" + CStr(LayerColorIndex) + "：線種" + LayerLinetype)
            myT.Commit()
            Return True

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            myT.Abort()
            Return False
        Finally
            myT.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Returns True only when the layer already exists. For a missing name it adds nothing,
    ''' commits, and reaches the end of the function, so VB returns the Boolean default, False.
    ''' </summary>
    Overloads Shared Function CreateLayer(ByVal LayerName As String) As Boolean

        Dim db As Database
        Dim ed As Editor
        db = Application.DocumentManager.MdiActiveDocument.Database
        ed = Application.DocumentManager.MdiActiveDocument.Editor

        Dim mgr As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
        Dim myT As Transaction = mgr.StartTransaction

        Try

            Dim lt As LayerTable

            lt = myT.GetObject(db.LayerTableId,
                                         OpenMode.ForWrite,
                                         False)

            If lt.Has(LayerName) Then
                Return True
            End If
            myT.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            myT.Abort()
            Return False
        Finally
            myT.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Copies the color, linetype name and ObjectId of an existing layer into the ByRef arguments
    ''' and returns True. When the layer is absent, the arguments are left unchanged and the method
    ''' returns False.
    ''' </summary>
    Shared Function CheckLayerProp(ByVal LayerName As String,
                                   ByRef LayerColor As Autodesk.AutoCAD.Colors.Color,
                                   ByRef LayerLinetype As String,
                                   ByRef LayerId As ObjectId
                                   ) As Boolean

        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim mgr As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
        Dim myT As Transaction = mgr.StartTransaction
        Dim Blnfinished As Boolean

        Blnfinished = False
        Try
            Dim lt As LayerTable
            lt = myT.GetObject(db.LayerTableId, OpenMode.ForRead)

            If lt.Has(LayerName) Then
                LayerId = lt.Item(LayerName)
                Dim ltr As LayerTableRecord

                ' The ObjectId is written to LayerId before the record is read. If a later read
                ' throws, the bare Catch returns False while LayerId, and possibly LayerColor,
                ' already hold new values.
                ltr = myT.GetObject(LayerId, OpenMode.ForRead)
                LayerColor = ltr.Color

                Dim LintypeId As ObjectId
                LintypeId = ltr.LinetypeObjectId
                Dim ltt As LinetypeTable
                ltt = myT.GetObject(db.LinetypeTableId, OpenMode.ForRead, False)

                Dim lyr As LinetypeTableRecord
                ' The linetype name comes from opening the record that the layer's
                ' LinetypeObjectId points to.
                lyr = myT.GetObject(LintypeId, OpenMode.ForRead)
                LayerLinetype = lyr.Name
                Blnfinished = True
            End If
            myT.Commit()

        Catch
            ' This bare Catch handles every exception type, not only AutoCAD ones, so this method
            ' never throws to the caller from inside the Try.
            myT.Abort()
        Finally
            myT.Dispose()
        End Try

        Return Blnfinished
    End Function

    ''' <summary>
    ''' Same lookup as the Color overload, but it returns the layer color as its ACI index through
    ''' Color.ColorIndex.
    ''' </summary>
    Shared Function CheckLayerProp(ByVal LayerName As String,
                                   ByRef LayerColorIndex As Short,
                                   ByRef LayerLinetype As String,
                                   ByRef LayerId As ObjectId
                                   ) As Boolean

        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim mgr As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
        Dim myT As Transaction = mgr.StartTransaction
        Dim Blnfinished As Boolean

        Blnfinished = False
        Try
            Dim lt As LayerTable
            lt = myT.GetObject(db.LayerTableId, OpenMode.ForRead)

            If lt.Has(LayerName) Then
                LayerId = lt.Item(LayerName)
                Dim ltr As LayerTableRecord

                ltr = myT.GetObject(LayerId, OpenMode.ForRead)
                LayerColorIndex = ltr.Color.ColorIndex

                Dim LintypeId As ObjectId
                LintypeId = ltr.LinetypeObjectId
                Dim ltt As LinetypeTable
                ltt = myT.GetObject(db.LinetypeTableId, OpenMode.ForRead, False)

                Dim lyr As LinetypeTableRecord
                lyr = myT.GetObject(LintypeId, OpenMode.ForRead)
                LayerLinetype = lyr.Name
                Blnfinished = True
            End If
            myT.Commit()

        Catch
            myT.Abort()
        Finally
            myT.Dispose()
        End Try

        Return Blnfinished
    End Function

    ''' <summary>
    ''' Collects the name of every record in the linetype table, in table iteration order. The
    ''' caller's list is replaced only when at least one name was found; otherwise it is left as
    ''' passed and the method returns False.
    ''' </summary>
    Shared Function getLineTypeNames(ByRef LineTypeNames As ArrayList) As Boolean
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim mgr As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
        Dim myT As Transaction = mgr.StartTransaction
        Dim FlgFound As Boolean

        FlgFound = False
        Try
            Dim NameList As ArrayList = New ArrayList
            Dim ltt As LinetypeTable
            ltt = myT.GetObject(db.LinetypeTableId, OpenMode.ForRead)
            Dim ltid As ObjectId
            ' Iterating a LinetypeTable yields ObjectIds, so each record is opened for read to get
            ' its Name.
            For Each ltid In ltt
                Dim lt As LinetypeTableRecord
                lt = myT.GetObject(ltid, OpenMode.ForRead)
                NameList.Add(lt.Name)
            Next

            If NameList.Count > 0 Then
                LineTypeNames = NameList
                FlgFound = True
            End If
            myT.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            myT.Abort()
            FlgFound = False
        Finally
            myT.Dispose()
        End Try

        Return FlgFound

    End Function

    ''' <summary>
    ''' Loads one named linetype from a linetype definition file into the active drawing. It returns
    ''' True when LoadLineTypeFile raises no AutoCAD exception, and False after aborting otherwise.
    ''' </summary>
    Shared Function LoadLinetype(ByVal LineTypeFileName As String, ByVal LineTypeName As String) As Boolean

        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim mgr As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
        Dim myT As Transaction = mgr.StartTransaction
        Dim FlgLoad As Boolean

        FlgLoad = False
        Try

            Dim lt As LinetypeTable
            lt = myT.GetObject(db.LinetypeTableId, OpenMode.ForWrite)
            ' LoadLineTypeFile takes the linetype name first and the file second, the reverse of
            ' this method's parameter order.
            db.LoadLineTypeFile(LineTypeName, LineTypeFileName)
            FlgLoad = True

            myT.Commit()
            Return FlgLoad

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            FlgLoad = False
            myT.Abort()
            Return FlgLoad
        Finally
            myT.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Looks up a linetype by name and returns its ObjectId, or ObjectId.Null when the name is
    ''' absent or an AutoCAD exception occurs. Errors are shown through SolneviaMessage.ErrMessage
    ''' rather than thrown.
    ''' </summary>
    Shared Function GetLineType(ByVal LineType As String) As ObjectId

        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim mgr As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
        Dim myT As Transaction = mgr.StartTransaction
        ' A new ObjectId is ObjectId.Null, so callers can test IsNull to detect "not found".
        Dim LineTypeId As New ObjectId


        Try
            Dim lt As LinetypeTable
            lt = myT.GetObject(db.LinetypeTableId, OpenMode.ForRead, False)
            If lt.Has(LineType) Then
                Dim id As ObjectId
                id = lt(LineType)
                LineTypeId = id
            End If
            myT.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            myT.Abort()
            SolneviaMessage.ErrMessage(ex, "")
        Finally
            myT.Dispose()
        End Try
        Return LineTypeId

    End Function


    ''' <summary>
    ''' Returns the ObjectId of the named layer, creating it first when missing with the ACI color
    ''' given (7 if omitted). On an AutoCAD exception the error is reported and ObjectId.Null is
    ''' returned.
    ''' </summary>
    Shared Function GetLayer(ByVal LayerName As String, Optional ByVal ColorIndex As Short = 7) As ObjectId

        Dim db As Database
        Dim ed As Editor

        db = Application.DocumentManager.MdiActiveDocument.Database
        ed = Application.DocumentManager.MdiActiveDocument.Editor

        Dim mgr As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
        Dim myT As Transaction = mgr.StartTransaction


        Dim resultId As New ObjectId

        Try
            Dim lt As LayerTable
            lt = myT.GetObject(db.LayerTableId, OpenMode.ForRead, False)
            If lt.Has(LayerName) Then
                resultId = lt(LayerName)
            Else
                Dim ltr As LayerTableRecord
                ltr = New LayerTableRecord
                ltr.Name = LayerName
                ltr.Color = Color.FromColorIndex(ColorMethod.ByAci, Convert.ToInt16(ColorIndex))
                lt = myT.GetObject(db.LayerTableId, OpenMode.ForWrite, False)
                ' LayerTable.Add returns the new record's ObjectId, and that becomes the result.
                resultId = lt.Add(ltr)
                mgr.AddNewlyCreatedDBObject(ltr, True)
                ltr.IsOff = True
                ltr.IsOff = False
            End If
            myT.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            myT.Abort()
            SolneviaMessage.ErrMessage(ex, "")
        Finally
            myT.Dispose()
            ' Assigning the function name in Finally sets the return value on both the success and
            ' the failure path, since no explicit Return follows.
            GetLayer = resultId
        End Try

    End Function


    ''' <summary>
    ''' Erases the named layer and returns True only when it existed and the erase and commit raised
    ''' no AutoCAD exception. A failure writes a message to the command line and returns False.
    ''' </summary>
    Shared Function DelLayer(ByVal LayerName As String) As Boolean

        Dim db As Database
        Dim ed As Editor

        db = Application.DocumentManager.MdiActiveDocument.Database
        ed = Application.DocumentManager.MdiActiveDocument.Editor

        Dim mgr As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
        Dim myT As Transaction = mgr.StartTransaction

        DelLayer = False

        ' Layer "0" is refused before the Try, so this early exit has to dispose the transaction
        ' itself.
        If LayerName = "0" Then
            myT.Dispose()
            Return False
        End If


        Try

            Dim lt As LayerTable
            ' TransactionManager.GetObject opens objects through the top transaction, which is myT
            ' here, so everything in this method shares one transaction.
            lt = mgr.GetObject(db.LayerTableId, OpenMode.ForRead)

            If lt.Has(LayerName) = True Then
                Dim ltrecord As LayerTableRecord
                Dim LayerId As ObjectId

                LayerId = lt(LayerName)
                ltrecord = myT.GetObject(LayerId, OpenMode.ForWrite)
                ' The same layer record is opened a second time for write, this time allowing
                ' erased objects, and that handle is the one erased.
                Dim obj As DBObject = _
                    mgr.GetObject(LayerId, OpenMode.ForWrite, True)
                obj.Erase(True)

                ' After the erase, layer 0 is opened for write and toggled off and on, which
                ' leaves it on.
                Dim LayerZeroId As ObjectId = SymbolUtilityServices.GetLayerZeroId(db)
                ltrecord = myT.GetObject(LayerZeroId, OpenMode.ForWrite)
                ltrecord.IsOff = True
                ltrecord.IsOff = False
                DelLayer = True

            End If
            myT.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ed.WriteMessage(vbCrLf + "VELTADEX: 画層 '" + LayerName + "' の削除に失敗しました")
            myT.Abort()
        Finally
            myT.Dispose()
        End Try

        Return DelLayer

    End Function


    ''' <summary>
    ''' Makes the named layer current by setting Database.Clayer, and returns False when the name is
    ''' absent or an AutoCAD exception occurs. The transaction is started before the document lock
    ''' is taken.
    ''' </summary>
    Shared Function SetClayer(ByVal ClayerName As String) As Boolean

        Dim db As Database
        db = Application.DocumentManager.MdiActiveDocument.Database

        Dim mgr As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
        Dim myT As Transaction = mgr.StartTransaction

        SetClayer = False

        Dim DocLock As DocumentLock = Nothing
        Try
            ' The document stays locked until the outer Finally disposes DocLock, after the inner
            ' transaction has already been disposed.
            DocLock = Application.DocumentManager.MdiActiveDocument.LockDocument()
            Try
                Dim lt As LayerTable
                lt = mgr.GetObject(db.LayerTableId, OpenMode.ForRead)

                If lt.Has(ClayerName) Then
                    Dim ltr As LayerTableRecord
                    Dim LayerId As ObjectId

                    LayerId = lt.Item(ClayerName)
                    ltr = myT.GetObject(LayerId, OpenMode.ForWrite)
                    ' Clayer is set on the active document's database, which is the same Database
                    ' object as db.
                    Application.DocumentManager.MdiActiveDocument.Database.Clayer = LayerId
                    ' The newly current layer is toggled off then on, so it ends up on.
                    ltr.IsOff = True
                    ltr.IsOff = False
                    SetClayer = True
                End If
                myT.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                myT.Abort()
            Finally
                myT.Dispose()
            End Try

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        Finally
            DocLock.Dispose()
        End Try

        Return SetClayer

    End Function

    ''' <summary>
    ''' Turns every layer in the table on when FlgOn is True, or off when it is False, under a
    ''' document lock. It returns True once the loop finishes without an AutoCAD exception.
    ''' </summary>
    Shared Function setLayerAllOn(ByVal FlgOn As Boolean) As Boolean

        Dim db As Database
        db = Application.DocumentManager.MdiActiveDocument.Database

        Dim mgr As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
        Dim myT As Transaction = mgr.StartTransaction

        setLayerAllOn = False

        Dim DocLock As DocumentLock = Nothing
        Try
            DocLock = Application.DocumentManager.MdiActiveDocument.LockDocument()
            Try
                Dim lt As LayerTable
                lt = mgr.GetObject(db.LayerTableId, OpenMode.ForWrite)

                For Each i As ObjectId In lt
                    Dim ltr As LayerTableRecord
                    ltr = myT.GetObject(i, OpenMode.ForWrite)
                    ' With FlgOn False every record gets IsOff True, including the current layer
                    ' and layer 0.
                    ltr.IsOff = Not FlgOn
                Next
                setLayerAllOn = True
                myT.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                myT.Abort()
            Finally
                myT.Dispose()
            End Try

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        Finally
            DocLock.Dispose()
        End Try

        Return setLayerAllOn

    End Function

    ''' <summary>
    ''' 画層状態の復元 (画層状態がないときは False)
    ''' </summary>
    ''' <param name="LayerStateName">画層状態名</param>
    Shared Function RestoreLayerStateManager(ByVal LayerStateName As String) As Boolean
        ' Restores only the on, frozen, lock, color and linetype properties from the named layer
        ' state, passing ObjectId.Null as the viewport. When no such state exists the drawing is
        ' left unchanged.
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        RestoreLayerStateManager = False
        ' The Using block releases the document lock even when ErrMessage is reached through the
        ' Catch.
        Using DocLock As DocumentLock = Application.DocumentManager.MdiActiveDocument.LockDocument()
            Try
                If db.LayerStateManager.HasLayerState(LayerStateName) Then
                    db.LayerStateManager.RestoreLayerState(LayerStateName, ObjectId.Null, 0, LayerStateMasks.On Or LayerStateMasks.Frozen Or LayerStateMasks.Lock Or LayerStateMasks.Color Or LayerStateMasks.LineType)
                    RestoreLayerStateManager = True
                End If
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(ex, "画層状態の復元に失敗しました")
            End Try
        End Using
    End Function

    ''' <summary>
    ''' 画層状態ファイル(.las)の読み込み
    ''' </summary>
    ''' <param name="LasFile">画層状態ファイル</param>
    Shared Function LoadLayerStateManager(ByVal LasFile As String) As Boolean
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        LoadLayerStateManager = False
        Using DocLock As DocumentLock = Application.DocumentManager.MdiActiveDocument.LockDocument()
            Try
                ' ImportLayerState reads the .las file into the drawing's layer states. Success
                ' only means no AutoCAD exception was raised; an import failure is reported and
                ' returns False.
                db.LayerStateManager.ImportLayerState(LasFile)
                LoadLayerStateManager = True
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(ex, "画層状態ファイルの読み込みに失敗しました")
            End Try
        End Using
    End Function

    ''' <summary>
    ''' 図面の画層状態名の一覧 (ないときは LayerStateNames はそのまま、False)
    ''' </summary>
    Shared Function getLayerStateManagerNames(ByRef LayerStateNames As ArrayList) As Boolean
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tempArrayList As New ArrayList
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            ' Passing False asks for the dictionary id without creating the dictionary, so a
            ' drawing with no layer states yields ObjectId.Null and an empty list.
            Dim DicId As ObjectId = db.LayerStateManager.LayerStatesDictionaryId(False)
            If Not DicId.IsNull Then
                ' Each dictionary entry's Key is a layer-state name; the entries' values are not
                ' opened.
                For Each Entry As DBDictionaryEntry In CType(tr.GetObject(DicId, OpenMode.ForRead), DBDictionary)
                    tempArrayList.Add(Entry.Key)
                Next
            End If
            tr.Commit()
        End Using
        ' The caller's list is replaced only when at least one name was found; otherwise it keeps
        ' its previous contents.
        If tempArrayList.Count > 0 Then LayerStateNames = tempArrayList
        Return tempArrayList.Count > 0
    End Function


End Class
