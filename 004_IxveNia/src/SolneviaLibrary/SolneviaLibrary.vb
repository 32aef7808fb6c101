Option Compare Text
Imports IxveNia.SolneviaDatabasServicesNonGraphical
Imports IxveNia.SolneviaDatabasServicesGraphical
Imports SolneviaTransactionManager = IxveNia.SolneviaDatabasServicesGraphical.SolneviaTransactionManager
Imports IxveNia.SolneviaGeometry
Imports IxveNia.SolneviaEditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Runtime

Namespace SolneviaLibrary
''' <summary>
''' This module is a flat facade over the wrapper classes. Every public member reports its outcome
''' through an optional ByRef Err. A caller that omits Err gets no outcome at all. On failure the
''' returned ObjectId is normally left at its default (null) value, but a few functions set ret
''' before a later step that can still throw. Check Err rather than the id. Option Compare Text
''' above makes string comparisons with = and &lt; in this file case-insensitive.
''' </summary>
Public Module SolneviaLibrary

    ' SolneviaLibrary
    Private Const _CLASS_NAME As String = "SolneviaLibrary"
    ''' <summary>
    ''' Creates an arc from Center, Radius and the two angles, then applies layer, colour, linetype,
    ''' linetype scale and lineweight in one helper call. Err is Ok only when both the creation and
    ''' the property call succeed.
    ''' </summary>
    Public Function SolneviaAddArc(ByVal Center As Autodesk.AutoCAD.Geometry.Point3d, _
                       ByVal Radius As Double, _
                       ByVal StartAngle As Double, _
                       ByVal EndAngle As Double, _
                       Optional ByVal LayerName As String = "", _
                       Optional ByVal Color As Autodesk.AutoCAD.Colors.Color = Nothing, _
                       Optional ByVal LineTypeName As String = "", _
                       Optional ByVal LinetypeScale As Double = 1, _
                       Optional ByVal LineWeight As Autodesk.AutoCAD.DatabaseServices.LineWeight = Autodesk.AutoCAD.DatabaseServices.LineWeight.ByLayer, _
                       Optional ByVal IsPaperSpace As Boolean = False, _
                       Optional ByRef Err As Integer = 1) _
                       As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ' Err starts as Unknown so that a path that reaches no later assignment still reports
        ' failure rather than the caller's incoming value.
        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
        ' objArc is the only handle to the new arc. Its constructor creates the entity, its
        ' ErrorCode says whether that worked, and its ObjectId is what both the property helper
        ' and the caller receive.
        Dim objArc As SolneviaArc
        Dim ret As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ' ret keeps the default ObjectId unless the success branch below assigns it, so every path
        ' that fails before that branch returns the default id.
        ret = Nothing
        Dim norm As Autodesk.AutoCAD.Geometry.Vector3d
        ' The normal is always +Z, so the arc is built in a plane parallel to the WCS XY plane
        ' whatever the current UCS is. Center is used as given, with no UcsToWcs conversion,
        ' unlike the dimension and leader functions.
        norm = New Vector3d(0, 0, 1)
        ' cErr is declared without an initial value and is written by SetCurveProperty. The test
        ' after that call reads whatever code the helper left in it.
        Dim cErr As Integer
        ' StartAngle and EndAngle are forwarded unchanged, so the unit the wrapper expects must
        ' come from the caller. IsPaperSpace is passed through to choose the target space.
        objArc = New SolneviaArc(Center, norm, Radius, StartAngle, EndAngle, IsPaperSpace)
        Using objArc
            ' If the constructor does not report Ok, the property step is skipped and the
            ' CreationFailure branch runs, yet Commit further down still runs for this wrapper.
            If objArc.ErrorCode = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                Try
                    ' cErr collects the helper's code. A non-Ok code is not passed on: the caller
                    ' always sees AcadException instead, whatever the helper reported.
                    SolneviaTransactionManager.SetCurveProperty(objArc.ObjectId, LayerName, Color, LineTypeName, LinetypeScale, LineWeight, cErr)
                    ' Only an Ok code from the property helper publishes the arc's id. ret and Err
                    ' are set together here, and this is the single path on which the function
                    ' reports success.
                    If cErr = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                        ret = objArc.ObjectId
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
                    Else
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
                        ' Each failure path logs its own label (err001, err003, err004, err005).
                        ' The label is the only way to tell from the log which step failed.
                        SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddArc.err001")
                        ' Exit Try only leaves the Try block. Commit below still runs on this
                        ' path.
                        Exit Try
                    End If
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    ' The Autodesk runtime handler is listed before the System.Exception handler.
                    ' VB takes the first Catch whose type matches, so swapping the two would send
                    ' every AutoCAD exception to the generic branch and report UnhandledException
                    ' instead of AcadException.
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
                    SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: SolneviaAddArc.err003")
                Catch ex As System.Exception
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
                    ' Unlike the handler above, this message is logged without the exception
                    ' object, so the exception's own text is not passed to ErrMessage.
                    SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddArc.err004")
                End Try
            Else
                ' CreationFailure covers any non-Ok ErrorCode from the wrapper. The wrapper's own
                ' code is not passed on to the caller.
                Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.CreationFailure
                SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddArc.err005")
            End If
            ' Commit is reached after success, after a property failure and after a caught
            ' exception alike. Only ret and Err tell these outcomes apart. Commit sits outside the
            ' Try, so an exception from Commit itself is not caught here and reaches the caller;
            ' Using still disposes the wrapper.
            objArc.Commit()
        End Using
        ' The returned id is meaningful only when Err is Ok. On every other path through this
        ' function it is the default ObjectId.
        Return ret
    End Function
    '-------------------------------------------------------------------------------------------------------------------
    Public Function SolneviaOffsetArc(ByVal BaseObjectID As Autodesk.AutoCAD.DatabaseServices.ObjectId, _
                                  ByVal OffsetDist As Double, _
                                  Optional ByRef Err As Integer = 1) _
                                  As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ' Offsets the existing arc BaseObjectID by OffsetDist through a wrapper opened on that
        ' same id. The returned id is read from the wrapper after Offset runs, so it is whatever
        ' ObjectId the wrapper holds at that point.
        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
        Dim objArc As SolneviaArc
        Dim retID, ret As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ret = Nothing
        retID = Nothing
        ' Here the wrapper is opened on an existing arc id rather than built from geometry. If
        ' opening fails, ErrorCode is not Ok and the function ends with CreationFailure without
        ' attempting the offset.
        objArc = New SolneviaArc(BaseObjectID)
        Using objArc
            If objArc.ErrorCode = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                Try
                    ' Err itself receives Offset's code. Any non-Ok code is then replaced by
                    ' AcadException, so the caller never sees Offset's own code.
                    objArc.Offset(BaseObjectID, OffsetDist, Err)
                    ' Err was just written by Offset, so a non-Ok value here means the offset
                    ' itself failed, not the opening of the wrapper.
                    If Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                        ret = objArc.ObjectId
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
                    Else
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
                        ' This label marks a non-Ok code from Offset. The two handlers below log
                        ' exceptions under err002 and err003.
                        SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaOffsetArc.err001")
                        Exit Try
                    End If
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    ' Exceptions thrown from Offset land here or in the next handler. Both
                    ' overwrite whatever code Offset had already written into Err.
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
                    SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: SolneviaOffsetArc.err002")
                Catch ex As System.Exception
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
                    SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaOffsetArc.err003")
                End Try
            Else
                Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.CreationFailure
                ' The label here begins with an underscore, _SolneviaOffsetArc.err004, while the
                ' other three labels of this function do not. An exact-match search must include
                ' the underscore.
                SolneviaMessage.ErrMessage("SolneviaLibrary: _SolneviaOffsetArc.err004")
            End If
            ' Commit runs after a successful offset, after an Offset failure and after a caught
            ' exception alike. Only Err and ret tell these outcomes apart.
            objArc.Commit()
        End Using
        Return ret
    End Function
    ''' <summary>
    ''' Two stages are chained here: first the block definition is imported from DwgFileName, then a
    ''' reference to it is placed at Position. If the import fails, no reference is built and Err
    ''' becomes Unknown. Err is not preset at entry; each branch below assigns it.
    ''' </summary>
    Public Function SolneviaInsertBlockReferenceFromDWG(ByVal DwgFileName As String, _
                                                    ByVal Position As Autodesk.AutoCAD.Geometry.Point3d, _
                                                    Optional ByVal IsPaperSpace As Boolean = False, _
                                                    Optional ByVal LayerName As String = "", _
                                                    Optional ByVal Scale As Double = 1.0, _
                                                    Optional ByVal Rotation As Double = 0.0, _
                                                    Optional ByRef Err As Integer = 1) _
                                                    As Autodesk.AutoCAD.DatabaseServices.ObjectId
        Dim cErr As Integer
        Dim objBlockRef As SolneviaBlockReference
        ' retblkRec holds the imported block table record id, which becomes the definition the new
        ' reference points to. ret holds the reference id that is returned on success.
        Dim ret, retblkRec As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ret = Nothing
        retblkRec = Nothing
        ' cErr is reset to 0 before the import writes into it. The same variable is reused
        ' afterwards for the layer call, so each test reads the code of the call just made.
        cErr = 0
        ' InsertBlockFromDWG runs outside any Try. An exception from it, or from the reference
        ' constructor below, reaches the caller uncaught.
        retblkRec = SolneviaBlockTableRecord.InsertBlockFromDWG(DwgFileName, IsPaperSpace, cErr)

        ' The reference is built only after a successful import. On any other code no reference
        ' wrapper is created, and nothing is committed.
        If cErr = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
            ' Unlike the other create functions, objBlockRef is not wrapped in Using. The Commit
            ' call below is the last use of it here on both inner branches.
            objBlockRef = New SolneviaBlockReference(Position, retblkRec, IsPaperSpace)
            ' If the reference constructor does not report Ok, the layer, scale and rotation steps
            ' are skipped and Err becomes CreationFailure, while Commit below still runs.
            If objBlockRef.ErrorCode = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                Try
                    ' Colour, linetype, linetype scale and lineweight are fixed values in this
                    ' call; only LayerName comes from the caller.
                    SolneviaTransactionManager.SetCurveProperty(objBlockRef.ObjectId, LayerName, Nothing, "", 1, Autodesk.AutoCAD.DatabaseServices.LineWeight.ByLayer, cErr)
                    If cErr = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                        Dim s As Autodesk.AutoCAD.Geometry.Scale3d
                        ' One Scale value is used for all three axes. For example, Scale 2 gives
                        ' Scale3d(2, 2, 2). Scale and Rotation are applied only after the layer
                        ' call succeeds, so a layer failure leaves them unset by this function.
                        s = New Autodesk.AutoCAD.Geometry.Scale3d(Scale, Scale, Scale)
                        ' ScaleFactors and Rotation are written through the wrapper after it has
                        ' been created; they are not passed to its constructor.
                        objBlockRef.ScaleFactors = s
                        ' Rotation is forwarded as given; no unit conversion happens in this
                        ' function.
                        objBlockRef.Rotation = Rotation
                        ' ret is assigned only after scale and rotation were written. An exception
                        ' from either write leaves ret at its default, with Err set by one of the
                        ' Catch blocks.
                        ret = objBlockRef.ObjectId
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
                    Else
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
                        ' A layer failure is reported as AcadException, and the helper's own code
                        ' in cErr is not passed to the caller.
                        SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaInsertBlockReferenceFromDWG.err001")
                        Exit Try
                    End If
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
                    SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: SolneviaInsertBlockReferenceFromDWG.err003")
                Catch ex As System.Exception
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
                    SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaInsertBlockReferenceFromDWG.err004")
                End Try
            Else
                ' CreationFailure here concerns the reference only; the block definition imported
                ' above stays in place.
                Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.CreationFailure
                SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaInsertBlockReferenceFromDWG.err005")
            End If
            ' Commit is reached after success, after a layer failure, after a caught exception and
            ' after a constructor failure. An exception from Commit itself is outside the Try and
            ' reaches the caller.
            objBlockRef.Commit()
        Else
            ' Any import failure code is collapsed to Unknown, so the caller cannot tell a missing
            ' file from another import error through Err.
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
            ' This branch never creates a reference wrapper, so nothing is committed on an import
            ' failure.
            SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaInsertBlockReferenceFromDWG.err011")
        End If
        ' The caller gets a non-default id only when the import, the creation, the layer step, the
        ' scale write and the rotation write all completed.
        Return ret
    End Function
    ''' <summary>
    ''' Imports only the block definition from DwgFileName and returns the block table record id,
    ''' not a reference. The import runs outside any Try, so its exceptions reach the caller.
    ''' </summary>
    Public Function SolneviaInsertBlockTableFromDWG(ByVal DwgFileName As String, _
                                           Optional ByVal IsPaperSpace As Boolean = False, _
                                           Optional ByRef Err As Integer = 1) _
                                           As Autodesk.AutoCAD.DatabaseServices.ObjectId
        Dim cErr As Integer
        Dim ret, retblkRec As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ret = Nothing
        retblkRec = Nothing
        cErr = 0
        ' The same import helper as in SolneviaInsertBlockReferenceFromDWG is used, and
        ' IsPaperSpace is forwarded to it here too.
        retblkRec = SolneviaBlockTableRecord.InsertBlockFromDWG(DwgFileName, IsPaperSpace, cErr)
        ' On Ok the id of the imported block table record is returned directly. No wrapper,
        ' transaction or Commit is involved in this function.
        If cErr = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
            ret = retblkRec
            ' cErr is Ok on this branch, so this is the same as setting Ok.
            Err = cErr
        Else
            ' Err is assigned on both branches, so on a normal return the caller's incoming value
            ' is always replaced.
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
            SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaInsertBlockTableFromDWG.err011")
        End If
        ' On failure this is the default ObjectId, with Err Unknown and an err011 entry in the
        ' log.
        Return ret
    End Function
    ''' <summary>
    ''' Any non-Ok code from the lookup collapses to Unknown, and Nothing is returned. There is no
    ''' Try, so exceptions from GetBlockReference reach the caller.
    ''' </summary>
    Public Function SolneviaGetBlockReference(ByVal ObjectID As Autodesk.AutoCAD.DatabaseServices.ObjectId, _
                                          Optional ByRef Err As Integer = 1) _
                                          As Autodesk.AutoCAD.DatabaseServices.BlockReference
        Dim b As Autodesk.AutoCAD.DatabaseServices.BlockReference
        Dim ret As Autodesk.AutoCAD.DatabaseServices.BlockReference
        ret = Nothing
        Dim nErr As Integer
        ' nErr is preset to Ok, so the branch below relies on GetBlockReference writing a non-Ok
        ' code when the lookup fails.
        nErr = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
        ' The lookup is a shared helper on the SolneviaBlockReference class. No wrapper instance
        ' is created or committed in this function.
        b = SolneviaBlockReference.GetBlockReference(ObjectID, nErr)
        If nErr = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
            ' The object b is handed back only on Ok. On failure it is discarded and the caller
            ' receives Nothing.
            ret = b
            Err = SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
        Else
            ' Err is assigned on both branches, so a normal return always replaces the caller's
            ' incoming value.
            Err = SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
            SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaGetBlockReference.err001")
        End If
        Return ret
    End Function

    ''' <summary>
    ''' The returned name is Nothing on failure. As with SolneviaGetBlockReference, any lookup code
    ''' other than Ok becomes Unknown, and exceptions are not caught.
    ''' </summary>
    Public Function SolneviaGetBlockReferenceName(ByVal ObjectID As Autodesk.AutoCAD.DatabaseServices.ObjectId, _
                                              Optional ByRef Err As Integer = 1) _
                                          As String
        Dim b As String
        Dim ret As String
        ret = Nothing
        Dim nErr As Integer
        ' As in SolneviaGetBlockReference, nErr is preset to Ok, and only the helper can change
        ' it.
        nErr = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
        b = SolneviaBlockReference.GetBlockReferenceName(ObjectID, nErr)
        If nErr = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
            ' On Ok the helper's string is returned as it is; it is not trimmed or checked here.
            ret = b
            Err = SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
        Else
            ' A failed name lookup logs err001 under this function's own name, so the log
            ' separates it from a failed object lookup.
            Err = SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
            SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaGetBlockReferenceName.err001")
        End If
        Return ret
    End Function
    ''' <summary>
    ''' Returns False both when the id is not a block reference and when the lookup fails, because
    ''' ret = Nothing is False for a Boolean. Only Err separates the two cases.
    ''' </summary>
    Public Function SolneviaIsBlockReference(ByVal ObjectID As Autodesk.AutoCAD.DatabaseServices.ObjectId, _
                                         Optional ByRef Err As Integer = 1) _
                                         As Boolean
        Dim b As Boolean
        Dim ret As Boolean
        ' ret is a Boolean, so assigning Nothing sets it to False. That False is what a failed
        ' lookup returns.
        ret = Nothing
        Dim nErr As Integer
        nErr = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
        ' The helper writes its status to nErr and returns its answer separately. The two are
        ' combined only in the branch below.
        b = SolneviaBlockReference.IsBlockReference(ObjectID, nErr)
        If nErr = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
            ' On Ok the Boolean answer is returned as the helper gave it, True or False.
            ret = b
            Err = SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
        Else
            Err = SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
            SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaIsBlockReference.err001")
        End If
        Return ret
    End Function
    ''' <summary>
    ''' As in SolneviaIsBlockReference, a False result is ambiguous without Err: False means either a
    ''' failed lookup or a reference that is not dynamic.
    ''' </summary>
    Public Function SolneviaIsDynamicBlockReference(ByVal ObjectID As Autodesk.AutoCAD.DatabaseServices.ObjectId, _
                                         Optional ByRef Err As Integer = 1) _
                                         As Boolean
        Dim b As Boolean
        Dim ret As Boolean
        ' Assigning Nothing to a Boolean gives False, and that value is the result on a failed
        ' lookup.
        ret = Nothing
        Dim nErr As Integer
        nErr = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
        ' Like IsBlockReference, this helper reports its status through nErr and its answer
        ' through the return value.
        b = SolneviaBlockReference.IsDynamicBlockReference(ObjectID, nErr)
        If nErr = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
            ret = b
            Err = SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
        Else
            Err = SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
            SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaIsDynamicBlockReference.err001")
        End If
        Return ret
    End Function
    ''' <summary>
    ''' The rotation is written only when IsBlockReference both succeeds and returns True. Either
    ''' condition failing gives Unknown. VB And evaluates both operands, which has no side effect
    ''' here because both are plain values.
    ''' </summary>
    Public Sub SolneviaSetBlockReferenceRotation(ByVal ObjectID As Autodesk.AutoCAD.DatabaseServices.ObjectId, _
                                            ByVal Angle As Double, _
                                            Optional ByRef Err As Integer = 1)
        Dim nErr As Integer
        ' nErr starts at Ok, so only IsBlockReference can make the guard below fail through its
        ' status.
        nErr = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
        Dim ret As Boolean
        ' ret holds the Boolean answer of the type check. This Sub returns nothing, and ret is
        ' used only in the guard.
        ret = SolneviaBlockReference.IsBlockReference(ObjectID, nErr)
        If nErr = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok And ret = True Then
            Dim br As BlockReference
            ' This sub opens its own transaction on the working database instead of going through
            ' a wrapper. Disposing a transaction that was not committed rolls its changes back, so
            ' the Commit inside the Using is what keeps the new rotation.
            Using Tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
                ' The CType to BlockReference relies on the guard above. An object of another type
                ' at this point would make the cast throw InvalidCastException, which nothing in
                ' this sub catches.
                br = CType(Tr.GetObject(ObjectID, OpenMode.ForWrite), BlockReference)
                ' Angle goes straight to BlockReference.Rotation, which is in radians. No conversion
                ' from degrees happens here.
                br.Rotation = Angle
                Tr.Commit()
            End Using
            ' Ok is set after End Using, so it is reached only when GetObject, the assignment and
            ' Commit all returned normally. An exception from any of them reaches the caller with
            ' Err unchanged.
            Err = SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
        Else
            Err = SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
            ' A failed type-check call and an id that is not a block reference both produce this
            ' same label and the same Unknown code.
            SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaSetBlockReferenceRotation.err001")
        End If
    End Sub
    ''' <summary>
    ''' Follows the same guard as the rotation setter. ScaleFactors is passed whole, so non-uniform
    ''' scales are allowed here, unlike SolneviaInsertBlockReferenceFromDWG, which always scales
    ''' uniformly.
    ''' </summary>
    Public Sub SolneviaSetBlockReferenceScaleFactors(ByVal ObjectID As Autodesk.AutoCAD.DatabaseServices.ObjectId, _
                                                 ByVal ScaleFactors As Autodesk.AutoCAD.Geometry.Scale3d, _
                                                Optional ByRef Err As Integer = 1)
        Dim nErr As Integer
        nErr = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
        Dim ret As Boolean
        ' The guard is the same as in the rotation setter: the status and the Boolean answer must
        ' both be good before the entity is opened.
        ret = SolneviaBlockReference.IsBlockReference(ObjectID, nErr)
        If nErr = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok And ret = True Then
            Dim br As BlockReference
            ' This sub also starts and commits its own transaction. Without Tr.Commit, the scale
            ' change would be rolled back when the Using disposes the transaction.
            Using Tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
                br = CType(Tr.GetObject(ObjectID, OpenMode.ForWrite), BlockReference)
                ' The Scale3d is assigned whole. For example, Scale3d(1, 2, 1) stretches only the
                ' Y axis of the reference.
                br.ScaleFactors = ScaleFactors
                Tr.Commit()
            End Using
            ' As in the rotation setter, Ok is written only after the transaction has ended
            ' normally.
            Err = SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
        Else
            Err = SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
            SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaSetBlockReferenceScaleFactors.err001")
        End If
    End Sub
    ''' <summary>
    ''' Follows the same guard as the rotation setter: the id must be confirmed as a block reference
    ''' before its Annotative property is written. Otherwise Err is Unknown and nothing is changed.
    ''' </summary>
    Public Sub SolneviaSetBlockReferenceAnnotativeStates(ByVal ObjectID As Autodesk.AutoCAD.DatabaseServices.ObjectId, _
                                                     ByVal States As Boolean, _
                                                     Optional ByRef Err As Integer = 1)
        Dim nErr As Integer
        nErr = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
        Dim ret As Boolean
        ' The same combined guard applies: both the status and the Boolean answer are needed
        ' before the reference is opened for write.
        ret = SolneviaBlockReference.IsBlockReference(ObjectID, nErr)
        If nErr = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok And ret = True Then
            Dim br As BlockReference
            ' Tr.Commit must run before the Using ends, or the Annotative change is discarded with
            ' the transaction.
            Using Tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
                br = CType(Tr.GetObject(ObjectID, OpenMode.ForWrite), BlockReference)
                ' The Boolean maps onto only two AnnotativeStates values, True and False, so
                ' NotApplicable cannot be set through this sub.
                If States Then
                    br.Annotative = AnnotativeStates.True
                Else
                    br.Annotative = AnnotativeStates.False
                End If
                Tr.Commit()
            End Using
            ' Ok follows only a normal end of the transaction. Exceptions from GetObject or Commit
            ' are not caught here.
            Err = SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
        Else
            Err = SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
            SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaSetBlockReferenceAnnotativeStates.err001")
        End If
    End Sub
    ''' <summary>
    ''' Creates a circle at Center with Radius and then applies the curve properties. It follows the
    ''' same pattern as SolneviaAddArc, including mapping any property failure to AcadException.
    ''' </summary>
    Public Function SolneviaAddCircle(ByVal Center As Autodesk.AutoCAD.Geometry.Point3d, _
                       ByVal Radius As Double, _
                          Optional ByVal LayerName As String = "", _
                          Optional ByVal Color As Autodesk.AutoCAD.Colors.Color = Nothing, _
                          Optional ByVal LineTypeName As String = "", _
                          Optional ByVal LinetypeScale As Double = 1, _
                          Optional ByVal LineWeight As Autodesk.AutoCAD.DatabaseServices.LineWeight = Autodesk.AutoCAD.DatabaseServices.LineWeight.ByLayer, _
                          Optional ByVal IsPaperSpace As Boolean = False, _
                          Optional ByRef Err As Integer = 1) _
                        As Autodesk.AutoCAD.DatabaseServices.ObjectId
        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
        ' objCircle creates the circle in its constructor. Its ErrorCode gates the property step,
        ' and its ObjectId becomes the result.
        Dim objCircle As SolneviaCircle
        Dim ret As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ' ret stays the default ObjectId on every path except the Ok branch of the property step.
        ret = Nothing
        Dim norm As Autodesk.AutoCAD.Geometry.Vector3d
        ' The normal is always +Z, so the circle lies in a plane parallel to the WCS XY plane.
        ' Center is not converted from a UCS.
        norm = New Vector3d(0, 0, 1)

        Dim cErr As Integer

        ' Radius is forwarded unchanged. Any check of its value is left to the wrapper, whose
        ' ErrorCode is read next.
        objCircle = New SolneviaCircle(Center, norm, Radius, IsPaperSpace)
        Using objCircle
            If objCircle.ErrorCode = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                Try
                    ' The property helper works on the id of the circle just created and applies
                    ' layer, colour, linetype, linetype scale and lineweight in one call.
                    SolneviaTransactionManager.SetCurveProperty(objCircle.ObjectId, LayerName, Color, LineTypeName, LinetypeScale, LineWeight, cErr)
                    If cErr = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                        ret = objCircle.ObjectId
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
                    Else
                        ' As in SolneviaAddArc, the helper's own code in cErr is replaced here by
                        ' AcadException.
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
                        SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddCircle.err001")
                        Exit Try
                    End If
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    ' The Autodesk handler comes before the generic one, so AutoCAD exceptions
                    ' from the property call are reported as AcadException.
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
                    SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: SolneviaAddCircle.err003")
                Catch ex As System.Exception
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
                    SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddCircle.err004")
                End Try
            Else
                ' Any non-Ok constructor code becomes CreationFailure; the wrapper's own code is
                ' not passed on.
                Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.CreationFailure
                SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddCircle.err005")
            End If
            ' Commit runs on every path inside the Using, whatever Err holds. The Using then
            ' disposes the wrapper.
            objCircle.Commit()
        End Using
        Return ret
    End Function
    '-------------------------------------------------------------------------------------------------------------------
    Public Function SolneviaOffsetCircle(ByVal BaseObjectID As Autodesk.AutoCAD.DatabaseServices.ObjectId, _
                                     ByVal OffsetDist As Double, _
                                     Optional ByRef Err As Integer = 1) _
                                     As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ' Offsets the circle BaseObjectID. Offset writes into Err directly, and a non-Ok result is
        ' reported as AcadException. The returned id is the wrapper's ObjectId after the offset.
        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
        Dim objCircle As SolneviaCircle
        Dim retID, ret As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ret = Nothing
        retID = Nothing
        ' The wrapper is opened on the existing circle. If it fails to open, Offset is skipped and
        ' the function reports CreationFailure.
        objCircle = New SolneviaCircle(BaseObjectID)
        Using objCircle
            If objCircle.ErrorCode = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                Try

                    ' BaseObjectID is passed to Offset as well as to the constructor, and Offset
                    ' writes its code straight into Err.
                    objCircle.Offset(BaseObjectID, OffsetDist, Err)
                    If Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                        ret = objCircle.ObjectId
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
                    Else
                        ' Whatever code Offset wrote is overwritten here, so the caller sees only
                        ' AcadException for a failed offset.
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
                        SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaOffsetCircle.err001")
                        Exit Try
                    End If
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
                    SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: SolneviaOffsetCircle.err002")
                Catch ex As System.Exception
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
                    SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaOffsetCircle.err003")
                End Try
            Else
                Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.CreationFailure
                ' This label begins with an underscore, like the matching labels of the arc and
                ' line offset functions and unlike those of the polyline offsets.
                SolneviaMessage.ErrMessage("SolneviaLibrary: _SolneviaOffsetCircle.err004")
            End If
            ' Commit runs whether the offset succeeded, failed or threw, and only Err and ret tell
            ' these cases apart.
            objCircle.Commit()
        End Using
        Return ret
    End Function
    ''' <summary>
    ''' Creates a rectangular column. Position, Width, Depth, Offset, the style table, Rotation and
    ''' IsWall are all forwarded unchanged to the wrapper. Only layer and colour are applied
    ''' afterwards; columns take no linetype or lineweight.
    ''' </summary>
    Public Function SolneviaAddRectangularColumn(ByVal Position As Autodesk.AutoCAD.Geometry.Point3d, _
                                                ByVal Width As Double, _
                                                ByVal Depth As Double, _
                                                ByVal Offset As Autodesk.AutoCAD.Geometry.Point2d, _
                                                ByVal ColumnStyleTable As IxveNia.SolneviaDatabasServicesNonGraphical.SolneviaColumnStyleTable, _
                                                Optional ByVal Rotation As Double = 0.0, _
                                                Optional ByVal IsWall As Boolean = False, _
                                                Optional ByVal LayerName As String = "", _
                                                Optional ByVal Color As Autodesk.AutoCAD.Colors.Color = Nothing, _
                                                Optional ByVal IsPaperSpace As Boolean = False, _
                                                Optional ByRef Err As Integer = 1) _
                                                As Autodesk.AutoCAD.DatabaseServices.ObjectId
        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
        ' The column wrapper creates the entity in its constructor. Its ErrorCode gates the
        ' property step that follows.
        Dim objRectangularColumn As SolneviaRectangularColumn
        Dim ret As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ret = Nothing
        Dim cErr As Integer

        ' All geometry and style arguments go to the constructor in one call. Rotation and IsWall
        ' are forwarded as given, and no UCS conversion or unit change happens here.
        objRectangularColumn = New SolneviaRectangularColumn(Position, _
                                                         Width, _
                                                         Depth, _
                                                         Offset, _
                                                         ColumnStyleTable, _
                                                         Rotation, _
                                                         IsWall, _
                                                         IsPaperSpace)
        Using objRectangularColumn
            If objRectangularColumn.ErrorCode = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                Try
                    ' SetPointProperty is used here instead of SetCurveProperty, so only LayerName
                    ' and Color reach the column after creation.
                    SolneviaTransactionManager.SetPointProperty(objRectangularColumn.ObjectId, _
                                                           LayerName, _
                                                           Color, _
                                                           cErr)
                    If cErr = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                        ' ret is published only when the layer and colour step returned Ok.
                        ret = objRectangularColumn.ObjectId
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
                    Else
                        ' Unlike arcs and circles, the helper's own code is passed through here,
                        ' so the caller sees why SetPointProperty failed.
                        Err = cErr
                        SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddRectangularColumn.err001")
                        Exit Try
                    End If
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
                    ' An AutoCAD exception during the property step replaces any code the helper
                    ' may already have written.
                    SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: SolneviaAddRectangularColumn.err002")
                Catch ex As System.Exception
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
                    SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddRectangularColumn.err003")
                End Try
            Else
                ' A constructor failure skips the property step; any non-Ok ErrorCode becomes
                ' CreationFailure.
                Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.CreationFailure
                SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddRectangularColumn.err004")
            End If
            ' Commit runs on all inner paths. An exception from Commit is not caught and reaches
            ' the caller.
            objRectangularColumn.Commit()
        End Using
        Return ret
    End Function

    ''' <summary>
    ''' Creates a circular column from Diameter. It otherwise matches SolneviaAddRectangularColumn,
    ''' including passing the helper's error code through unchanged.
    ''' </summary>
    Public Function SolneviaAddCircularColumn(ByVal Position As Autodesk.AutoCAD.Geometry.Point3d, _
                                          ByVal Diameter As Double, _
                                          ByVal Offset As Autodesk.AutoCAD.Geometry.Point2d, _
                                          ByVal ColumnStyleTable As IxveNia.SolneviaDatabasServicesNonGraphical.SolneviaColumnStyleTable, _
                                          Optional ByVal Rotation As Double = 0.0, _
                                          Optional ByVal IsWall As Boolean = False, _
                                          Optional ByVal LayerName As String = "", _
                                          Optional ByVal Color As Autodesk.AutoCAD.Colors.Color = Nothing, _
                                          Optional ByVal IsPaperSpace As Boolean = False, _
                                          Optional ByRef Err As Integer = 1) _
                                          As Autodesk.AutoCAD.DatabaseServices.ObjectId
        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
        Dim objCircularColumn As SolneviaCircularColumn
        Dim ret As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ret = Nothing
        Dim cErr As Integer

        ' Diameter replaces Width and Depth; the other arguments follow the same order as in
        ' SolneviaAddRectangularColumn.
        objCircularColumn = New SolneviaCircularColumn(Position, _
                                                   Diameter, _
                                                   Offset, _
                                                   ColumnStyleTable, _
                                                   Rotation, _
                                                   IsWall, _
                                                   IsPaperSpace)
        Using objCircularColumn
            If objCircularColumn.ErrorCode = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                Try
                    ' Only layer and colour are applied, through SetPointProperty, as for the
                    ' rectangular column.
                    SolneviaTransactionManager.SetPointProperty(objCircularColumn.ObjectId, _
                                                           LayerName, _
                                                           Color, _
                                                           cErr)
                    If cErr = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                        ret = objCircularColumn.ObjectId
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
                    Else
                        ' The helper's code goes to the caller unchanged, which differs from the
                        ' arc and circle functions.
                        Err = cErr
                        SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddCircularColumn.err001")
                        Exit Try
                    End If
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
                    SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: SolneviaAddCircularColumn.err002")
                Catch ex As System.Exception
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
                    SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddCircularColumn.err003")
                End Try
            Else
                ' Any non-Ok ErrorCode from the circular column wrapper is reported as
                ' CreationFailure.
                Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.CreationFailure
                SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddCircularColumn.err004")
            End If
            ' The wrapper is committed whatever Err holds, and the Using then disposes it.
            objCircularColumn.Commit()
        End Using
        Return ret
    End Function
    ''' <summary>
    ''' Creates a rotated dimension from two extension-line points and a dimension-line point. The
    ''' outer Try covers the UCS conversion and the constructor, which the inner Try does not reach.
    ''' </summary>
    Public Function SolneviaAddRotateDimension(ByVal XLine1Point As Autodesk.AutoCAD.Geometry.Point3d, _
                                           ByVal XLine2Point As Autodesk.AutoCAD.Geometry.Point3d, _
                                           ByVal DimLinePoint As Autodesk.AutoCAD.Geometry.Point3d, _
                                           Optional ByVal DimScale As Double = -1, _
                                           Optional ByVal DimStyle As String = "", _
                                           Optional ByVal DimensionText As String = "", _
                                           Optional ByVal Rotation As Double = 0.0, _
                                           Optional ByVal LayerName As String = "", _
                                           Optional ByVal Color As Autodesk.AutoCAD.Colors.Color = Nothing, _
                                           Optional ByVal LineTypeName As String = "", _
                                           Optional ByVal LinetypeScale As Double = 1, _
                                           Optional ByVal LineWeight As Autodesk.AutoCAD.DatabaseServices.LineWeight = Autodesk.AutoCAD.DatabaseServices.LineWeight.ByLayer, _
                                           Optional ByVal IsAnnotative As Autodesk.AutoCAD.DatabaseServices.AnnotativeStates = Autodesk.AutoCAD.DatabaseServices.AnnotativeStates.NotApplicable, _
                                           Optional ByVal IsOnUCS As Boolean = False, _
                                           Optional ByVal IsPaperSpace As Boolean = False, _
                                           Optional ByRef Err As Integer = 1) _
                                           As Autodesk.AutoCAD.DatabaseServices.ObjectId
        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
        Dim objRotateDimension As SolneviaRotateDimension
        Dim ret As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ' xpt1, xpt2 and dimpt hold the points actually handed to the constructor: the WCS
        ' conversions when IsOnUCS is set, otherwise the caller's values.
        Dim xpt1, xpt2, dimpt As Autodesk.AutoCAD.Geometry.Point3d
        ret = Nothing
        Dim cErr As Integer
        Try
            ' All three points are converted together. Converting only some of them would place
            ' the extension lines and the dimension line in different coordinate systems.
            If IsOnUCS Then
                xpt1 = SolneviaGeometory.UcsToWcs(XLine1Point)
                xpt2 = SolneviaGeometory.UcsToWcs(XLine2Point)
                dimpt = SolneviaGeometory.UcsToWcs(DimLinePoint)
            Else
                xpt1 = XLine1Point
                xpt2 = XLine2Point
                dimpt = DimLinePoint
            End If
            ' The constructor is inside the outer Try, so an exception thrown while the dimension
            ' is created is caught by the outer handlers rather than reaching the caller.
            objRotateDimension = New SolneviaRotateDimension(xpt1, xpt2, dimpt, IsPaperSpace)
            Using objRotateDimension
                ' A failed dimension constructor skips the property step and the rotation step and
                ' leads to CreationFailure.
                If objRotateDimension.ErrorCode = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                    Try
                        ' One call applies layer, colour, linetype, linetype scale, lineweight,
                        ' DimScale, DimStyle, the text override and the annotative state. The
                        ' defaults (DimScale −1 and empty strings) are forwarded as they are.
                        SolneviaTransactionManager.SetDimensionProperty(objRotateDimension.ObjectId, _
                                                                   LayerName, _
                                                                   Color, _
                                                                   LineTypeName, _
                                                                   LinetypeScale, _
                                                                   LineWeight, _
                                                                   DimScale, _
                                                                   DimStyle, _
                                                                   DimensionText, _
                                                                   IsAnnotative, _
                                                                   cErr)
                        If cErr = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                            ' ret is set before the Rotation write that follows, which is why an
                            ' exception there can leave a non-default id.
                            ret = objRotateDimension.ObjectId
                            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
                        Else
                            ' The helper's code is passed through unchanged, not mapped to
                            ' AcadException.
                            Err = cErr
                            SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddRotateDimension.err001 (SetDimensionProperty failure)")
                            Exit Try
                        End If
                        ' Rotation is written only after SetDimensionProperty succeeded, because
                        ' the Exit Try above skips it. ret already holds the id at this point. If
                        ' this assignment throws, the caller gets a non-empty ObjectId together
                        ' with Err = AcadException, so Err must be checked, not the returned id.
                        objRotateDimension.Rotation = Rotation
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        ' These inner handlers catch exceptions from SetDimensionProperty and from
                        ' the Rotation assignment. Commit lies outside this inner Try but inside
                        ' the outer one.
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
                        SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: SolneviaAddRotateDimension.err003")
                    Catch ex As System.Exception
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
                        SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddRotateDimension.err004")
                    End Try
                Else
                    ' The creation-failure label here is err005, and the outer AutoCAD handler
                    ' below logs err005 as well.
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.CreationFailure
                    SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddRotateDimension.err005")
                End If
                ' Commit sits inside the outer Try here, so an exception from Commit is caught and
                ' reported below. In SolneviaAddArc and the other create functions without an outer
                ' Try, the same exception reaches the caller.
                objRotateDimension.Commit()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' This outer handler logs the same err005 label as the creation-failure branch.
                ' The two can be told apart because this one passes the exception object to
                ' ErrMessage.
                Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
                SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: SolneviaAddRotateDimension.err005")
        Catch ex As System.Exception
                Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
                SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddRotateDimension.err006")
        End Try
        ' When Err is Ok, ret is the dimension id. In other cases ret is either the default id or,
        ' after a failed Rotation write, the created dimension's id.
        Return ret
    End Function
    ''' <summary>
    ''' Creates a diametric dimension from two points on opposite ends of the chord. It has the same
    ''' two-level Try layout as SolneviaAddRotateDimension, so conversion and constructor exceptions
    ''' are caught by the outer handlers.
    ''' </summary>
    Public Function SolneviaAddDiametricDimension(ByVal ChordPoint As Autodesk.AutoCAD.Geometry.Point3d, _
                                               ByVal FarChordPoint As Autodesk.AutoCAD.Geometry.Point3d, _
                                               Optional ByVal DimScale As Double = -1, _
                                               Optional ByVal DimStyle As String = "", _
                                               Optional ByVal DimensionText As String = "", _
                                               Optional ByVal LeaderLength As Double = 0.0, _
                                               Optional ByVal LayerName As String = "", _
                                               Optional ByVal Color As Autodesk.AutoCAD.Colors.Color = Nothing, _
                                               Optional ByVal LineTypeName As String = "", _
                                               Optional ByVal LinetypeScale As Double = 1, _
                                               Optional ByVal LineWeight As Autodesk.AutoCAD.DatabaseServices.LineWeight = Autodesk.AutoCAD.DatabaseServices.LineWeight.ByLayer, _
                                               Optional ByVal IsAnnotative As Autodesk.AutoCAD.DatabaseServices.AnnotativeStates = Autodesk.AutoCAD.DatabaseServices.AnnotativeStates.NotApplicable, _
                                               Optional ByVal IsOnUCS As Boolean = False, _
                                               Optional ByVal IsPaperSpace As Boolean = False, _
                                               Optional ByRef Err As Integer = 1) _
                                               As Autodesk.AutoCAD.DatabaseServices.ObjectId
        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
        Dim objDiametricDimension As SolneviaDiametricDimension
        Dim ret As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ' xpt1 and xpt2 hold the chord points the constructor receives, converted only when
        ' IsOnUCS is set.
        Dim xpt1, xpt2 As Autodesk.AutoCAD.Geometry.Point3d
        ret = Nothing
        Dim cErr As Integer
        Try
            ' Both chord points are converted together for the same reason as in the rotated
            ' dimension.
            If IsOnUCS Then
                xpt1 = SolneviaGeometory.UcsToWcs(ChordPoint)
                xpt2 = SolneviaGeometory.UcsToWcs(FarChordPoint)
            Else
                xpt1 = ChordPoint
                xpt2 = FarChordPoint
            End If
            ' The constructor runs inside the outer Try, so its exceptions are caught by the outer
            ' handlers below.
            objDiametricDimension = New SolneviaDiametricDimension(xpt1, xpt2, _
                                                               IsPaperSpace)
            Using objDiametricDimension
                ' If the wrapper does not report Ok, both SetDimensionProperty and the
                ' LeaderLength write are skipped.
                If objDiametricDimension.ErrorCode = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                    Try
                        SolneviaTransactionManager.SetDimensionProperty(objDiametricDimension.ObjectId, _
                                                                  LayerName, _
                                                                  Color, _
                                                                  LineTypeName, _
                                                                  LinetypeScale, _
                                                                  LineWeight, _
                                                                  DimScale, _
                                                                  DimStyle, _
                                                                  DimensionText, _
                                                                  IsAnnotative, _
                                                                  cErr)
                        If cErr = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                            ' ret is set before the LeaderLength write, so an exception from that
                            ' write leaves this id in ret.
                            ret = objDiametricDimension.ObjectId
                            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
                        Else
                            ' The helper's own code is passed through, as in the rotated
                            ' dimension.
                            Err = cErr
                            SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddDiametricDimension.err001")
                            Exit Try
                        End If
                        ' LeaderLength is always written, including the default 0. This differs
                        ' from ArrowSize in the leader functions, which is skipped when it is not
                        ' positive. ret is already set here, so an exception leaves an id with a
                        ' failing Err.
                        objDiametricDimension.LeaderLength = LeaderLength
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        ' These inner handlers cover SetDimensionProperty and the LeaderLength
                        ' write, but not Commit.
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
                        SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: SolneviaAddDiametricDimension.err002")
                    Catch ex As System.Exception
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
                        SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddDiametricDimension.err003")
                    End Try
                Else
                    ' Any non-Ok constructor code becomes CreationFailure, logged as err004.
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.CreationFailure
                    SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddDiametricDimension.err004")
                End If
                objDiametricDimension.Commit()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' Here the outer AutoCAD handler logs err005 and the inner creation failure logs
            ' err004, so unlike in the rotated dimension each label names one step.
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
            SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: SolneviaAddDiametricDimension.err005")
        Catch ex As System.Exception
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
            SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddDiametricDimension.err006")
        End Try
        ' As in the rotated dimension, Err decides whether ret can be used.
        Return ret
    End Function
    ''' <summary>
    ''' Err is neither preset nor caught here. It holds whatever SetDimensionText writes, and any
    ''' exception from it reaches the caller.
    ''' </summary>
    Public Sub SolneviaSetDimensionText(ByVal ID As Autodesk.AutoCAD.DatabaseServices.ObjectId, _
                                    ByVal DimensionText As String, _
                                    Optional ByRef Err As Integer = 1)
        ' The shared helper on SolneviaRotateDimension receives the id whatever kind of dimension
        ' it names. What it accepts is decided inside that helper.
        SolneviaRotateDimension.SetDimensionText(ID, DimensionText, Err)
    End Sub
    ''' <summary>
    ''' Adds an entity the caller has already built. Err is written by AddEntity on a normal return
    ''' and is overwritten only when an exception escapes the helper; ret stays Nothing in that
    ''' case.
    ''' </summary>
    Public Function SolneviaAddEntity(ByVal Ent As Autodesk.AutoCAD.DatabaseServices.Entity, _
                                  Optional ByVal IsPaperSpace As Boolean = False, _
                                  Optional ByRef Err As Integer = 1) _
                                  As Autodesk.AutoCAD.DatabaseServices.ObjectId

        Dim ret As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ret = Nothing
        Try
            ' Ent is passed to the helper as given, IsPaperSpace is forwarded for the target
            ' space, and the helper writes its status into Err.
            ret = SolneviaTransactionManager.AddEntity(Ent, IsPaperSpace, Err)

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' The exception is logged before Err is set; the order has no effect on the outcome,
            ' since both steps always run.
            SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: SolneviaAddEntity.err001")
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddEntity.err002")
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
        End Try
        ' On a normal return the id comes straight from the helper, so its meaning on failure is
        ' whatever AddEntity returned.
        Return ret
    End Function
    ''' <summary>
    ''' Adds the whole list in one helper call. On an exception the caller gets Nothing rather than
    ''' a partial list, with Err set to AcadException or UnhandledException.
    ''' </summary>
    Public Function SolneviaAddEntities(ByVal Entities As System.Collections.Generic.List(Of Autodesk.AutoCAD.DatabaseServices.Entity), _
                                      Optional ByVal IsPaperSpace As Boolean = False, _
                                      Optional ByRef Err As Integer = 1) _
                                      As System.Collections.Generic.List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId)

        Dim ret As System.Collections.Generic.List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId)
        ret = Nothing
        Try
            ' The whole list goes to AddEntities at once, and the returned list of ids comes
            ' straight from the helper.
            ret = SolneviaTransactionManager.AddEntities(Entities, IsPaperSpace, Err)

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: SolneviaAddEntities.err001")
            ' After an exception, ret is still Nothing because the assignment above never
            ' completed.
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddEntities.err002")
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Err comes from GetEntity on a normal return. The returned entity is Nothing only when an
    ''' exception was caught here or the helper itself returned Nothing.
    ''' </summary>
    Public Function SolneviaGetEntity(ByVal Id As Autodesk.AutoCAD.DatabaseServices.ObjectId, _
                                  Optional ByRef Err As Integer = 1) _
                                     As Autodesk.AutoCAD.DatabaseServices.Entity

        Dim ret As Autodesk.AutoCAD.DatabaseServices.Entity
        ret = Nothing
        Try
            ' Err is forwarded ByRef to the helper, so a normal return leaves exactly the helper's
            ' code in it.
            ret = SolneviaTransactionManager.GetEntity(Id, Err)

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: SolneviaGetEntity.err001")
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaGetEntity.err002")
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Err comes from GetEntityProperty unless an exception is caught, in which case ret keeps the
    ''' value assigned above.
    ''' </summary>
    Public Function SolneviaGetEntityProperty(ByVal Id As Autodesk.AutoCAD.DatabaseServices.ObjectId, _
                         Optional ByRef Err As Integer = 1) _
                            As IxveNia.SolneviaRuntime.SolneviaDefine.EntityProperty

        Dim ret As IxveNia.SolneviaRuntime.SolneviaDefine.EntityProperty
        ret = Nothing
        Try
            ' The helper's result is passed back unchanged; none of its fields is read here.
            ret = SolneviaTransactionManager.GetEntityProperty(Id, Err)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
            SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: SolneviaGetEntityProperty.err002")
        Catch ex As System.Exception
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
            SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaGetEntityProperty.err003")
        End Try
        Return ret
    End Function
    '------------------------------------------------------------------------------
    'SolneviaHatch 2010-1029
    '-------------------------------------------------------------------------------
    Public Function SolneviaAddHatch(ByVal Point2ds As Autodesk.AutoCAD.Geometry.Point2dCollection, _
                              ByVal PatternName As String, _
                              ByVal PatternScale As Double, _
                              ByVal PatternAngle As Double, _
                              ByVal IsAssociative As Boolean, _
                              Optional ByVal LayerName As String = "", _
                              Optional ByVal Color As Autodesk.AutoCAD.Colors.Color = Nothing, _
                              Optional ByVal LineTypeName As String = "", _
                              Optional ByVal LinetypeScale As Double = 1, _
                              Optional ByVal LineWeight As Autodesk.AutoCAD.DatabaseServices.LineWeight = Autodesk.AutoCAD.DatabaseServices.LineWeight.ByLayer, _
                              Optional ByVal IsPaperSpace As Boolean = False, _
                              Optional ByVal Elevation As Double = 0.0, _
                              Optional ByRef Err As Integer = 1) As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ' Builds a hatch whose boundary is Point2ds at Elevation, using the given pattern name,
        ' scale and angle. SetHatchProperty receives the wrapper itself, not its ObjectId, unlike
        ' the curve functions. A property failure is reported as AcadException.
        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
        Dim objHatch As SolneviaHatch
        Dim ret As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ret = Nothing
        Dim cErr As Integer
        ' The constructor receives the boundary points, the pattern values, IsAssociative, the
        ' target space and Elevation in one call. Pattern scale and angle are forwarded unchanged.
        objHatch = New SolneviaHatch(Point2ds, PatternName, PatternScale, PatternAngle, IsAssociative, IsPaperSpace, Elevation)
        Using objHatch
            ' If the hatch wrapper does not report Ok, no property is applied and the function
            ' reports CreationFailure.
            If objHatch.ErrorCode = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                Try
                    SolneviaTransactionManager.SetHatchProperty(objHatch, _
                                                                 LayerName, _
                                                                 Color, _
                                                                 LineTypeName, _
                                                                 LinetypeScale, _
                                                                 LineWeight, _
                                                                 cErr)
                    If cErr = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                        ' The hatch id is read from the wrapper only after SetHatchProperty
                        ' returned Ok.
                        ret = objHatch.ObjectId
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
                    Else
                        ' The helper's code in cErr is replaced by AcadException here. The log
                        ' labels in this function begin with AddHatch, without the Solnevia
                        ' prefix.
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
                        SolneviaMessage.ErrMessage("SolneviaLibrary: AddHatch.err001")
                        Exit Try
                    End If
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
                    SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: AddHatch.err002")
                Catch ex As System.Exception
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
                    SolneviaMessage.ErrMessage("SolneviaLibrary: AddHatch.err003")
                End Try
            Else
                ' CreationFailure covers any non-Ok ErrorCode from the hatch wrapper.
                Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.CreationFailure
                SolneviaMessage.ErrMessage("SolneviaLibrary: AddHatch.err004")
            End If
            ' Commit runs on every inner path, and an exception from it reaches the caller.
            objHatch.Commit()
        End Using
        Return ret
    End Function

    '---------------------------------------------------------------------------
    Public Function SolneviaAddLeader(ByVal StartPoint As Autodesk.AutoCAD.Geometry.Point3d, _
                           ByVal EndPoint As Autodesk.AutoCAD.Geometry.Point3d, _
                           ByVal TextPosition As Autodesk.AutoCAD.Geometry.Point3d, _
                           ByVal LeaderText As String, _
                           Optional ByVal DimStyle As String = "", _
                           Optional ByVal Rotation As Double = 0.0, _
                           Optional ByVal LayerName As String = "", _
                           Optional ByVal Color As Autodesk.AutoCAD.Colors.Color = Nothing, _
                           Optional ByVal LineTypeName As String = "", _
                           Optional ByVal LinetypeScale As Double = 1, _
                           Optional ByVal LineWeight As Autodesk.AutoCAD.DatabaseServices.LineWeight = Autodesk.AutoCAD.DatabaseServices.LineWeight.ByLayer, _
                           Optional ByVal IsAnnotative As Autodesk.AutoCAD.DatabaseServices.AnnotativeStates = Autodesk.AutoCAD.DatabaseServices.AnnotativeStates.NotApplicable, _
                           Optional ByVal IsPaperSpace As Boolean = False, _
                            Optional ByVal IsOnUCS As Boolean = False, _
                           Optional ByVal ArrowSize As Double = 0.0, _
                           Optional ByRef Err As Integer = 1) _
                           As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ' Creates a classic leader from StartPoint to EndPoint with text at TextPosition. The text
        ' attachment side is chosen from the direction from EndPoint to TextPosition. The outer
        ' Try catches failures in the angle step, the UCS conversion and the constructor.
        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
        Dim objLeader As SolneviaLeader
        Dim ret As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ret = Nothing
        Dim cErr As Integer
        Try
            Dim v2d As Autodesk.AutoCAD.Geometry.Vector2d
            ' The side test uses only X and Y of TextPosition − EndPoint, so Z differences are
            ' ignored. It runs before the UCS conversion below. With IsOnUCS set, the attachment
            ' side follows the caller's UCS coordinates, not the converted WCS points.
            v2d = New Autodesk.AutoCAD.Geometry.Vector2d(TextPosition.X - EndPoint.X, _
                                                         TextPosition.Y - EndPoint.Y)
            ' dAngle is the direction from EndPoint to TextPosition, and it is the only input to
            ' the attachment choice below.
            Dim dAngle As Double
            With v2d
                dAngle = .Angle
            End With
            Dim Attach As AttachmentPoint
            ' MiddleLeft is the default; only the range test below can change it.
            Attach = AttachmentPoint.MiddleLeft
            ' Vector2d.Angle is measured counterclockwise from the +X axis and lies in the range 0
            ' to 2π. Text that lies strictly between a quarter turn (about 1.5708) and about
            ' 4.7124 radians from EndPoint is to the left of the leader end. It is anchored at
            ' MiddleRight so that it runs away from the line. Example: EndPoint (5,10) and
            ' TextPosition (0,10) give (−5,0), angle π ≈ 3.1416, so MiddleRight. TextPosition
            ' (10,10) gives angle 0 and keeps MiddleLeft. Both bounds are strict, so text exactly
            ' straight above EndPoint (angle π/2) keeps MiddleLeft.
            If Math.PI / 2 < dAngle And dAngle < 4.71238898038469 Then
                ' Example: EndPoint (0,0) and TextPosition (−1,−5) give an angle of about 4.515,
                ' inside the range, so MiddleRight. TextPosition (1,−5) gives about 4.910, outside
                ' it, so the text keeps MiddleLeft.
                Attach = AttachmentPoint.MiddleRight
            End If
            Dim uTextPos, uEndPoint, uStartPoint As Autodesk.AutoCAD.Geometry.Point3d
            ' All three points are converted together, and the converted text position is also the
            ' one handed to SetLeaderProperty below.
            If IsOnUCS Then
                uStartPoint = SolneviaGeometory.UcsToWcs(StartPoint)
                uEndPoint = SolneviaGeometory.UcsToWcs(EndPoint)
                uTextPos = SolneviaGeometory.UcsToWcs(TextPosition)
            Else
                uStartPoint = StartPoint
                uEndPoint = EndPoint
                uTextPos = TextPosition
            End If

            ' The leader is built from the converted points. The attachment chosen above is given
            ' to SetLeaderProperty, not to the constructor.
            objLeader = New SolneviaLeader(uStartPoint, uEndPoint, uTextPos, IsPaperSpace)
            Using objLeader
                If objLeader.ErrorCode = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                    Try
                        ' SetLeaderProperty receives the converted text position again, together
                        ' with Attach, DimStyle, Rotation, LeaderText and IsAnnotative.
                        ' IsPaperSpace goes to it as well as to the constructor.
                        SolneviaTransactionManager.SetLeaderProperty(objLeader.ObjectId, _
                                                                 uTextPos, _
                                                                 Attach, _
                                                                 LayerName, _
                                                                 Color, _
                                                                 LineTypeName, _
                                                                 LinetypeScale, _
                                                                 LineWeight, _
                                                                 DimStyle, _
                                                                 Rotation, _
                                                                 LeaderText, _
                                                                 IsAnnotative, _
                                                                 IsPaperSpace, _
                                                                 cErr)
                        If cErr = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                            ' ret is set here, before the Dimasz and Dimtad writes that follow in
                            ' the same Try.
                            ret = objLeader.ObjectId
                            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
                        Else
                            ' The helper's own code reaches the caller unchanged, as in the
                            ' dimension functions.
                            Err = cErr
                            ' The log label names SetDimensionProperty, but the failing call is
                            ' SetLeaderProperty. Search logs for this label when tracing leader
                            ' failures.
                            SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddLeader.err001 (SetDimensionProperty failure)")
                            Exit Try
                        End If
                        ' Only a positive ArrowSize is written. The default 0, or any negative
                        ' value, leaves Dimasz as SetLeaderProperty and the style set it. An
                        ' exception here comes after ret was set, so Err must be checked.
                        If ArrowSize > 0 Then
                            objLeader.Dimasz = ArrowSize
                        End If

                        ' Dimtad is forced to False on every leader that got past
                        ' SetLeaderProperty. It is the last write in this function, so it wins
                        ' over whatever the dimension style applied. It is skipped, like
                        ' ArrowSize, when the property step fails.
                        objLeader.Dimtad = False

                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        ' These inner handlers catch exceptions from SetLeaderProperty and from
                        ' the Dimasz and Dimtad writes; Commit is handled by the outer Try.
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
                        SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: SolneviaAddLeader.err003")
                    Catch ex As System.Exception
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
                        SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddLeader.err004")
                    End Try
                Else
                    ' A failed leader constructor skips the property, arrow-size and Dimtad steps.
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.CreationFailure
                    SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddLeader.err005")
                End If
                ' As in the dimension functions, Commit is inside the outer Try, so its exceptions
                ' are caught below.
                objLeader.Commit()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' This outer handler uses label err005, the same as the creation-failure branch above;
            ' only this one carries the exception object.
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
            SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: SolneviaAddLeader.err005")
        Catch ex As System.Exception
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
            SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddLeader.err006")
        End Try
        ' As in the dimension functions, only Err tells a complete leader from one whose later
        ' writes threw.
        Return ret
    End Function
    '-------------------------------------------------------------------------------------------------------
    Public Function SolneviaAddMLeader(ByVal StartPoint As Autodesk.AutoCAD.Geometry.Point3d, _
                                   ByVal EndPoint As Autodesk.AutoCAD.Geometry.Point3d, _
                                   ByVal TextPosition As Autodesk.AutoCAD.Geometry.Point3d, _
                                   ByVal Contents As String, _
                                   Optional ByVal DimStyle As String = "", _
                                   Optional ByVal Rotation As Double = 0.0, _
                                   Optional ByVal LayerName As String = "", _
                                   Optional ByVal Color As Autodesk.AutoCAD.Colors.Color = Nothing, _
                                   Optional ByVal LineTypeName As String = "", _
                                   Optional ByVal LinetypeScale As Double = 1, _
                                   Optional ByVal LineWeight As Autodesk.AutoCAD.DatabaseServices.LineWeight = Autodesk.AutoCAD.DatabaseServices.LineWeight.ByLayer, _
                                   Optional ByVal IsAnnotative As Autodesk.AutoCAD.DatabaseServices.AnnotativeStates = Autodesk.AutoCAD.DatabaseServices.AnnotativeStates.NotApplicable, _
                                   Optional ByVal IsPaperSpace As Boolean = False, _
                                   Optional ByVal ArrowSize As Double = 0.0, _
                                   Optional ByRef Err As Integer = 1) _
                                  As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ' Creates a multileader using the current MLeader style. It has two independent stages:
        ' the style lookup, then the leader itself. The final Err reflects the second stage
        ' whenever that stage runs to an assignment.
        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
        Dim objMLeader As SolneviaMLeader
        Dim ret As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ret = Nothing
        Dim cErr As Integer
        ' Style carries the result of the first stage into the second. It stays Nothing if the
        ' first stage failed or threw.
        Dim Style As Autodesk.AutoCAD.DatabaseServices.MLeaderStyle
        Style = Nothing
        ' The first stage reads the current MLeader style. A failure here is logged and written to
        ' Err, but Exit Try only leaves this first Try. The second Try below still runs with Style
        ' left as Nothing, and Err is overwritten there by the outcome of the leader itself.
        Try
            ' The style wrapper is created inside the first Try, so an exception from its
            ' constructor is handled by that stage's Catch blocks and does not stop the second
            ' stage.
            Dim mlstyle As New IxveNia.SolneviaDatabasServicesNonGraphical.SolneviaMLeaderStyle
            Using mlstyle
                Dim ids As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
                ids = mlstyle.GetMLeaderStyleTable()

                ' cErr receives the style lookup's code here and is reused later for
                ' SetMLeaderProperty.
                Style = mlstyle.GetCurrentMLeaderStyle(cErr)
                ' Commit runs before cErr is checked, so the style wrapper is committed whether or
                ' not GetCurrentMLeaderStyle succeeded.
                mlstyle.Commit()

                If cErr = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                    ' This Ok is provisional: once the second stage reaches any of its Err
                    ' assignments, it overwrites this value.
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
                Else
                    ' On a style failure its own code is kept in Err only until the second stage
                    ' replaces it.
                    Err = cErr
                    SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddMLeader.err001 (GetCurrentMLeaderStyle failure)")
                    Exit Try
                End If
            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' An exception in the first stage is reported here, and control then falls through to
            ' the second Try.
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
            ' The label err001 appears three times in this function: for the style failure, for
            ' this exception and for the property failure. Only the first and last carry a text
            ' suffix.
            SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: SolneviaAddMLeader.err001")
        Catch ex As System.Exception
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
            SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddMLeader.err002")
        End Try
        ' The second stage always runs, whatever the first stage reported.
        Try
            Dim v2d As Autodesk.AutoCAD.Geometry.Vector2d
            ' The side test uses only X and Y and runs on the points as given, since this function
            ' has no UCS conversion.
            v2d = New Autodesk.AutoCAD.Geometry.Vector2d(TextPosition.X - EndPoint.X, _
                                                         TextPosition.Y - EndPoint.Y)
            Dim dAngle As Double
            With v2d
                dAngle = .Angle

            End With
            Dim Attach As AttachmentPoint
            Attach = AttachmentPoint.MiddleLeft
            ' This is the same attachment rule as in SolneviaAddLeader. Text strictly between about
            ' 1.5708 and about 4.7124 radians from EndPoint is anchored MiddleRight; any other
            ' direction keeps MiddleLeft. Example: EndPoint (0,0) and TextPosition (−3,−1) give an
            ' angle of about 3.46, so MiddleRight.
            If Math.PI / 2 < dAngle And dAngle < 4.71238898038469 Then
                Attach = AttachmentPoint.MiddleRight
            End If
            ' The points and TextPosition are used exactly as given. This function has no UCS
            ' option.
            objMLeader = New SolneviaMLeader(StartPoint, EndPoint, TextPosition, Contents, IsPaperSpace)
            ' The Using disposes the multileader wrapper after Commit, whatever the outcome
            ' inside.
            Using objMLeader
                If objMLeader.ErrorCode = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                    Try
                        ' The Style obtained in the first stage is passed here and may be Nothing
                        ' if that stage failed.
                        SolneviaTransactionManager.SetMLeaderProperty(objMLeader.ObjectId, _
                                                                 TextPosition, _
                                                                 Attach, _
                                                                 LayerName, _
                                                                 Color, _
                                                                 LineTypeName, _
                                                                 LinetypeScale, _
                                                                 LineWeight, _
                                                                 Style, _
                                                                 Rotation, _
                                                                 Contents, _
                                                                 IsAnnotative, _
                                                                 IsPaperSpace, _
                                                                 cErr)
                        ' ret is set before the ArrowSize write, so an exception there leaves the
                        ' multileader id in ret.
                        If cErr = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                            ret = objMLeader.ObjectId
                            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
                        Else
                            Err = cErr
                            ' The suffix names SetDimensionProperty, but the failing call is
                            ' SetMLeaderProperty, as with the matching label in SolneviaAddLeader.
                            SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddMLeader.err001 (SetDimensionProperty failure)")
                            Exit Try
                        End If
                        ' ret has already been set at this point, so an exception from the
                        ' ArrowSize write returns the multileader id together with a failing Err.
                        If ArrowSize > 0 Then
                            ' Only a positive ArrowSize is written. The default 0 keeps the size
                            ' set through the style.
                            objMLeader.ArrowSize = ArrowSize
                        End If

                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        ' These handlers cover SetMLeaderProperty and the ArrowSize write. Their
                        ' codes replace anything the style stage left in Err.
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
                        SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: SolneviaAddMLeader.err003")
                    Catch ex As System.Exception
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
                        SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddMLeader.err004")
                    End Try
                Else
                    ' CreationFailure from the multileader constructor replaces any code the style
                    ' stage left in Err.
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.CreationFailure
                    SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddMLeader.err005")
                End If
                ' Commit sits inside the second stage's outer Try, so its exceptions are caught
                ' below.
                objMLeader.Commit()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' err005 is shared here with the creation-failure label of this function; only this
            ' entry includes the exception object.
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
            SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: SolneviaAddMLeader.err005")
        Catch ex As System.Exception
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
            SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddMLeader.err006")
        End Try
        ' A good result needs only the second stage. A failed style lookup followed by a
        ' successful multileader still returns the id with Err Ok.
        Return ret
    End Function
    ''' <summary>
    ''' Creates a line between the two points as given, with no UCS conversion. Unlike arcs and
    ''' circles, a property failure passes the helper's code through.
    ''' </summary>
    Public Function SolneviaAddLine(ByVal StartPoint As Autodesk.AutoCAD.Geometry.Point3d, _
                              ByVal EndPoint As Autodesk.AutoCAD.Geometry.Point3d, _
                              Optional ByVal LayerName As String = "", _
                              Optional ByVal Color As Autodesk.AutoCAD.Colors.Color = Nothing, _
                              Optional ByVal LineTypeName As String = "", _
                              Optional ByVal LinetypeScale As Double = 1, _
                              Optional ByVal LineWeight As Autodesk.AutoCAD.DatabaseServices.LineWeight = Autodesk.AutoCAD.DatabaseServices.LineWeight.ByLayer, _
                              Optional ByVal IsPaperSpace As Boolean = False, _
                              Optional ByRef Err As Integer = 1) _
                                   As Autodesk.AutoCAD.DatabaseServices.ObjectId
        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
        Dim objLine As SolneviaLine
        Dim ret As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ret = Nothing

        Dim cErr As Integer
        ' The line runs from StartPoint to EndPoint exactly as given. The wrapper also receives
        ' IsPaperSpace and nothing else.
        objLine = New SolneviaLine(StartPoint, EndPoint, IsPaperSpace)
        Using objLine
            If objLine.ErrorCode = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                Try
                    ' The same curve-property helper as for arcs and circles applies layer,
                    ' colour, linetype, scale and lineweight.
                    SolneviaTransactionManager.SetCurveProperty(objLine.ObjectId, LayerName, Color, LineTypeName, LinetypeScale, LineWeight, cErr)
                    If cErr = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                        ret = objLine.ObjectId
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
                    Else
                        ' Here cErr goes to the caller unchanged, so a line's property failure
                        ' keeps the helper's own code.
                        Err = cErr
                        SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddLine.err001")
                        Exit Try
                    End If
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
                    SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: SolneviaAddLine.err002")
                Catch ex As System.Exception
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
                    SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddLine.err003")
                End Try
            Else
                ' Any non-Ok constructor code becomes CreationFailure, and no property is applied.
                Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.CreationFailure
                SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddLine.err004")
            End If
            ' Commit runs on every inner path. An exception from it is not caught here.
            objLine.Commit()
        End Using
        Return ret
    End Function
    ''' <summary>
    ''' Offsets the line BaseObjectID. Offset's own code is replaced by AcadException on failure.
    ''' The returned id is the wrapper's ObjectId after Offset.
    ''' </summary>
    Public Function SolneviaOffsetLine(ByVal BaseObjectID As Autodesk.AutoCAD.DatabaseServices.ObjectId, _
                                   ByVal OffsetDist As Double, _
                                   Optional ByRef Err As Integer = 1) _
                                     As Autodesk.AutoCAD.DatabaseServices.ObjectId
        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
        Dim objLine As SolneviaLine
        Dim retID, ret As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ret = Nothing
        retID = Nothing
        ' The wrapper is opened on the existing line. If that fails, Offset is not attempted.
        objLine = New SolneviaLine(BaseObjectID)
        Using objLine
            If objLine.ErrorCode = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                Try
                    ' Offset writes its code straight into Err; the test below reads it at once.
                    objLine.Offset(BaseObjectID, OffsetDist, Err)
                    If Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                        ret = objLine.ObjectId
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
                    Else
                        ' Offset's own code is overwritten here, so the caller sees only
                        ' AcadException.
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
                        SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaOffsetLine.err001")
                        Exit Try
                    End If
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
                    SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: SolneviaOffsetLine.err002")
                Catch ex As System.Exception
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
                    SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaOffsetLine.err003")
                End Try
            Else
                Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.CreationFailure
                ' This label begins with an underscore, like the arc and circle offset labels.
                SolneviaMessage.ErrMessage("SolneviaLibrary: _SolneviaOffsetLine.err004")
            End If
            ' Commit runs after success, after a failed offset and after a caught exception.
            objLine.Commit()
        End Using
        Return ret
    End Function
    ''' <summary>
    ''' Creates a point entity at Position. Only layer and colour are applied; the helper's code is
    ''' passed through on failure.
    ''' </summary>
    Public Function SolneviaAddPoint(ByVal Position As Autodesk.AutoCAD.Geometry.Point3d, _
                          Optional ByVal LayerName As String = "", _
                          Optional ByVal Color As Autodesk.AutoCAD.Colors.Color = Nothing, _
                          Optional ByVal IsPaperSpace As Boolean = False, _
                          Optional ByRef Err As Integer = 1) _
                            As Autodesk.AutoCAD.DatabaseServices.ObjectId
        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
        Dim objPoint As SolneviaPoint
        Dim ret As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ret = Nothing
        Dim cErr As Integer
        ' The point wrapper receives only Position and IsPaperSpace; no UCS conversion happens
        ' here.
        objPoint = New SolneviaPoint(Position, IsPaperSpace)
        Using objPoint
            If objPoint.ErrorCode = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                Try
                    ' Only layer and colour go through SetPointProperty, so point entities get no
                    ' linetype or lineweight from this function.
                    SolneviaTransactionManager.SetPointProperty(objPoint.ObjectId, LayerName, Color, cErr)
                    If cErr = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                        ret = objPoint.ObjectId
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
                    Else
                        ' The helper's code reaches the caller unchanged, as in the column
                        ' functions.
                        Err = cErr
                        SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddPoint.err001")
                        Exit Try
                    End If
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
                    SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: SolneviaAddPoint.err002")
                Catch ex As System.Exception
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
                    SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddPoint.err003")
                End Try
            Else
                Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.CreationFailure
                SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddPoint.err004")
            End If
            ' Commit runs whatever Err holds, and the Using then disposes the point wrapper.
            objPoint.Commit()
        End Using
        Return ret
    End Function
    '------------------------------------------------------------------------------------------------------------------
    'SolneviaPolyLine 2d 2009-1019
    '------------------------------------------------------------------------------------------------------------------
    Public Function SolneviaAddPolyline(ByVal Point2ds As Autodesk.AutoCAD.Geometry.Point2dCollection, _
                              ByVal IsClosed As Boolean, _
                              Optional ByVal LayerName As String = "", _
                              Optional ByVal Color As Autodesk.AutoCAD.Colors.Color = Nothing, _
                              Optional ByVal LineTypeName As String = "", _
                              Optional ByVal LinetypeScale As Double = 1, _
                              Optional ByVal LineWeight As Autodesk.AutoCAD.DatabaseServices.LineWeight = Autodesk.AutoCAD.DatabaseServices.LineWeight.ByLayer, _
                              Optional ByVal IsPaperSpace As Boolean = False, _
                              Optional ByVal Elevation As Double = 0.0, _
                              Optional ByRef Err As Integer = 1) _
                              As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ' This is the bulge-free overload. It passes Nothing in the bulge position, where the
        ' other overload forwards Bulges. Both overloads report any property failure as
        ' AcadException and use the same log labels.
        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
        Dim objPolyLine As SolneviaPolyline
        Dim ret As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ret = Nothing
        Dim cErr As Integer
        ' The last constructor argument is the bulge collection, and Nothing is passed for it
        ' here.
        objPolyLine = New SolneviaPolyline(Point2ds, IsClosed, IsPaperSpace, Elevation, Nothing)
        Using objPolyLine
            If objPolyLine.ErrorCode = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                Try
                    ' The property call targets the new polyline's id and carries all five curve
                    ' properties.
                    SolneviaTransactionManager.SetCurveProperty(objPolyLine.ObjectId, _
                                                           LayerName, _
                                                           Color, _
                                                           LineTypeName, _
                                                            LinetypeScale, _
                                                           LineWeight, _
                                                                       cErr)
                    If cErr = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                        ret = objPolyLine.ObjectId
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
                    Else
                        ' The helper's code is replaced by AcadException. The labels in this
                        ' function begin with AddPolyline, without the Solnevia prefix.
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
                        SolneviaMessage.ErrMessage("SolneviaLibrary: AddPolyline.err001")
                        Exit Try
                    End If
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
                    SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: AddPolyline.err002")
                Catch ex As System.Exception
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
                    SolneviaMessage.ErrMessage("SolneviaLibrary: AddPolyline.err003")
                End Try
            Else
                Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.CreationFailure
                SolneviaMessage.ErrMessage("SolneviaLibrary: AddPolyline.err004")
            End If
            ' Commit runs on every inner path of this overload.
            objPolyLine.Commit()
        End Using
        Return ret
    End Function
    ''' <summary>
    ''' This overload is chosen when a DoubleCollection is given as the second argument. A call with
    ''' only points and a Boolean resolves to the overload above.
    ''' </summary>
    Public Function SolneviaAddPolyline(ByVal Point2ds As Autodesk.AutoCAD.Geometry.Point2dCollection, _
                              ByVal Bulges As Autodesk.AutoCAD.Geometry.DoubleCollection, _
                              ByVal IsClosed As Boolean, _
                              Optional ByVal LayerName As String = "", _
                              Optional ByVal Color As Autodesk.AutoCAD.Colors.Color = Nothing, _
                              Optional ByVal LineTypeName As String = "", _
                              Optional ByVal LinetypeScale As Double = 1, _
                              Optional ByVal LineWeight As Autodesk.AutoCAD.DatabaseServices.LineWeight = Autodesk.AutoCAD.DatabaseServices.LineWeight.ByLayer, _
                              Optional ByVal IsPaperSpace As Boolean = False, _
                              Optional ByVal Elevation As Double = 0.0, _
                              Optional ByRef Err As Integer = 1) _
                             As Autodesk.AutoCAD.DatabaseServices.ObjectId
        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
        Dim objPolyLine As SolneviaPolyline
        Dim ret As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ret = Nothing
        Dim cErr As Integer
        ' Bulges is forwarded unchanged. How it is matched to Point2ds is left to the wrapper
        ' constructor.
        objPolyLine = New SolneviaPolyline(Point2ds, IsClosed, IsPaperSpace, Elevation, Bulges)
        Using objPolyLine
            If objPolyLine.ErrorCode = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                Try
                    ' This overload applies the same property call as the other one.
                    SolneviaTransactionManager.SetCurveProperty(objPolyLine.ObjectId, _
                                                        LayerName, _
                                                        Color, _
                                                        LineTypeName, _
                                                         LinetypeScale, _
                                                        LineWeight, _
                                                                    cErr)
                    If cErr = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                        ret = objPolyLine.ObjectId
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
                    Else
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
                        ' Both overloads log the same labels, so the log cannot tell which
                        ' overload failed.
                        SolneviaMessage.ErrMessage("SolneviaLibrary: AddPolyline.err001")
                        Exit Try
                    End If
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
                    SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: AddPolyline.err002")
                Catch ex As System.Exception
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
                    SolneviaMessage.ErrMessage("SolneviaLibrary: AddPolyline.err003")
                End Try
            Else
                Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.CreationFailure
                SolneviaMessage.ErrMessage("SolneviaLibrary: AddPolyline.err004")
            End If
            ' Commit runs whatever the outcome, as in the bulge-free overload.
            objPolyLine.Commit()
        End Using
        Return ret
    End Function
    ''' <summary>
    ''' Offsets the polyline BaseObjectID. Offset's own code is replaced by AcadException on
    ''' failure.
    ''' </summary>
    Public Function SolneviaOffsetPolyline(ByVal BaseObjectID As Autodesk.AutoCAD.DatabaseServices.ObjectId, _
                                       ByVal OffsetDist As Double, _
                                       Optional ByRef Err As Integer = 1) _
                                         As Autodesk.AutoCAD.DatabaseServices.ObjectId
        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
        Dim objPolyLine As SolneviaPolyline
        Dim retID, ret As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ret = Nothing
        retID = Nothing
        ' The polyline wrapper is opened on BaseObjectID, and a failure to open skips Offset.
        objPolyLine = New SolneviaPolyline(BaseObjectID)
        Using objPolyLine
            If objPolyLine.ErrorCode = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                Try
                    ' Offset writes its code directly into Err, and a non-Ok value is replaced
                    ' below.
                    objPolyLine.Offset(BaseObjectID, OffsetDist, Err)
                    If Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                        ret = objPolyLine.ObjectId
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
                    Else
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
                        SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaOffsetPolyline.err001")
                        Exit Try
                    End If
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
                    SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: SolneviaOffsetPolyline.err002")
                Catch ex As System.Exception
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
                    SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaOffsetPolyline.err003")
                End Try
            Else
                Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.CreationFailure
                ' Unlike the arc, circle and line offsets, this label has no leading underscore.
                SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaOffsetPolyline.err004")
            End If
            objPolyLine.Commit()
        End Using
        Return ret
    End Function
    '------------------------------------------------------------------------------------------------------------------
    Public Function SolneviaAddPolyline2d(ByVal Point2ds As Autodesk.AutoCAD.Geometry.Point2dCollection, _
                              ByVal IsClosed As Boolean, _
                              Optional ByVal LayerName As String = "", _
                              Optional ByVal Color As Autodesk.AutoCAD.Colors.Color = Nothing, _
                              Optional ByVal LineTypeName As String = "", _
                              Optional ByVal LinetypeScale As Double = 1, _
                              Optional ByVal LineWeight As Autodesk.AutoCAD.DatabaseServices.LineWeight = Autodesk.AutoCAD.DatabaseServices.LineWeight.ByLayer, _
                              Optional ByVal IsPaperSpace As Boolean = False, _
                              Optional ByVal Elevation As Double = 0.0, _
                              Optional ByRef Err As Integer = 1) _
                              As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ' Same shape as SolneviaAddPolyline, but built through SolneviaPolyline2d. This overload
        ' passes Nothing for bulges.
        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
        Dim objPolyLine2d As SolneviaPolyline2d
        Dim ret As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ret = Nothing
        Dim cErr As Integer
        ' SolneviaPolyline2d receives the same arguments in the same order as SolneviaPolyline,
        ' with Nothing for bulges.
        objPolyLine2d = New SolneviaPolyline2d(Point2ds, IsClosed, IsPaperSpace, Elevation, Nothing)
        Using objPolyLine2d
            If objPolyLine2d.ErrorCode = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                Try
                    ' The property call is identical to the one in SolneviaAddPolyline.
                    SolneviaTransactionManager.SetCurveProperty(objPolyLine2d.ObjectId, _
                                                           LayerName, _
                                                           Color, _
                                                           LineTypeName, _
                                                            LinetypeScale, _
                                                           LineWeight, _
                                                                       cErr)
                    If cErr = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                        ret = objPolyLine2d.ObjectId
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
                    Else
                        ' The helper's code is replaced by AcadException, and the labels begin
                        ' with AddPolyline2d.
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
                        SolneviaMessage.ErrMessage("SolneviaLibrary: AddPolyline2d.err001")
                        Exit Try
                    End If
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
                    SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: AddPolyline2d.err002")
                Catch ex As System.Exception
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
                    SolneviaMessage.ErrMessage("SolneviaLibrary: AddPolyline2d.err003")
                End Try
            Else
                Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.CreationFailure
                SolneviaMessage.ErrMessage("SolneviaLibrary: AddPolyline2d.err004")
            End If
            ' Commit runs on every inner path of this overload.
            objPolyLine2d.Commit()
        End Using
        Return ret
    End Function
    ''' <summary>
    ''' This overload is selected by a DoubleCollection in second position, just as for
    ''' SolneviaAddPolyline.
    ''' </summary>
    Public Function SolneviaAddPolyline2d(ByVal Point2ds As Autodesk.AutoCAD.Geometry.Point2dCollection, _
                              ByVal Bulges As Autodesk.AutoCAD.Geometry.DoubleCollection, _
                              ByVal IsClosed As Boolean, _
                              Optional ByVal LayerName As String = "", _
                              Optional ByVal Color As Autodesk.AutoCAD.Colors.Color = Nothing, _
                              Optional ByVal LineTypeName As String = "", _
                              Optional ByVal LinetypeScale As Double = 1, _
                              Optional ByVal LineWeight As Autodesk.AutoCAD.DatabaseServices.LineWeight = Autodesk.AutoCAD.DatabaseServices.LineWeight.ByLayer, _
                              Optional ByVal IsPaperSpace As Boolean = False, _
                              Optional ByVal Elevation As Double = 0.0, _
                              Optional ByRef Err As Integer = 1) _
                             As Autodesk.AutoCAD.DatabaseServices.ObjectId
        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
        Dim objPolyLine2d As SolneviaPolyline2d
        Dim ret As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ret = Nothing
        Dim cErr As Integer
        ' Bulges is forwarded unchanged to the SolneviaPolyline2d constructor.
        objPolyLine2d = New SolneviaPolyline2d(Point2ds, IsClosed, IsPaperSpace, Elevation, Bulges)
        Using objPolyLine2d
            If objPolyLine2d.ErrorCode = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                Try
                    SolneviaTransactionManager.SetCurveProperty(objPolyLine2d.ObjectId, _
                                                        LayerName, _
                                                        Color, _
                                                        LineTypeName, _
                                                         LinetypeScale, _
                                                        LineWeight, _
                                                                    cErr)
                    If cErr = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                        ret = objPolyLine2d.ObjectId
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
                    Else
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
                        ' Both SolneviaAddPolyline2d overloads share these labels, so the log does
                        ' not show which one failed.
                        SolneviaMessage.ErrMessage("SolneviaLibrary: AddPolyline2d.err001")
                        Exit Try
                    End If
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
                    SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: AddPolyline2d.err002")
                Catch ex As System.Exception
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
                    SolneviaMessage.ErrMessage("SolneviaLibrary: AddPolyline2d.err003")
                End Try
            Else
                Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.CreationFailure
                SolneviaMessage.ErrMessage("SolneviaLibrary: AddPolyline2d.err004")
            End If
            objPolyLine2d.Commit()
        End Using
        Return ret
    End Function
    Public Function SolneviaOffsetPolyline2d(ByVal BaseObjectID As Autodesk.AutoCAD.DatabaseServices.ObjectId, _
                                       ByVal OffsetDist As Double, _
                                       Optional ByRef Err As Integer = 1) _
                                         As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ' Offsets the 2D polyline BaseObjectID. Offset's own code is replaced by AcadException on
        ' failure.
        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
        Dim objPolyLine2d As SolneviaPolyline2d
        Dim retID, ret As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ret = Nothing
        retID = Nothing
        ' The 2D polyline wrapper is opened on BaseObjectID; if that fails, the offset is skipped.
        objPolyLine2d = New SolneviaPolyline2d(BaseObjectID)
        Using objPolyLine2d
            If objPolyLine2d.ErrorCode = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                Try
                    ' Offset writes its code into Err, and any non-Ok code becomes AcadException
                    ' below.
                    objPolyLine2d.Offset(BaseObjectID, OffsetDist, Err)
                    If Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                        ret = objPolyLine2d.ObjectId
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
                    Else
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
                        SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaOffsetPolyline2d.err001")
                        Exit Try
                    End If
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
                    SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: SolneviaOffsetPolyline2d.err002")
                Catch ex As System.Exception
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
                    SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaOffsetPolyline2d.err003")
                End Try
            Else
                Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.CreationFailure
                ' This label has no leading underscore, matching SolneviaOffsetPolyline.
                SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaOffsetPolyline2d.err004")
            End If
            objPolyLine2d.Commit()
        End Using
        Return ret
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function SolneviaAddPolyline3d(ByVal Point3ds As Autodesk.AutoCAD.Geometry.Point3dCollection, _
                         ByVal IsClosed As Boolean, _
                         Optional ByVal LayerName As String = "", _
                         Optional ByVal Color As Autodesk.AutoCAD.Colors.Color = Nothing, _
                         Optional ByVal LineTypeName As String = "", _
                         Optional ByVal LinetypeScale As Double = 1, _
                         Optional ByVal LineWeight As Autodesk.AutoCAD.DatabaseServices.LineWeight = Autodesk.AutoCAD.DatabaseServices.LineWeight.ByLayer, _
                         Optional ByVal IsPaperSpace As Boolean = False, _
                         Optional ByRef Err As Integer = 1) _
                         As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ' Creates a 3D polyline from Point3ds. It takes no Elevation because each point carries
        ' its own Z.
        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
        Dim objPolyLine3d As SolneviaPolyline3d
        Dim ret As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ret = Nothing
        Dim cErr As Integer
        ' Each point keeps its own Z; IsClosed and IsPaperSpace are forwarded unchanged.
        objPolyLine3d = New SolneviaPolyline3d(Point3ds, IsClosed, IsPaperSpace)
        Using objPolyLine3d
            If objPolyLine3d.ErrorCode = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                Try
                    ' The same curve-property helper is used as for the 2D polylines.
                    SolneviaTransactionManager.SetCurveProperty(objPolyLine3d.ObjectId, _
                                                           LayerName, _
                                                           Color, _
                                                           LineTypeName, _
                                                           LinetypeScale, _
                                                           LineWeight, _
                                                           cErr)
                    If cErr = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                        ret = objPolyLine3d.ObjectId
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
                    Else
                        ' The helper's code is replaced by AcadException. The labels begin with
                        ' AddPolyline3d.
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
                        SolneviaMessage.ErrMessage("SolneviaLibrary: AddPolyline3d.err001")
                        Exit Try
                    End If
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
                    SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: AddPolyline3d.err002")
                Catch ex As System.Exception
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
                    SolneviaMessage.ErrMessage("SolneviaLibrary: AddPolyline3d.err003")
                End Try
            Else
                Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.CreationFailure
                SolneviaMessage.ErrMessage("SolneviaLibrary: AddPolyline3d.err004")
            End If
            ' Commit runs whatever Err holds.
            objPolyLine3d.Commit()
        End Using
        Return ret
    End Function
    '------------------------------------------------------------------------------------------------------------------------
    ' Solnevia Solid3d
    '------------------------------------------------------------------------------------------------------------------------
    Public Function SolneviaGetSolid3dGridPoints(ByVal Id As Autodesk.AutoCAD.DatabaseServices.ObjectId, _
                                             Optional ByRef Err As Integer = 1) _
                                             As Autodesk.AutoCAD.Geometry.Point3dCollection
        ' The solid is identified by Id passed to GetGridPointCollection, not by the wrapper
        ' constructor. The collection is returned only on Ok; any other code collapses to Unknown.
        Dim ret As Autodesk.AutoCAD.Geometry.Point3dCollection
        ret = Nothing
        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
        Dim solid As SolneviaSolid3D
        ' The solid wrapper is constructed with a single False argument and no id. The solid to
        ' read is named only in the GetGridPointCollection call.
        solid = New SolneviaSolid3D(False)
        Using solid
            If solid.ErrorCode = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                Try
                    Dim nError As Integer
                    ' nError is reset to 0 and written by GetGridPointCollection. Only an Ok value
                    ' lets the points through.
                    nError = 0
                    Dim pts As Autodesk.AutoCAD.Geometry.Point3dCollection
                    ' pts is discarded unless nError is Ok, so the caller never receives a
                    ' collection from a failed call.
                    pts = solid.GetGridPointCollection(Id, nError)
                    If nError = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                        ret = pts
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
                    Else
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
                        ' The label err002 is also used by the generic exception handler below, so
                        ' one label covers both a non-Ok status and an unexpected exception.
                        SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaGetSolid3dGridPoints.err002")
                    End If

                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
                    SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: SolneviaGetSolid3dGridPoints.err001")
                Catch ex As System.Exception
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
                    SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaGetSolid3dGridPoints.err002")
                End Try
            Else
                Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.CreationFailure
                ' A non-Ok ErrorCode from the solid wrapper becomes CreationFailure and is logged
                ' as err003.
                SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaGetSolid3dGridPoints.err003")
            End If
            ' Commit runs after the read whether or not it succeeded.
            solid.Commit()
        End Using
        Return ret
    End Function
    '------------------------------------------------------------------------------------------------------------------------
    ' Adding light source sun
    '------------------------------------------------------------------------------------------------------------------------
    Public Function SolneviaAddSun(ByVal Latitude As Double, _
                                 ByVal Longitude As Double, _
                                 ByVal NorthDirection As Double, _
                                 ByVal DateAndTime As DateTime, _
                                 Optional ByVal IsPaperSpace As Boolean = False, _
                                 Optional ByRef Err As Integer = 1) As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ' The sun is created entirely in the SolneviaSun constructor from the four values. The Try
        ' only covers reading ObjectId, so constructor exceptions reach the caller. DateAndTime is
        ' forwarded as given.
        Dim ret As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ret = Nothing
        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
        Dim sun As SolneviaSun
        ' The constructor builds the sun from Latitude, Longitude, NorthDirection and DateAndTime,
        ' with IsPaperSpace choosing the space.
        sun = New SolneviaSun(Latitude, Longitude, NorthDirection, DateAndTime, IsPaperSpace)
        Using sun
            If sun.ErrorCode = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                Try
                    ' Reading ObjectId is the only step inside this Try, and Err becomes Ok once
                    ' it returns.
                    ret = sun.ObjectId
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
                    SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: SolneviaAddSun.err001")
                Catch ex As System.Exception
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
                    SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddSun.err002")
                End Try
            Else
                ' Any non-Ok constructor code becomes CreationFailure.
                Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.CreationFailure
                SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddSun.err003")
            End If
            ' Commit runs after success and after a failure alike, and the Using disposes the sun
            ' wrapper.
            sun.Commit()
        End Using
        Return ret
    End Function
    Public Function SolneviaGetSun(ByRef Latitude As Double, _
                              ByRef Longitude As Double, _
                              ByRef NorthDirection As Double, _
                              ByRef DateAndTime As DateTime, _
                              ByRef Azimuth As Double, _
                              ByRef Altitude As Double, _
                              ByRef SunDirection As Vector3d, _
                              Optional ByVal IsPaperSpace As Boolean = False, _
                               Optional ByRef Err As Integer = 1) As Autodesk.AutoCAD.DatabaseServices.Sun
        ' Latitude, Longitude, NorthDirection, DateAndTime, Azimuth, Altitude and SunDirection are
        ' filled by GetSunObject through ByRef. The sun object is returned even when Err is not
        ' Ok, so check Err before trusting it or the outputs.
        Dim ret As Autodesk.AutoCAD.DatabaseServices.Sun
        ret = Nothing
        ' Err is preset to Unknown, but GetSunObject overwrites it through the ByRef argument.
        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
        Dim sun As Autodesk.AutoCAD.DatabaseServices.Sun
        ' All seven ByRef outputs are written by the helper, so their values on return are
        ' whatever it left in them.
        sun = SolneviaTransactionManager.GetSunObject(Latitude, _
                                                  Longitude, _
                                                  NorthDirection, _
                                                  DateAndTime, _
                                                  Azimuth, _
                                                  Altitude, _
                                                  SunDirection, _
                                                  IsPaperSpace, _
                                                  Err)
        ' Any non-Ok code from the helper becomes Unknown here, and the log entry is err001.
        If Err <> IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
            SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaGetSun.err001")
        End If
        ' sun is returned on both branches, which is why Err must be checked before it is used.
        ret = sun
        Return ret
    End Function
    '------------------------------------------------------------------------------------------------------------------------
    ' SolneviaText
    '------------------------------------------------------------------------------------------------------------------------
    Public Function SolneviaAddText(ByVal Position As Autodesk.AutoCAD.Geometry.Point3d, _
                                ByVal TextString As String, _
                                Optional ByVal Height As Double = 0.0, _
                                Optional ByVal Rotation As Double = 0.0, _
                                Optional ByVal LayerName As String = "", _
                                Optional ByVal StyleName As String = "", _
                                Optional ByVal VerticalMode As Autodesk.AutoCAD.DatabaseServices.TextVerticalMode = TextVerticalMode.TextBase, _
                                Optional ByVal HorizontalMode As Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode = TextHorizontalMode.TextLeft, _
                                Optional ByVal AlignmentPoint As Double() = Nothing, _
                                Optional ByVal IsAnnotative As Autodesk.AutoCAD.DatabaseServices.AnnotativeStates = Autodesk.AutoCAD.DatabaseServices.AnnotativeStates.NotApplicable, _
                                Optional ByVal IsPaperSpace As Boolean = False, _
                                Optional ByVal LineWeight As Autodesk.AutoCAD.DatabaseServices.LineWeight = Autodesk.AutoCAD.DatabaseServices.LineWeight.ByLayer, _
                                Optional ByVal Color As Autodesk.AutoCAD.Colors.Color = Nothing, _
                                Optional ByRef Err As Integer = 1) _
                                As Autodesk.AutoCAD.DatabaseServices.ObjectId
        Dim ret As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ret = Nothing
        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
        Dim txt As SolneviaText
        ' The text is placed at Position as given, with no UCS conversion. Height 0 and Rotation 0
        ' are forwarded unchanged to SetDBTextProperty.
        txt = New SolneviaText(Position, TextString, IsPaperSpace)
        Using txt
            If txt.ErrorCode = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                Try

                    ' nTxtErr and nCurveErr keep the two helpers' codes apart so that the priority
                    ' rule below can choose between them.
                    Dim nTxtErr, nCurveErr As Integer
                    ' Both property calls always run, even if this first one fails. The second
                    ' call is used only for lineweight and layer; its colour, linetype and scale
                    ' arguments are fixed.
                    SolneviaTransactionManager.SetDBTextProperty(txt.ObjectId, _
                                                           LayerName, _
                                                           Color, _
                                                           Height, _
                                                           Rotation, _
                                                           StyleName, _
                                                           VerticalMode, _
                                                           HorizontalMode, _
                                                           AlignmentPoint, _
                                                           IsAnnotative, _
                                                           nTxtErr)
                    ' set Linewieght
                    SolneviaTransactionManager.SetCurveProperty(txt.ObjectId, _
                                                          LayerName, _
                                                          Nothing, _
                                                          "", _
                                                          1, _
                                                          LineWeight, _
                                                          nCurveErr)

                    ' Err reports the text-property error first and the lineweight error only when
                    ' the text call succeeded. Example: nTxtErr Ok and nCurveErr 5 give Err 5;
                    ' nTxtErr 3 and nCurveErr 5 give Err 3.
                    If nTxtErr = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok And _
                        nCurveErr = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                        ' ret is set only when both the text-property call and the lineweight call
                        ' returned Ok.
                        ret = txt.ObjectId
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
                    Else
                        ' The text-property code is taken first. The test right after replaces it
                        ' with the lineweight code only when the text call succeeded.
                        Err = nTxtErr
                        If nTxtErr = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                            Err = nCurveErr
                        End If
                        ' A single label, err001, covers a failure of either property call.
                        SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddText.err001")
                        Exit Try
                    End If
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
                    SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: SolneviaAddText.err002")
                Catch ex As System.Exception
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
                    SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddText.err003")
                End Try
            Else
                ' Any non-Ok constructor code becomes CreationFailure, and neither property call
                ' runs.
                Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.CreationFailure
                SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddText.err004")
            End If
            ' Commit runs whatever Err holds, and the Using disposes the text wrapper.
            txt.Commit()
        End Using
        Return ret
    End Function
    '------------------------------------------------------------------------------------------------------------------------
    Public Function SolneviaAddMText(ByVal Location As Autodesk.AutoCAD.Geometry.Point3d, _
                                ByVal Contents As String, _
                                Optional ByVal IsRtf As Boolean = False, _
                                Optional ByVal TextHeight As Double = 0.0, _
                                Optional ByVal Rotation As Double = 0.0, _
                                Optional ByVal LayerName As String = "", _
                                Optional ByVal StyleName As String = "", _
                                Optional ByVal IsAnnotative As Autodesk.AutoCAD.DatabaseServices.AnnotativeStates = Autodesk.AutoCAD.DatabaseServices.AnnotativeStates.NotApplicable, _
                                Optional ByVal IsPaperSpace As Boolean = False, _
                               Optional ByVal AttachPoint As Autodesk.AutoCAD.DatabaseServices.AttachmentPoint = Nothing, _
                               Optional ByVal LineWeight As Autodesk.AutoCAD.DatabaseServices.LineWeight = Autodesk.AutoCAD.DatabaseServices.LineWeight.ByLayer, _
                                Optional ByVal Color As Autodesk.AutoCAD.Colors.Color = Nothing, _
                                 Optional ByRef Err As Integer = 1) _
                               As Autodesk.AutoCAD.DatabaseServices.ObjectId
        Dim ret As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ret = Nothing
        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
        Dim txt As SolneviaMText
        ' The constructor receives Location, Contents and IsPaperSpace only. Height, rotation,
        ' style and attachment come later through SetMTextProperty.
        txt = New SolneviaMText(Location, Contents, IsPaperSpace)
        Using txt
            If txt.ErrorCode = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                Try
                    ' The RTF contents replace the plain contents the constructor was given. The
                    ' same Contents string is used for both.
                    If IsRtf Then
                        ' SetContentsRtf runs before the property calls, so those calls work on
                        ' the RTF contents when IsRtf is set.
                        txt.SetContentsRtf(Contents)
                    End If

                    ' The two codes are kept apart here as in SolneviaAddText, so that the MText
                    ' property error can take priority.
                    Dim nTxtErr, nCurveErr As Integer

                    ' The default AttachPoint of Nothing is the enum's zero value and is forwarded
                    ' unchanged.
                    SolneviaTransactionManager.SetMTextProperty(txt.ObjectId, _
                                                             LayerName, _
                                                             Color, _
                                                             TextHeight, _
                                                            Rotation, _
                                                            StyleName, _
                                                            IsAnnotative, _
                                                            AttachPoint, _
                                                            nTxtErr)
                    ' set Linewieght
                    SolneviaTransactionManager.SetCurveProperty(txt.ObjectId, _
                                                          LayerName, _
                                                          Nothing, _
                                                          "", _
                                                          1, _
                                                          LineWeight, _
                                                          nCurveErr)

                    ' The same priority rule as SolneviaAddText applies: the MText property error
                    ' wins, and the lineweight error is reported only if that call succeeded.
                    If nTxtErr = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok And _
                        nCurveErr = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                        ' ret is published only when both property calls returned Ok.
                        ret = txt.ObjectId
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
                    Else
                        ' return Textstyle eror
                        Err = nTxtErr
                        ' The lineweight code replaces the MText code only when the MText call
                        ' itself succeeded.
                        If nTxtErr = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                            Err = nCurveErr
                        End If
                        SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddMText.err001")
                        Exit Try
                    End If
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
                    SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: SolneviaAddMText.err002")
                Catch ex As System.Exception
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
                    SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddMText.err003")
                End Try
            Else
                ' Any non-Ok constructor code becomes CreationFailure, and neither SetContentsRtf
                ' nor the property calls run.
                Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.CreationFailure
                SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddMText.err004")
            End If
            ' Commit runs on every inner path, and the Using disposes the MText wrapper.
            txt.Commit()
        End Using
        Return ret
    End Function
    '------------------------------------------------------------------------------------------------------------------------
    ' Add Solnevia Wall
    '------------------------------------------------------------------------------------------------------------------------
    Public Function SolneviaAddWall(ByVal Point2ds As Autodesk.AutoCAD.Geometry.Point2dCollection, _
                              ByVal IsClosed As Boolean, _
                              ByVal WallStyleTable As IxveNia.SolneviaDatabasServicesNonGraphical.SolneviaWallStyleTable, _
                              Optional ByVal IsCleanup As Boolean = False, _
                              Optional ByVal LayerName As String = "", _
                              Optional ByVal Color As Autodesk.AutoCAD.Colors.Color = Nothing, _
                              Optional ByVal LineTypeName As String = "", _
                              Optional ByVal LinetypeScale As Double = 1, _
                              Optional ByVal LineWeight As Autodesk.AutoCAD.DatabaseServices.LineWeight = Autodesk.AutoCAD.DatabaseServices.LineWeight.ByLayer, _
                              Optional ByVal IsPaperSpace As Boolean = False, _
                              Optional ByVal Elevation As Double = 0.0, _
                              Optional ByRef Err As Integer = 1) _
                              As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ' Creates a wall along Point2ds at Elevation, using the given style table. A property
        ' failure is reported as AcadException.
        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
        Dim objWall As SolneviaWall
        Dim ret As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ret = Nothing
        Dim cErr As Integer
        ' Nothing is passed in the bulge position. IsCleanup goes last.
        objWall = New SolneviaWall(Point2ds, IsClosed, WallStyleTable, IsPaperSpace, Elevation, Nothing, IsCleanup)
        Using objWall
            If objWall.ErrorCode = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                Try
                    ' The wall id receives the same five curve properties as a polyline.
                    SolneviaTransactionManager.SetCurveProperty(objWall.ObjectId, _
                                                           LayerName, _
                                                           Color, _
                                                           LineTypeName, _
                                                            LinetypeScale, _
                                                           LineWeight, _
                                                                       cErr)
                    If cErr = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                        ret = objWall.ObjectId
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
                    Else
                        ' The helper's code is replaced by AcadException, as for polylines and
                        ' hatches.
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
                        SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddWall.err001")
                        Exit Try
                    End If
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
                    SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: SolneviaAddWall.err002")
                Catch ex As System.Exception
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
                    SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddWall.err003")
                End Try
            Else
                Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.CreationFailure
                SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddWall.err004")
            End If
            ' Commit runs whatever Err holds.
            objWall.Commit()
        End Using
        Return ret
    End Function
    Public Function SolneviaAddBlockTableRecord(ByVal ObjectIDs As Autodesk.AutoCAD.DatabaseServices.ObjectId(), _
                                            ByVal BlockName As String, _
                                            ByVal Orign As Autodesk.AutoCAD.Geometry.Point3d, _
                                            ByVal Explodable As Boolean, _
                                            Optional ByRef Err As Integer = 1) As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ' Builds a new block definition named BlockName from existing entities, then sets its
        ' origin and explodable flag.
        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
        Dim ret As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ret = Nothing
        Dim idCol As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
        ' A fresh collection is built each call and filled from the array, keeping the caller's
        ' array order.
        idCol = New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
        Dim i As Integer
        ' If ObjectIDs is Nothing, reading Length throws NullReferenceException before any Try, so
        ' it reaches the caller. An empty array gives an empty collection to the wrapper.
        For i = 0 To ObjectIDs.Length - 1
            ' Duplicate ids in ObjectIDs are added as they come; the loop itself does not filter
            ' them.
            idCol.Add(ObjectIDs(i))
        Next
        Dim objBlkTableRec As SolneviaBlockTableRecord
        ' The block definition is created in the constructor from idCol and BlockName. Its
        ' ErrorCode decides whether Origin and Explodable are written.
        objBlkTableRec = New SolneviaBlockTableRecord(idCol, BlockName)

        Using objBlkTableRec
            If objBlkTableRec.ErrorCode = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                Try
                    ' If writing Origin throws, Explodable is not written and ret stays at its
                    ' default.
                    With objBlkTableRec
                        ' Origin and Explodable are written only after the wrapper reports Ok.
                        .Origin = Orign
                        .Explodable = Explodable

                    End With
                    ' The id is read only after both properties were written without an exception.
                    ret = objBlkTableRec.ObjectId
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
                    SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: SolneviaAddBlockTableRecord.err001")
                Catch ex As System.Exception
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
                    SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddBlockTableRecord.err002")
                End Try
            Else
                ' The wrapper's own ErrorCode is passed through here instead of CreationFailure.
                Err = objBlkTableRec.ErrorCode
                SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaAddBlockTableRecord.err003")
            End If
            ' Commit runs after success, after a caught exception and after a constructor failure.
            objBlkTableRec.Commit()
        End Using
        Return ret
    End Function
    Public Sub SolneviaSaveBlockTableToDwg(ByVal BlockName As String, _
                        ByVal DwgPath As String, _
                        Optional ByRef Err As Integer = 1)
        ' Writes the named block to DwgPath. Any non-Ok code from SaveBlockTableToDWG becomes
        ' Unknown.
        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
        Try
            Dim nError As Integer
            ' nError is reset to 0 and then written by SaveBlockTableToDWG.
            nError = 0
            ' BlockName and DwgPath are passed unchanged to the shared helper, which does the
            ' write.
            SolneviaBlockTableRecord.SaveBlockTableToDWG(BlockName, DwgPath, nError)
            If nError = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
            Else
                ' Any non-Ok helper code is reported as Unknown.
                Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
                SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaSaveBlockTableToDwg.err001")
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' Exceptions from the helper are caught here, unlike in
            ' SolneviaInsertBlockTableFromDWG, where the import is not guarded.
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
            SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: SolneviaSaveBlockTableToDwg.err002")
        Catch ex As System.Exception
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
            SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaSaveBlockTableToDwg.err003")
        End Try
    End Sub
    Public Sub SolneviaAddBlockTableToDWG(ByVal BlockName As String, _
                            ByVal DwgPath As String, _
                            Optional ByRef Err As Integer = 1)
        ' Any non-Ok code becomes Unknown. The log labels in this sub read SolneviaWriteBlockToDWG,
        ' so search logs under that name.
        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
        Try
            Dim nError As Integer
            nError = 0
            ' BlockName and DwgPath go unchanged to AddBlockTableToDWG, which writes its status
            ' into nError.
            SolneviaBlockTableRecord.AddBlockTableToDWG(BlockName, DwgPath, nError)
            If nError = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
            Else
                ' Any non-Ok code becomes Unknown, logged under the SolneviaWriteBlockToDWG label.
                Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
                SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaWriteBlockToDWG.err001")
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
            SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: SolneviaWriteBlockToDWG.err002")
        Catch ex As System.Exception
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
            SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaWriteBlockToDWG.err003")
        End Try
    End Sub
    Public Function SolneviaGetBlockTableRecordObjectID(ByVal BlockName As String, _
                                                    Optional ByRef Err As Integer = 1) As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ' Looks up a block definition id by name. Any lookup failure becomes Unknown, and the
        ' default ObjectId is returned. There is no Try here.
        Dim ret As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ret = Nothing

        Dim nErr As Integer
        Dim id As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ' nErr is reset to 0 and then written by the lookup helper.
        nErr = 0
        ' The lookup is by BlockName. Under Option Compare Text, string comparisons inside this
        ' module ignore case, but this call's matching is decided by the helper.
        id = SolneviaBlockTableRecord.GetBlockTableRecordObjectID(BlockName, nErr)
        If nErr = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
            ret = id
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
        Else
            ' Any lookup failure becomes Unknown, and the default ObjectId is returned.
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
            SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaGetBlockTableRecordObjectID.err001")
        End If
        Return ret
    End Function
    Public Function SolneviaGetAllBlockTableRecordNames(Optional ByRef Err As Integer = 1) As String()
        ' A VB Collection is 1-based, but For Each ignores that and fills the 0-based array in
        ' order. Three names give ret(0) to ret(2). An empty collection gives ReDim ret(-1), a
        ' zero-length array rather than Nothing; Nothing is returned only on failure.
        Dim ret() As String
        ret = Nothing
        Dim nErr As Integer
        Dim names As Collection
        nErr = 0
        ' The helper returns a VB Collection and writes its status into nErr.
        names = SolneviaBlockTableRecord.GetAllBlockTableRecordNames(nErr)
        If nErr = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
            ' names.Count minus one gives the upper bound. For example, Count 3 gives ReDim
            ' ret(2), an array of three slots.
            ReDim ret(names.Count - 1)
            Dim n As Integer
            n = 0
            ' Each item is cast to String. An item of another type throws InvalidCastException,
            ' which is not caught here.
            For Each nm As String In names
                ret(n) = nm
                n = n + 1
            Next
            ' Err is set Ok only after every name has been copied, so an exception in the loop
            ' never reaches this line.
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
        Else
            ' A failed lookup leaves ret as Nothing, which is different from the zero-length array
            ' returned for an empty table.
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
            SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaGetAllBlockTableRecordNames.err001")
        End If
        Return ret
    End Function
    ''' <summary>
    ''' This is the same copy as SolneviaGetAllBlockTableRecordNames, over dynamic block definitions
    ''' only. An empty result is a zero-length array.
    ''' </summary>
    Public Function SolneviaGetAllDynamicBlockTableRecordNames(Optional ByRef Err As Integer = 1) As String()
        Dim ret() As String
        ret = Nothing
        Dim nErr As Integer
        Dim names As Collection
        nErr = 0
        ' The dynamic-block lookup helper has the singular name GetAllDynamicBlockTableRecordName
        ' and reports its status through nErr.
        names = SolneviaBlockTableRecord.GetAllDynamicBlockTableRecordName(nErr)
        If nErr = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
            ' The upper bound is Count minus one, as in SolneviaGetAllBlockTableRecordNames; Count
            ' 0 gives a zero-length array.
            ReDim ret(names.Count - 1)
            Dim n As Integer
            n = 0
            For Each nm As String In names
                ret(n) = nm
                n = n + 1
            Next
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
        Else
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
            SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaGetAllDynamicBlockTableRecordNames.err001")
        End If
        Return ret
    End Function
    Public Sub SolneviaSetCurrentDimStyleTableRecord(ByVal DimStyleName As String, _
                                             Optional ByRef Err As Integer = 1)
        ' There is no Using or Try. Err is written only by SetCurrentDimStyleTableRecord, and
        ' exceptions reach the caller.
        Dim ds As IxveNia.SolneviaDatabasServicesNonGraphical.SolneviaDimStyleTableRecord
        ' A new dim style wrapper is created on each call. It is not in a Using block, so it is
        ' not disposed here.
        ds = New IxveNia.SolneviaDatabasServicesNonGraphical.SolneviaDimStyleTableRecord
        ' The helper writes its status straight into Err, and that value is what the caller sees.
        ds.SetCurrentDimStyleTableRecord(DimStyleName, Err)
        ' Commit runs even when the helper reported a failure in Err.
        ds.Commit()
    End Sub
    Public Function SolneviaGetCurrentDimStyleTableRecord(Optional ByRef Err As Integer = 1) As _
                                                      Autodesk.AutoCAD.DatabaseServices.DimStyleTableRecord
        ' Commit runs before the record is returned. Err comes from GetCurrentDimStyleTableRecord
        ' alone.
        Dim ret As Autodesk.AutoCAD.DatabaseServices.DimStyleTableRecord
        ret = Nothing
        Dim ds As IxveNia.SolneviaDatabasServicesNonGraphical.SolneviaDimStyleTableRecord
        ds = New IxveNia.SolneviaDatabasServicesNonGraphical.SolneviaDimStyleTableRecord
        Dim r As Autodesk.AutoCAD.DatabaseServices.DimStyleTableRecord

        ' The record and Err both come from the helper. Err is not preset, so the caller sees
        ' exactly the helper's code.
        r = ds.GetCurrentDimStyleTableRecord(Err)
        ' Commit runs before the record is returned, whatever Err holds.
        ds.Commit()
        ret = r
        Return ret
    End Function
    Public Function SolneviaGetCurrentDimStyleTableRecordID(Optional ByRef Err As Integer = 1) As _
                                                      Autodesk.AutoCAD.DatabaseServices.ObjectId
        ' Two lookups are chained: the current style record, then the id by its name. The second
        ' runs only when the first left Err Ok, and the final Err comes from it. If the first
        ' fails, the default ObjectId is returned.
        Dim ret As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ret = Nothing
        Dim ds As Autodesk.AutoCAD.DatabaseServices.DimStyleTableRecord
        Dim id As Autodesk.AutoCAD.DatabaseServices.ObjectId
        id = Nothing
        ' Err from this first lookup decides whether the second lookup runs.
        ds = SolneviaGetCurrentDimStyleTableRecord(Err)
        If Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
            ' The name of the record just read is passed to the by-name lookup, and Err is
            ' overwritten by that second call.
            id = SolneviaGetDimStyleTableRecordID(ds.Name, Err)
        End If
        ' If the first lookup failed, id is still Nothing, which is the default ObjectId.
        ret = id
        Return ret
    End Function
    Public Function SolneviaGetDimStyleTableRecordID(ByVal DimStyleName As String, _
                                     Optional ByRef Err As Integer = 1) As _
                                     Autodesk.AutoCAD.DatabaseServices.ObjectId
        ' Err comes from GetDimStyleTableRecordID; no exception is caught here.
        Dim ret As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ret = Nothing
        Dim ds As IxveNia.SolneviaDatabasServicesNonGraphical.SolneviaDimStyleTableRecord
        ' A new wrapper is created for each call and is committed, but not disposed, by this
        ' function.
        ds = New IxveNia.SolneviaDatabasServicesNonGraphical.SolneviaDimStyleTableRecord
        Dim r As Autodesk.AutoCAD.DatabaseServices.ObjectId

        ' The helper writes its code into Err, and Commit runs afterwards whatever that code is.
        r = ds.GetDimStyleTableRecordID(DimStyleName, Err)
        ds.Commit()
        ret = r
        Return ret
    End Function
    '' Layer Handling
    Public Function SolneviaGetCurrentLayerTableRecord() As Autodesk.AutoCAD.DatabaseServices.LayerTableRecord
        ' This function has no Err parameter and no Try, so failures surface only as exceptions or
        ' a Nothing record.
        Dim lyr As IxveNia.SolneviaDatabasServicesNonGraphical.SolneviaLayerTableRecord
        ' The layer wrapper is created without arguments, and its current-record lookup is read
        ' next.
        lyr = New IxveNia.SolneviaDatabasServicesNonGraphical.SolneviaLayerTableRecord

        Dim ltr As Autodesk.AutoCAD.DatabaseServices.LayerTableRecord
        ' GetCurrentLayerTableRecord is called without an argument list, which VB accepts as a
        ' call. Its result is read before Commit runs.
        ltr = lyr.GetCurrentLayerTableRecord
        ' Commit follows the read, and the record obtained before it is what the caller receives.
        lyr.Commit()
        Return ltr
    End Function
    Public Sub SolneviaSetLayer(ByVal Id As Autodesk.AutoCAD.DatabaseServices.ObjectId, _
                            ByVal LayerName As String, _
                            Optional ByRef Err As Integer = 1)
        ' Err is not assigned in this sub, so it keeps whatever value the caller passed in.
        Using layer As New IxveNia.SolneviaDatabasServicesNonGraphical.SolneviaLayerTableRecord
            ' SetLayer takes no error argument, so its outcome reaches this sub only through an
            ' exception, which is not caught.
            layer.SetLayer(Id, LayerName)
            ' Commit runs after SetLayer returned, and the Using disposes the layer wrapper.
            layer.Commit()
        End Using
    End Sub
    Public Sub SolneviaGetLayerNames(ByRef LayerNames As System.Collections.ArrayList, _
                                Optional ByRef Err As Integer = 1)
        ' LayerNames is replaced with whatever GetAllLayerNames returned, even when nErr is not
        ' Ok.
        Dim nErr As Integer
        nErr = 0
        Dim names As System.Collections.ArrayList
        ' The helper's status is written into nErr, and its list is returned whatever that status
        ' is.
        names = IxveNia.SolneviaDatabasServicesNonGraphical.SolneviaLayerTableRecord.GetAllLayerNames(nErr)
        ' The caller's list reference is replaced by the helper's result, which may be Nothing on
        ' failure.
        LayerNames = names
        ' The helper's code goes to the caller unchanged, and no log message is written here on
        ' failure.
        Err = nErr
    End Sub
    Public Sub SolneviaGetLayerNamesAndIDs(ByRef LayerNames As System.Collections.ArrayList, _
               ByRef ObjectIDs As System.Collections.ArrayList, _
                                       Optional ByRef Err As Integer = 1)
        ' Fills two parallel lists: ObjectIDs(k) belongs to LayerNames(k). LayerNames is replaced
        ' before any id lookup, so it holds new names even when the ids fail.
        Dim nErr As Integer
        nErr = 0
        ' LayerNames is overwritten by the helper's list before its status is checked.
        LayerNames = IxveNia.SolneviaDatabasServicesNonGraphical.SolneviaLayerTableRecord.GetAllLayerNames(nErr)
        If nErr = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
            Dim i As Integer
            i = 0
            ' ours records whether every name produced an id, and it decides below whether
            ' ObjectIDs is replaced.
            Dim ours As Boolean
            ours = True
            Dim ids As System.Collections.ArrayList
            ' The ids are collected in a local list first, so the caller's ObjectIDs is untouched
            ' until all lookups have succeeded.
            ids = New System.Collections.ArrayList
            ' Each item of LayerNames is cast to String. An item of another type would throw
            ' InvalidCastException, which this sub does not catch.
            For Each nm As String In LayerNames
                Dim id As Autodesk.AutoCAD.DatabaseServices.ObjectId
                ' i is reused as the per-name error code and is rewritten by each lookup. The
                ' first failing name ends the loop.
                id = IxveNia.SolneviaDatabasServicesNonGraphical.SolneviaLayerTableRecord.GetLayerObjectID(nm, i)
                If i = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                    ' ids grows in step with the loop, so the k-th id belongs to the k-th name.
                    ids.Add(id)
                Else
                    ' The loop stops at the first failing name. The ids gathered so far are
                    ' dropped along with the local list.
                    ours = False
                    Exit For
                End If
            Next
            ' ObjectIDs is replaced only when every lookup succeeded. On a partial failure the
            ' caller's list is left as it was.
            If ours Then
                ' The finished local list replaces the caller's ObjectIDs only when every lookup
                ' succeeded.
                ObjectIDs = ids
                Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok
            Else
                SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaGetLayerNamesAndIDs.err001")
                ' A failed id lookup collapses to Unknown, whatever code the lookup itself
                ' returned.
                Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
            End If
        Else
            SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaGetLayerNamesAndIDs.err002")
            ' A failed name lookup passes the helper's own code through, unlike the id failure
            ' above, which collapses to Unknown.
            Err = nErr
        End If
    End Sub
    '-------------------------------------------------------------------------------------------
    '' LineType Handling
    '-------------------------------------------------------------------------------------------
    Public Sub SolneviaSetLinetype(ByVal Id As Autodesk.AutoCAD.DatabaseServices.ObjectId, _
                            ByVal LinetypeName As String, _
                            Optional ByRef Err As Integer = 1)
        ' Err is written here only when an exception is caught. A normal return leaves the
        ' caller's value in place.
        Try
            ' The linetype wrapper is created inside the Try, so an exception from its constructor
            ' is caught below.
            Using linetype As New IxveNia.SolneviaDatabasServicesNonGraphical.SolneviaLinetypeTableRecord
                ' SetLinetype takes no error argument; its failures reach this sub only as
                ' exceptions.
                linetype.SetLinetype(Id, LinetypeName)
                linetype.Commit()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
            SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: SolneviaSetLinetype.err001")
        Catch ex As System.Exception
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
            SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaSetLinetype.err002")
        End Try
    End Sub
    Public Function SolneviaGetLinetypeObjectID(ByVal Linetype As String, _
                                       Optional ByRef Err As Integer = 1) _
                                       As Autodesk.AutoCAD.DatabaseServices.ObjectId
        Dim ret As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ret = Nothing
        Try
            ' The wrapper sits inside the Try, so exceptions from its constructor, the lookup,
            ' Commit or disposal are all caught below.
            Using linetypeRecord As New IxveNia.SolneviaDatabasServicesNonGraphical.SolneviaLinetypeTableRecord
                ' Err comes from GetLinetypeObjectID unless an exception is caught.
                ret = linetypeRecord.GetLinetypeObjectID(Linetype, Err)
                linetypeRecord.Commit()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
            SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: SolneviaGetLinetypeObjectID.err001")
        Catch ex As System.Exception
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
            SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaGetLinetypeObjectID.err002")
        End Try
        Return ret
    End Function
    Public Function SolneviaGetCurrentLinetypeTableRecord(Optional ByRef Err As Integer = 1) _
                                                          As Autodesk.AutoCAD.DatabaseServices.LinetypeTableRecord
        ' Err is written only on an exception. A successful lookup leaves the caller's incoming
        ' value in Err.
        Dim ret As Autodesk.AutoCAD.DatabaseServices.LinetypeTableRecord
        ret = Nothing
        Try
            Using linetype As New IxveNia.SolneviaDatabasServicesNonGraphical.SolneviaLinetypeTableRecord
                ' The current record is read before Commit, and ret keeps it after the Using
                ' disposes the wrapper.
                ret = linetype.GetCurrentLinetypeTableRecord
                linetype.Commit()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
            SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: SolneviaGetCurrentLinetypeTableRecord.err001")
        Catch ex As System.Exception
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
            SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaGetCurrentLinetypeTableRecord.err002")
        End Try
        Return ret
    End Function
    ''------------------------------------------------------------------------------------------------------------------------
    'Text Style

    Public Function SolneviaGetTextStyleObjectID(ByVal TxtStyle As String, _
                                       Optional ByRef Err As Integer = 1) _
                                       As Autodesk.AutoCAD.DatabaseServices.ObjectId
        Dim ret As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ret = Nothing
        Try
            ' The wrapper is created inside the Try, and the lookup writes its code into Err
            ' through the ByRef argument.
            Using txtStyle1 As New IxveNia.SolneviaDatabasServicesNonGraphical.SolneviaTextStyleTableRecord
                ' Err comes from GetTextStyleObjectID unless an exception is caught.
                ret = txtStyle1.GetTextStyleObjectID(TxtStyle, Err)
                txtStyle1.Commit()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
            SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: SolneviaGetTextStyleObjectID.err001")
        Catch ex As System.Exception
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
            SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaGetTextStyleObjectID.err002")
        End Try
        Return ret
    End Function
    Public Function SolneviaGetCurrentTextStyleTableRecord(Optional ByRef Err As Integer = 1) _
                                                          As Autodesk.AutoCAD.DatabaseServices.TextStyleTableRecord
        ' As with the current linetype, Err is written only on an exception.
        Dim ret As Autodesk.AutoCAD.DatabaseServices.TextStyleTableRecord
        ret = Nothing
        Try
            Using textS As New IxveNia.SolneviaDatabasServicesNonGraphical.SolneviaTextStyleTableRecord
                ' GetCurrentTextStyleTableRecord is called without arguments and reports no code,
                ' so only an exception changes Err here.
                ret = textS.GetCurrentTextStyleTableRecord
                textS.Commit()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
            SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: SolneviaGetCurrentTextStyleTableRecord.err001")
        Catch ex As System.Exception
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
            SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaGetCurrentTextStyleTableRecord.err002")
        End Try
        Return ret
    End Function

    '------------------------------------------------------------------------------------------------------------------------
    'SolneviaLibrary
    '------------------------------------------------------------------------------------------------------------------------

    Public Sub SolneviaDebugMessage(ByVal Msg As String)
        ' A thin pass-through to the message helper; Msg is forwarded unchanged.
        IxveNia.SolneviaEditorInput.SolneviaMessage.DebugMessage(Msg)
    End Sub
    Public Sub SolneviaAcadMessage(ByVal Msg As String)
        ' Msg goes unchanged to SolneviaMessage.AcadMessage.
        IxveNia.SolneviaEditorInput.SolneviaMessage.AcadMessage(Msg)
    End Sub
    ''' <summary>
    ''' Calls to this sub are removed at compile time from any caller built without a conditional
    ''' compilation constant named Debug. Their argument expressions are not evaluated either.
    ''' </summary>
    <Conditional("Debug")> _
    Public Sub SolneviaAcadDebugMessage(ByVal Msg As String)
        IxveNia.SolneviaEditorInput.SolneviaMessage.DebugMessage(Msg)
    End Sub
    Public Sub SolneviaCriticalMessage(ByVal Msg As String)
        ' Msg is forwarded unchanged to CriticalMessage.
        IxveNia.SolneviaEditorInput.SolneviaMessage.CriticalMessage(Msg)
    End Sub
    Public Sub SolneviaInformationMessage(ByVal Msg As String)
        ' Msg is forwarded unchanged to InformationMessage.
        IxveNia.SolneviaEditorInput.SolneviaMessage.InformationMessage(Msg)
    End Sub
    Public Sub SolneviaErrMessage(ByVal ex As Autodesk.AutoCAD.Runtime.Exception, Optional ByVal Msg As String = "")
        ' This overload forwards the AutoCAD exception together with the optional text.
        IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, Msg)
    End Sub
    ''' <summary>
    ''' This overload forwards only the text; with both overloads available, a call without an
    ''' exception argument binds here.
    ''' </summary>
    Public Sub SolneviaErrMessage(Optional ByVal Msg As String = "")
        IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(Msg)
    End Sub
    Public Function SolneviaGetSelectedSSet(ByRef SelectObjects As Autodesk.AutoCAD.DatabaseServices.ObjectId(), _
                                Optional ByRef Err As Integer = 1) As Integer
        ' Returns the helper's status, or 0 if an exception was caught. Err is written by
        ' GetSelectedObjects unless an exception replaces it.
        Dim Status As Integer
        ' Status starts at 0 and keeps that value if an exception is caught before the helper
        ' returns.
        Status = 0
        Try
            ' SelectObjects is passed ByRef and filled by the helper, which also writes its code
            ' into Err.
            Status = SolneviaEditorInput.SolneviaSelectionSet.GetSelectedObjects(SelectObjects, Err)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
            SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: SolneviaGetSelectedSSet.err001")
        Catch ex As System.Exception
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
            SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaGetSelectedSSet.err002")
        End Try
        ' After a caught exception Status is still 0, so a caller testing Status alone cannot tell
        ' that case from a zero status; Err must be checked.
        Return Status
    End Function
    Public Sub SolneviaClearSelectionSet(Optional ByRef Err As Integer = 1)
        Try
            ' The helper writes its code into Err. Only an exception replaces that code here.
            SolneviaEditorInput.SolneviaSelectionSet.ClearSelectionSet(Err)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
            ' The labels in this sub read ClearSelectionSet, without the Solnevia prefix.
            SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: ClearSelectionSet.err001")
        Catch ex As System.Exception
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException

            SolneviaMessage.ErrMessage("SolneviaLibrary: ClearSelectionSet.err002")
        End Try
    End Sub
    Public Function SolneviaGetSelection(ByVal Filter() As Autodesk.AutoCAD.DatabaseServices.TypedValue, _
                                 ByVal Message As String, _
                                 Optional ByRef Err As Integer = 1) As Autodesk.AutoCAD.DatabaseServices.ObjectId
        Dim ret As Autodesk.AutoCAD.DatabaseServices.ObjectId
        Dim Status As Integer
        Dim ssCount As Integer
        ret = Nothing
        Try
            ' SelectObjects is local and is filled through the ByRef argument of SelectObjects
            ' below.
            Dim SelectObjects() As Autodesk.AutoCAD.DatabaseServices.ObjectId
            SelectObjects = Nothing
            Status = 0
            ' The helper returns the count and writes its status into Status. Filter and Message
            ' are forwarded unchanged.
            ssCount = IxveNia.SolneviaEditorInput.SolneviaSelectionSet.SelectObjects(SolneviaSelectionSet.SelectionMode.SelectOneObject, Message, SelectObjects, Filter, Status)
            ' Success needs both Status 0 and exactly one selected object.
            If Status = 0 And ssCount = 1 Then
                ' With exactly one object selected, element 0 is the only entry and becomes the
                ' result.
                ret = SelectObjects(0)
                Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok

            Else
                ' A failing Status takes precedence over the count.
                If Status <> IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                    ' A failing Status is reported as Unknown whatever the count was.
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
                    SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaGetSelection.err001")
                Else
                    ' An empty selection is logged only as a debug message, not as an error, and
                    ' is reported with its own code, SelectionSetCountIsZero.
                    If ssCount = 0 Then
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.SelectionSetCountIsZero
                        SolneviaMessage.AcadDebugMessage("SolneviaLibrary: SolneviaGetSelection select count is 0")
                    Else
                        If ssCount > 1 Then
                            ' More than one object gives SelectionSetUnexpectedEntities. The label
                            ' err003 is also used by the System.Exception handler below.
                            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.SelectionSetUnexpectedEntities
                            SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaGetSelection.err003")
                        Else
                            ' This branch is reached only by a negative count.
                            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
                            SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaGetSelection.err004")
                        End If
                    End If
                End If
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
            SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: SolneviaGetSelection.err002")
        Catch ex As System.Exception
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
            ' This err003 label is also used for a count above one, so a log entry reading err003
            ' can mean either case.
            SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaGetSelection.err003")
        End Try
        Return ret
    End Function
    Public Function SolneviaGetSelections(ByVal Filter() As Autodesk.AutoCAD.DatabaseServices.TypedValue, _
                                        ByVal Message As String, _
                                        Optional ByRef Err As Integer = 1) As Autodesk.AutoCAD.DatabaseServices.ObjectId()
        ' Returns the whole selection array when Status is 0 and the count is positive. A zero
        ' count gives SelectionSetCountIsZero; a negative count gives Unknown.
        Dim ret() As Autodesk.AutoCAD.DatabaseServices.ObjectId
        Dim Status As Integer
        Dim ssCount As Integer
        ret = Nothing
        Try
            Dim SelectObjects() As Autodesk.AutoCAD.DatabaseServices.ObjectId
            SelectObjects = Nothing
            Status = 0
            ' Multiple-object mode is used here, so any positive count is accepted.
            ssCount = IxveNia.SolneviaEditorInput.SolneviaSelectionSet.SelectObjects(SolneviaSelectionSet.SelectionMode.SelectMultipleObject, Message, SelectObjects, Filter, Status)
            If Status = 0 And ssCount > 0 Then
                ' The helper's array is returned as it is, without copying.
                ret = SelectObjects
                Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok

            Else
                If Status <> IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
                    SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaGetSelections.err001")
                Else
                    If ssCount = 0 Then
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.SelectionSetCountIsZero
                        SolneviaMessage.AcadDebugMessage("SolneviaLibrary: SolneviaGetSelections select count is 0")
                    Else

                        ' This branch is reached only by a negative count with a good Status.
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
                        SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaGetSelections.err004")
                    End If
                End If
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
            SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: SolneviaGetSelections.err002")
        Catch ex As System.Exception
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
            SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaGetSelections.err003")
        End Try
        Return ret
    End Function
    Public Function SolneviaGetSelectionDynamicBlockReference(ByVal Filter() As Autodesk.AutoCAD.DatabaseServices.TypedValue, _
                             ByVal Message As String, _
                             Optional ByRef Err As Integer = 1) As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ' This is the same outcome table as SolneviaGetSelection, using the single dynamic block
        ' reference selection mode.
        Dim ret As Autodesk.AutoCAD.DatabaseServices.ObjectId
        Dim Status As Integer
        Dim ssCount As Integer
        ret = Nothing
        Try
            Dim SelectObjects() As Autodesk.AutoCAD.DatabaseServices.ObjectId
            SelectObjects = Nothing
            Status = 0

            ' The single dynamic block reference mode restricts what the helper accepts. The
            ' outcome table below matches SolneviaGetSelection.
            ssCount = IxveNia.SolneviaEditorInput.SolneviaSelectionSet.SelectObjects(SolneviaSelectionSet.SelectionMode.SelectOneDynamicBlockReference, Message, SelectObjects, Filter, Status)
            If Status = 0 And ssCount = 1 Then
                ' With exactly one selection, element 0 becomes the result.
                ret = SelectObjects(0)
                Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok

            Else
                If Status <> IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
                    SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaGetSelectionDynamicBlockReference.err001")
                Else
                    If ssCount = 0 Then
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.SelectionSetCountIsZero
                        SolneviaMessage.AcadDebugMessage("SolneviaLibrary: SolneviaGetSelectionDynamicBlockReference select count is 0")
                    Else
                        If ssCount > 1 Then
                            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.SelectionSetUnexpectedEntities
                            SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaGetSelectionDynamicBlockReference.err003")
                        Else
                            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
                            SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaGetSelectionDynamicBlockReference.err004")
                        End If
                    End If
                End If
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
            SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: SolneviaGetSelectionDynamicBlockReference.err005")
        Catch ex As System.Exception
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
            SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaGetSelectionDynamicBlockReference.err006")
        End Try
        Return ret
    End Function
    Public Function SolneviaGetSelectionDynamicBlockReferences(ByVal Filter() As Autodesk.AutoCAD.DatabaseServices.TypedValue, _
                                       ByVal Message As String, _
                                       Optional ByRef Err As Integer = 1) As Autodesk.AutoCAD.DatabaseServices.ObjectId()
        ' This is the same outcome table as SolneviaGetSelections. Its log labels use the singular
        ' name SolneviaGetSelectionDynamicBlockReference, so both functions log under that label.
        Dim ret() As Autodesk.AutoCAD.DatabaseServices.ObjectId
        Dim Status As Integer
        Dim ssCount As Integer
        ret = Nothing
        Try
            Dim SelectObjects() As Autodesk.AutoCAD.DatabaseServices.ObjectId
            SelectObjects = Nothing
            Status = 0
            ' Multiple dynamic block reference mode is used; any positive count returns the whole
            ' array.
            ssCount = IxveNia.SolneviaEditorInput.SolneviaSelectionSet.SelectObjects(SolneviaSelectionSet.SelectionMode.SelectMultipleDynamicBlockReference, Message, SelectObjects, Filter, Status)
            If Status = 0 And ssCount > 0 Then
                ret = SelectObjects
                Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok

            Else
                If Status <> IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Ok Then
                    Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
                    SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaGetSelectionDynamicBlockReference.err001")
                Else
                    If ssCount = 0 Then
                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.SelectionSetCountIsZero
                        SolneviaMessage.AcadDebugMessage("SolneviaLibrary: SolneviaGetSelectionDynamicBlockReference select count is 0")
                    Else

                        Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.Unknown
                        ' Here err003 marks a negative count, while in the singular function the
                        ' same label marks a count above one.
                        SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaGetSelectionDynamicBlockReference.err003")
                    End If
                End If
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.AcadException
            SolneviaMessage.ErrMessage(ex, "SolneviaLibrary: SolneviaGetSelectionDynamicBlockReference.err004")
        Catch ex As System.Exception
            Err = IxveNia.SolneviaRuntime.SolneviaDefine.SolneviaErrorCode.UnhandledException
            SolneviaMessage.ErrMessage("SolneviaLibrary: SolneviaGetSelectionDynamicBlockReference.err005")
        End Try
        Return ret
    End Function

End Module
End Namespace
