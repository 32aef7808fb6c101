#Region "Imports"

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports IxveNia.SolneviaEditorInput.SolneviaMessage
Imports IxveNia.SolneviaDatabasServicesNonGraphical
Imports IxveNia.SolneviaColors

#End Region


' AutoCAD-Common-Library
Namespace SolneviaDatabasServicesGraphical

    ''' <summary>
    ''' A RotatedDimension that takes the current dimension style, adds itself to model or paper
    ''' space, and keeps a write transaction open until Commit or SolneviaDispose.
    ''' </summary>
    Public Class SolneviaRotateDimension

        Inherits RotatedDimension

#Region "Variables"

        ''' <summary>
        ''' Not read anywhere in this class.
        ''' </summary>
        Const _CLASS_NAME As String = "SolneviaRotateDimension"

        Private _db As Database = HostApplicationServices.WorkingDatabase
        Private _tm As TransactionManager = _db.TransactionManager
        Private _tr As Transaction = Nothing
        Private _id As ObjectId = Nothing
        Private _ent As Entity = Nothing

        Private _transaction As Boolean = False
        Private _errorCode As Integer = 1
#End Region

#Region "Constructor und Destroyer"


        ''' <summary>Constructor for SolneviaRotatetDimension </summary>
        ''' <remarks>
        ''' Return a SolneviaRotateDimension-Object.
        ''' </remarks>
        ''' <example> This sample shows how to call the New function
        ''' <code>  
        '''     Dim acObject as new SolneviaRotateDimesion()
        ''' </code> 
        ''' </example>
        Public Sub New(Optional ByVal IsPaperSpace As Boolean = False)
            MyBase.New()

            _transaction = False

            Dim err As Integer

            StartTransaction(IsPaperSpace, err)
            ' ErrorCode is 4 for every StartTransaction failure code.
            If err = 0 Then
                _errorCode = 0
                AcadDebugMessage("SolneviaRotateDimension: New")
            Else
                _errorCode = 4
                ErrMessage("SolneviaRotateDimension: New")
            End If

        End Sub

        ''' <summary>Constructor for SolneviaRotatetDimension </summary>
        ''' <remarks>
        ''' Return a SolneviaRotateDimension-Object.
        ''' </remarks>
        ''' <example> This sample shows how to call the New function
        ''' <code>  
        '''     Dim acObject as new SolneviaRotateDimesion()
        ''' </code> 
        ''' </example>
        Public Sub New(ByVal XLine1Point As Point3d, ByVal XLine2Point As Point3d, ByVal DimLinePoint As Point3d, Optional ByVal IsPaperSpace As Boolean = False)

            ' default class constructor
            MyBase.New()

            _transaction = False
            Dim err As Integer

            StartTransaction(IsPaperSpace, err)

            ' The three points are set only when the entity was added. On failure they stay at
            ' their defaults.
            If err = 0 Then
                ' create dimension
                Me.XLine1Point = XLine1Point
                Me.XLine2Point = XLine2Point
                Me.DimLinePoint = DimLinePoint
                _errorCode = 0
                AcadDebugMessage("SolneviaRotateDimension: New")
            Else
                _errorCode = 4
                ErrMessage("SolneviaRotateDimension: New")
            End If

        End Sub

        ''' <summary>
        ''' On Error Resume Next lets the fields reset and MyBase.Dispose run even if disposing the
        ''' transaction throws.
        ''' </summary>
        Public Sub SolneviaDispose()

            ' make sure we call dispose (conserve memory)
            On Error Resume Next

            If _transaction Then _tr.Dispose()

            _id = Nothing
            _ent = Nothing
            _transaction = False
            _errorCode = 1

            MyBase.Dispose()

        End Sub

#End Region

#Region "Properties"

        Public ReadOnly Property ErrorCode() As Integer
            Get
                Return _errorCode
            End Get
        End Property

#End Region

#Region "Create User Interface"

        ''' <summary>
        ''' Style and annotative flag are set before AddEntity, so the entity enters the database
        ''' already carrying them.
        ''' </summary>
        Private Sub StartTransaction(Optional ByVal IsPaperSpace As Boolean = False, Optional ByRef Err As Integer = 1)

            '   ErrorCode: This method has the following ErrorCodes 
            '   0 = no Error 
            '   1 = unknown Error 
            '   4 = entity not added to the database 
            '   32 = Autodesk.Autocad.Runtime.Exception (unexpected Error) 
            '   64 = general, unexpected System.Exception (unexpected Error) 
            Dim addErr As Integer


            Try

                ' set dimension style
                Dim ltr As Autodesk.AutoCAD.DatabaseServices.DimStyleTableRecord
                Dim DimStyleTableRecord As New SolneviaDimStyleTableRecord
                ' Only the record's ObjectId and Annotative flag are used below.
                ltr = DimStyleTableRecord.GetCurrentDimStyleTableRecord(1)
                DimStyleTableRecord.Commit(1)

                Me.DimensionStyle = ltr.ObjectId
                Me.Annotative = ltr.Annotative

                ' add this entity to the DrawingDatabase
                ' during adding the TransactionManager will
                ' start an internal transaction on it to commit
                ' these changes
                _id = SolneviaTransactionManager.AddEntity(Me, IsPaperSpace, addErr)

                ' A nonzero addErr leaves _transaction False, so Commit and SolneviaDispose skip
                ' the transaction.
                If addErr = 0 Then

                    ' start the user transaction
                    ' this is a valeable transaction to store
                    ' fillup coordinates and properties
                    ' and final commit by the user
                    _tr = _tm.StartTransaction
                    _ent = _tr.GetObject(_id, OpenMode.ForWrite, True)

                    _transaction = True

                    Err = 0

                Else
                    Err = 4
                    ErrMessage("SolneviaRotateDimension: StartTransaction.err001")
                End If

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Err = 32
                ErrMessage(ex, "SolneviaRotateDimension: StartTransaction")
            Catch ex As System.Exception
                Err = 64
                ErrMessage("SolneviaRotateDimension: StartTransaction")
            Finally
            End Try
        End Sub

        ''' <summary>
        ''' Does nothing without an open transaction, and Err then keeps the caller's value. The
        ''' transaction is disposed in every case, so only one commit per instance.
        ''' </summary>
        Public Sub Commit(Optional ByRef Err As Integer = 1)

            If _transaction Then
                Try
                    _tr.Commit()
                    Err = 0
                    AcadDebugMessage("SolneviaRotateDimension: Commit")
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    ' Both exception kinds map to 4 here, unlike the 32 and 64 codes used in
                    ' StartTransaction.
                    Err = 4
                    ErrMessage(ex, "SolneviaRotateDimension: Commit")
                Catch ex As System.Exception
                    Err = 4
                    ErrMessage("SolneviaRotateDimension: Commit")
                Finally
                    _tr.Dispose()
                    _transaction = False
                    _errorCode = Err
                End Try

            End If

        End Sub

        ''' <summary>
        ''' Layer and linetype helpers commit separately with a fixed code, and their outcome never
        ''' reaches ErrorCode.
        ''' </summary>
        Public WriteOnly Property UseLayer() As String
            Set(ByVal Value As String)
                Using ltr As New SolneviaLayerTableRecord

                    ltr.SetLayer(Me.ObjectId, Value, 1)
                    ltr.Commit(1)

                End Using
            End Set
        End Property

        Public WriteOnly Property UseLinetype() As String
            Set(ByVal Value As String)

                Using ltr As New SolneviaLinetypeTableRecord

                    ltr.SetLinetype(Me.ObjectId, Value, 1)
                    ltr.Commit(1)

                End Using
            End Set
        End Property

        ''' <summary>Set the ACI color of for this Object.</summary>
        ''' <remarks>
        ''' </remarks>
        Public WriteOnly Property UseACIColor() As Short
            Set(ByVal Value As Short)
                ' The result of the color helper replaces _errorCode.
                SolneviaColor.SetACIColor(Me.ObjectId, Value, Me._errorCode)
            End Set
        End Property

        ''' <summary>Set the RGB color of for this Object.</summary>
        ''' <remarks>
        ''' RGB-Value as String, Delemie with ":"
        ''' Example: "255:255:255"
        ''' </remarks>
        Public WriteOnly Property UseRGBColor() As String
            Set(ByVal Value As String)
                SolneviaColor.SetRGBColor(Me.ObjectId, Value, Me._errorCode)
            End Set
        End Property

        ''' <summary>
        ''' Copies the RotatedDimension at Id into this object, then erases it. Other types leave
        ''' Err unchanged, and the transaction still commits.
        ''' </summary>
        Public Sub Edit(ByVal Id As ObjectId, Optional ByRef Err As Integer = 1)
            ' NOTE: DO NOT USE OTHER TRANSACTION MANGER 
            Try
                Using tr As Transaction = _tm.StartTransaction()
                    Dim ent As DBObject = tr.GetObject(Id, OpenMode.ForWrite, True)
                    If TypeOf ent Is RotatedDimension Then
                        Dim vpRotateDimension As RotatedDimension = ent
                        Me.CopyFrom(vpRotateDimension)
                        ent.Erase()
                        Err = 0
                    End If
                    tr.Commit()
                End Using
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ErrMessage(ex, "SolneviaRotateDimension: Edit")
                Err = 32
            Catch ex As System.Exception
                ErrMessage("SolneviaRotateDimension: Edit")
                Err = 64
            End Try
        End Sub

#End Region

#Region "Create Dimension"

        ''' <summary>
        ''' Shared, and it accepts any Dimension, not only rotated ones. It uses whichever database
        ''' is current at call time. An empty text sets Err to 1 without opening a transaction.
        ''' </summary>
        Public Shared Sub SetDimensionText(ByVal ID As ObjectId, ByVal DimensionText As String, Optional ByRef Err As Integer = 1)

            If DimensionText.Length > 0 Then

                Try
                    ' get database and transaction
                    Dim db As Database
                    Dim tm As TransactionManager

                    ' get database
                    db = HostApplicationServices.WorkingDatabase
                    tm = db.TransactionManager

                    Using tr As Transaction = tm.StartTransaction

                        ' get dimension
                        Dim dbObject As DBObject = tr.GetObject(ID, OpenMode.ForWrite, True)
                        ' For a non-Dimension, Err keeps the caller's value, which defaults to 1.
                        If TypeOf dbObject Is Dimension Then
                            Dim dimEnt As Dimension = dbObject
                            dimEnt.DimensionText = DimensionText
                            Err = 0
                        End If

                        ' all done
                        tr.Commit()

                    End Using
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    ErrMessage(ex, "SolneviaRotateDimension: SetDimensionText")
                    Err = 32
                Catch ex As System.Exception
                    ErrMessage("SolneviaRotateDimension: SetDimensionText")
                    Err = 64
                End Try
            Else
                ErrMessage("SolneviaRotateDimension: SetDimensionText (DimensionText is empty.")
                Err = 1
            End If
        End Sub

#End Region


    End Class

End Namespace
