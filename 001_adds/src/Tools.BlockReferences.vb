' Helpers that read and change block definitions and block references in the active drawing's
' database. Each method starts its own transaction on the active document's database, does one
' lookup or edit, commits on success and, on a caught AutoCAD runtime exception, aborts and
' reports through ErrMessage. Callers pass object ids or block names and get back a flag, a name,
' an id or a cloned reference, so no state is kept between calls. SetBlockAnno calls GetBlockId
' while its own transaction is open, so that lookup runs as a nested transaction on the same
' database. Option Compare Text makes string comparisons in this file, such as attribute tag
' matching, case-insensitive.
Option Compare Text

Imports Application = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports IxveNia.SolneviaEditorInput.SolneviaMessage

Partial Public Class Tools

#Region "block"

    ''' <summary>
    ''' 将块与创建新块的元素属性设置为Bylayer
    ''' </summary>
    Public Shared Function BlockEntityBylayer(ByVal BlockName As String, ByVal blnColor As Boolean, ByVal blnLineType As Boolean, ByVal blnLineWeight As Boolean) As Boolean
        ' Applies the three flags to every entity inside the named block definition. Because
        ' references draw the definition's entities, the change shows on every insertion of that
        ' block.
        Dim acSysDB As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim acTransMan As TransactionManager = acSysDB.TransactionManager
        Dim acTrans As Transaction = acTransMan.StartTransaction()
        Dim db As New Database
        BlockEntityBylayer = False

        Using acTrans
            Using db
                Try
                    Dim acBlkTbl As BlockTable
                    acBlkTbl = acTrans.GetObject(acSysDB.BlockTableId, OpenMode.ForRead)
                    ' A name that is not in the block table skips the loop but still reaches
                    ' Commit, so the function returns True without changing anything.
                    If acBlkTbl.Has(BlockName) Then
                        Dim acBlkTblRcd As BlockTableRecord
                        acBlkTblRcd = acTrans.GetObject(acBlkTbl(BlockName), OpenMode.ForWrite)

                        ' Enumerating a BlockTableRecord yields the ObjectId of each entity stored
                        ' in the definition.
                        For Each blkId As ObjectId In acBlkTblRcd

                            Dim acEnt As Entity
                            ' The third argument opens erased entities as well, so entities
                            ' already erased from the definition are updated too.
                            acEnt = acTrans.GetObject(blkId, OpenMode.ForWrite, True)

                            If blnColor Then
                                ' Colour index 256 means ByLayer and 0 means ByBlock, so True
                                ' gives the layer colour and False lets each insertion supply its
                                ' own colour.
                                acEnt.ColorIndex = 256
                            Else
                                acEnt.ColorIndex = 0
                            End If

                            If blnLineType Then
                                acEnt.Linetype = "ByLayer"
                            Else
                                acEnt.Linetype = "ByBlock"
                            End If

                            If blnLineWeight Then
                                acEnt.LineWeight = LineWeight.ByLayer
                            Else
                                acEnt.LineWeight = LineWeight.ByBlock
                            End If

                            acEnt = Nothing

                        Next
                        acBlkTblRcd = Nothing
                    End If
                    acTrans.Commit()

                    BlockEntityBylayer = True
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    acTrans.Abort()
                End Try
            End Using
        End Using
    End Function


    Public Shared Function IsBlkWithAtt(ByVal oId As ObjectId) As Boolean

        Dim acSysDB As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim acTransMan As TransactionManager = acSysDB.TransactionManager
        Dim acTrans As Transaction = acTransMan.StartTransaction()
        Dim acBlockRef As BlockReference

        IsBlkWithAtt = False

        Using acTrans
            Try
                ' GetObject on the manager uses the transaction started above as the top
                ' transaction. Any object that is not a block reference leaves the result False.
                Dim tmpobj As DBObject = acTransMan.GetObject(oId, OpenMode.ForRead)
                If TypeOf tmpobj Is BlockReference Then
                    acBlockRef = tmpobj
                    ' The count is of attribute references attached to this insertion, so a block
                    ' whose definition has attributes but whose reference carries none still gives
                    ' False.
                    If acBlockRef.AttributeCollection.Count > 0 Then
                        IsBlkWithAtt = True
                    End If
                End If
                acTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                IsBlkWithAtt = False
                acTrans.Abort()
                ErrMessage(ex, "")

            Catch ex As Exception
                ErrMessage("")
            End Try
        End Using
    End Function

    Public Shared Sub ChangeAttVal(ByVal oId As ObjectId, ByVal AttVal As String)
        Dim acSysDB As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim acTransMan As TransactionManager = acSysDB.TransactionManager
        Dim acTrans As Transaction = acTransMan.StartTransaction()
        Dim acBlockRef As BlockReference
        Dim oAttID As ObjectId
        Dim oAttRef As AttributeReference
        Using acTrans
            Try
                acBlockRef = acTransMan.GetObject(oId, OpenMode.ForRead)
                ' Writes to the first attribute in the reference's collection whatever its tag. A
                ' reference with no attributes, or an id that is not a block reference, throws,
                ' and the error is reported with nothing changed.
                oAttID = acBlockRef.AttributeCollection(0)
                oAttRef = acTransMan.GetObject(oAttID, OpenMode.ForWrite)
                oAttRef.TextString = AttVal
                acTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                acTrans.Abort()
                ErrMessage(ex, "")

            Catch ex As Exception
                ErrMessage("")
            End Try
        End Using
    End Sub

    Public Shared Function ChangeAttVal2(ByVal oId As ObjectId, ByVal AttName As String, ByVal AttVal As String) As Boolean
        Dim acSysDB As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim acTransMan As TransactionManager = acSysDB.TransactionManager
        Dim acTrans As Transaction = acTransMan.StartTransaction()
        Dim oAttID As ObjectId
        Dim oAttRef As AttributeReference
        ChangeAttVal2 = False
        Using acTrans
            Try
                Dim acBlkRef As BlockReference = acTransMan.GetObject(oId, OpenMode.ForRead)
                ' Each attribute is opened for write before its tag is checked, so non-matching
                ' attributes are opened for write as well.
                For Each oAttID In acBlkRef.AttributeCollection
                    oAttRef = acTransMan.GetObject(oAttID, OpenMode.ForWrite)
                    ' With Option Compare Text the match ignores case, so AttName "Name" matches
                    ' tag "NAME". Only the first matching attribute is changed; if none match, the
                    ' result stays False but the transaction still commits.
                    If oAttRef.Tag = AttName Then
                        oAttRef.TextString = AttVal
                        ChangeAttVal2 = True
                        Exit For
                    End If
                Next
                acTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                acTrans.Abort()
                ErrMessage(ex, "")

            Catch ex As Exception
                ErrMessage("")
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Fills AttList with the tags of the reference's attributes in collection order, duplicates
    ''' included. AttList is replaced only on success; on any exception the caller's list is left as
    ''' it was.
    ''' </summary>
    Public Shared Function GetAttNames(ByVal oId As ObjectId, ByRef AttList As ArrayList) As Boolean
        Dim acSysDB As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim acTransMan As TransactionManager = acSysDB.TransactionManager
        Dim acTrans As Transaction = acTransMan.StartTransaction()
        Dim oAttID As ObjectId
        Dim oAttRef As AttributeReference
        GetAttNames = False
        Using acTrans
            Try
                Dim acBlkRef As BlockReference = acTransMan.GetObject(oId, OpenMode.ForRead)
                Dim ListTmp As New ArrayList
                For Each oAttID In acBlkRef.AttributeCollection
                    oAttRef = acTransMan.GetObject(oAttID, OpenMode.ForRead)
                    ' Attributes with an empty tag are left out of the list.
                    If oAttRef.Tag <> String.Empty Then
                        ListTmp.Add(oAttRef.Tag)
                    End If
                Next
                ' The list is built locally and assigned in one step, so a failure partway through
                ' the loop never hands back a partial list.
                AttList = ListTmp

                GetAttNames = True
                acTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                acTrans.Abort()
                ErrMessage(ex, "")

            Catch ex As Exception
                ErrMessage("")
            End Try
        End Using
    End Function


    Public Shared Function IsBlockref(ByVal oId As ObjectId) As Boolean
        Dim acSysDB As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim acTransMan As TransactionManager = acSysDB.TransactionManager
        Dim acTrans As Transaction = acTransMan.StartTransaction()
        IsBlockref = False
        Using acTrans
            Try
                ' Gives True only when the id opens as a BlockReference; an id that cannot be
                ' opened is reported and gives False.
                Dim tmpobj As DBObject = acTransMan.GetObject(oId, OpenMode.ForRead)
                If TypeOf tmpobj Is BlockReference Then
                    IsBlockref = True
                End If
                acTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                IsBlockref = False
                acTrans.Abort()
                ErrMessage(ex, "")
            Catch ex As Exception
                ErrMessage("")
            End Try
        End Using
    End Function

    Public Shared Function IsDynamicBlockref(ByVal oId As ObjectId) As Boolean
        Dim acSysDB As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim acTransMan As TransactionManager = acSysDB.TransactionManager
        Dim acTrans As Transaction = acTransMan.StartTransaction()
        IsDynamicBlockref = False

        Using acTrans
            Try
                Dim tmpobj As DBObject = acTransMan.GetObject(oId, OpenMode.ForRead)
                If TypeOf tmpobj Is BlockReference Then
                    Dim acBlkRef As BlockReference = tmpobj
                    ' The result is set as soon as the object is known to be a reference. Exit
                    ' Function then leaves before Commit, so the Using block ends the transaction;
                    ' only a read took place.
                    IsDynamicBlockref = acBlkRef.IsDynamicBlock
                    Exit Function
                End If
                acTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                IsDynamicBlockref = False
                acTrans.Abort()
                ErrMessage(ex, "")
            Catch ex As Exception
                ErrMessage("")
            End Try
        End Using
    End Function

    Public Shared Function GetBlockName(ByVal oId As ObjectId) As String
        Dim acSysDB As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim acTransMan As TransactionManager = acSysDB.TransactionManager
        Dim acTrans As Transaction = acTransMan.StartTransaction()
        ' Stays Nothing for objects that are not block references and after any runtime error, so
        ' callers must test for Nothing.
        GetBlockName = Nothing
        Using acTrans
            Try
                Dim tmpObj As DBObject = acTransMan.GetObject(oId, OpenMode.ForRead)
                If TypeOf (tmpObj) Is BlockReference Then
                    Dim acBlockRef As BlockReference = tmpObj
                    GetBlockName = acBlockRef.Name
                    ' A dynamic block reference can point to an anonymous definition whose name
                    ' differs from the block the user inserted. Reading the name from
                    ' DynamicBlockTableRecord gives the name of the original dynamic definition
                    ' instead.
                    If acBlockRef.IsDynamicBlock Then
                        Dim tmpId As ObjectId = acBlockRef.DynamicBlockTableRecord
                        Dim acBlockTableRecord As BlockTableRecord = acTrans.GetObject(tmpId, OpenMode.ForRead)
                        GetBlockName = acBlockTableRecord.Name
                    End If
                End If
                acTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                GetBlockName = Nothing
                acTrans.Abort()
                ErrMessage(ex, "")
            Catch ex As Exception
                ErrMessage("")
            End Try
        End Using
    End Function

    Public Shared Function GetBlockId(ByVal BlockName As String) As ObjectId
        Dim acSysDB As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim acTransMan As TransactionManager = acSysDB.TransactionManager
        Dim acTrans As Transaction = acTransMan.StartTransaction()
        ' Assigning Nothing to the ObjectId structure gives ObjectId.Null, which callers get back
        ' when the name is not in the block table.
        GetBlockId = Nothing
        Using acTrans
            Try
                ' The False argument leaves erased objects unopened. A BlockName that is not in
                ' the table returns the default ObjectId.Null.
                Dim acBlockTable As BlockTable = acTrans.GetObject(acSysDB.BlockTableId, OpenMode.ForRead, False)
                If acBlockTable.Has(BlockName) Then
                    Dim tmpObjectID As ObjectId = acBlockTable(BlockName)
                    GetBlockId = tmpObjectID
                End If
                acTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                GetBlockId = Nothing
                acTrans.Abort()
                ErrMessage(ex, "")
            Catch ex As Exception
                ErrMessage("")
            End Try
        End Using
    End Function

    Public Shared Function GetBlockRef(ByVal oId As ObjectId) As BlockReference
        Dim acSysDB As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim acTransMan As TransactionManager = acSysDB.TransactionManager
        Dim acTrans As Transaction = acTransMan.StartTransaction()
        Dim acBlockRef As BlockReference = Nothing

        Using acTrans
            Try
                ' Ids that are not block references fall through to Commit and return Nothing.
                Dim tmpobj As DBObject = acTransMan.GetObject(oId, OpenMode.ForRead)
                If TypeOf tmpobj Is BlockReference Then
                    ' A copy is returned: the reference itself closes with this transaction.
                    acBlockRef = tmpobj.Clone()
                    ' The return happens inside the Using block, so the transaction ends by
                    ' disposal rather than Commit; only a read took place.
                    Return acBlockRef
                End If
                acTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                acBlockRef = Nothing
                acTrans.Abort()
                ErrMessage(ex, "")
            Catch ex As Exception
                ErrMessage("")
            End Try
        End Using
        Return acBlockRef
    End Function

    Public Shared Function SetBlockRotate(ByVal BlockoId As ObjectId, ByVal BlkRotate As Double) As Boolean
        Dim acSysDB As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim acTransMan As TransactionManager = acSysDB.TransactionManager
        Dim acTrans As Transaction = acTransMan.StartTransaction()

        SetBlockRotate = False

        Using acTrans
            Try
                Dim acBlocRef As BlockReference
                acBlocRef = acTransMan.GetObject(BlockoId, OpenMode.ForWrite)
                ' BlockReference.Rotation is in radians, so a 90 degree turn is passed as about
                ' 1.5708.
                acBlocRef.Rotation = BlkRotate
                If acBlocRef.Rotation = BlkRotate Then
                    SetBlockRotate = True
                End If
                acBlocRef = Nothing

                ' The function returns True whenever the write and Commit are reached without an
                ' exception.
                SetBlockRotate = True
                acTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                acTrans.Abort()
                ErrMessage(ex, "")
            Catch ex As Exception
                ErrMessage("")
            End Try
        End Using
    End Function

    Public Shared Function SetBlockScale(ByVal BlockoId As ObjectId, ByVal BlkScale As Scale3d) As Boolean
        Dim acSysDB As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim acTransMan As TransactionManager = acSysDB.TransactionManager
        Dim acTrans As Transaction = acTransMan.StartTransaction()
        SetBlockScale = False

        Using acTrans
            Try
                Dim acBlocRef As BlockReference
                acBlocRef = acTransMan.GetObject(BlockoId, OpenMode.ForWrite)
                ' ScaleFactors takes the X, Y and Z factors together, so a uniform double size is
                ' passed as new Scale3d(2).
                acBlocRef.ScaleFactors = BlkScale
                If acBlocRef.ScaleFactors = BlkScale Then
                    SetBlockScale = True
                End If
                acBlocRef = Nothing
                ' As with rotation, reaching Commit without an exception is what makes the result
                ' True.
                SetBlockScale = True
                acTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                acTrans.Abort()
                ErrMessage(ex, "")
            Catch ex As Exception
                ErrMessage("")
            End Try
        End Using
    End Function

    Public Shared Function SetBlockAnno(ByVal BlockoId As ObjectId, ByVal BlkAnno As Boolean) As Boolean
        Dim acSysDB As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim acTransMan As TransactionManager = acSysDB.TransactionManager
        Dim acTrans As Transaction = acTransMan.StartTransaction()
        SetBlockAnno = False

        Using acTrans
            Try
                Dim acBlocRef As BlockReference
                acBlocRef = acTransMan.GetObject(BlockoId, OpenMode.ForRead)
                ' The definition is found by the reference's Name through GetBlockId, which runs
                ' its own transaction nested in this one. If the name is not found, GetBlockId
                ' returns ObjectId.Null, the open throws, and the error is reported.
                Dim acBlocDef As BlockTableRecord = acTransMan.GetObject(GetBlockId(acBlocRef.Name), OpenMode.ForWrite)
                If BlkAnno Then
                    ' Annotative is a property of the definition, not of the reference, so the
                    ' change applies to every insertion of that block.
                    acBlocDef.Annotative = AnnotativeStates.True
                Else
                    acBlocDef.Annotative = AnnotativeStates.False
                End If
                acBlocRef = Nothing
                SetBlockAnno = True

                acTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                acTrans.Abort()
                ErrMessage(ex, "")
            Catch ex As Exception
                ErrMessage("")
            End Try
        End Using
    End Function
#End Region

End Class
