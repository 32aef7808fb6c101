' Lets the user choose up to ten pairs of block names and swaps every matching block reference for
' a reference to the paired block. On load, twenty combo boxes are filled with a blank entry plus
' the drawing's block names. On OK, block references are gathered from the whole drawing or an
' on-screen pick and matched by name against the rows. Each match goes to ReplaceBlock, which
' erases it and inserts the new block with the old position, layer, scale and rotation.
' ReplaceBlock also adds attributes from the new block's definitions.
Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Class FrmReplaceBlocks

    ''' <summary>
    ''' Index i (0 to 9) holds a block name to find and index i + 10 its replacement; it is only
    ''' filled on Load, so the OK handler relies on the form having loaded first.
    ''' </summary>
    Dim ComboBoxes() As ComboBox

    Private Sub FrmReplaceBlocks_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ComboBoxes = {ComboBox0, ComboBox1, ComboBox2, ComboBox3, ComboBox4, ComboBox5, ComboBox6, _
                      ComboBox7, ComboBox8, ComboBox9, ComboBox10, ComboBox11, ComboBox12, ComboBox13, _
                      ComboBox14, ComboBox15, ComboBox16, ComboBox17, ComboBox18, ComboBox19}

        Dim BlockTable As ArrayList = adds.Tools.GetBlockNames

        For i As Integer = 0 To 19

            ' The blank first entry lets a row stay unused, because the OK handler skips rows
            ' whose replacement box is empty.
            ComboBoxes(i).Items.Add("")

            For Each BlockName As String In BlockTable
                ComboBoxes(i).Items.Add(BlockName)
            Next

        Next

    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Me.Close()
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click


        Dim db As Database = HostApplicationServices.WorkingDatabase
        Dim tm As TransactionManager = db.TransactionManager
        ' Selection filter that keeps only INSERT entities; the or-group wraps that single
        ' condition.
        Dim filter(2) As TypedValue
        filter(0) = New TypedValue(-4, "<or")
        filter(1) = New TypedValue(DxfCode.Start, "INSERT")
        filter(2) = New TypedValue(-4, "or>")

        Using tr As Transaction = tm.StartTransaction
            Try
                Dim Oids() As ObjectId
                Oids = adds.Tools.SelectAll(filter)
                ' Checked means the user picks references on screen with the given prompt;
                ' otherwise every INSERT in the drawing is taken.
                If CheckBoxSelect.Checked Then
                    Oids = adds.Tools.SelectOnScreen(filter, "対象となるブロックを選択")
                Else
                    Oids = adds.Tools.SelectAll(filter)
                End If

                For Each Oid As ObjectId In Oids
                    If adds.Tools.IsBlockref(Oid) Then
                        Dim blockname As String

                        blockname = adds.Tools.GetBlockName(Oid)

                        ' Only rows 0 to 9 are tested, so i + 10 stays within the twenty boxes.
                        ' Example: row 3 reads DOOR and box 13 reads DOOR2, so a door reference
                        ' becomes a DOOR2 reference.
                        For i As Integer = 0 To 9
                            ' Option Compare Text makes this name comparison case-insensitive.
                            ' A row only acts when its new-name box is not empty, and the
                            ' first row that acts replaces the reference.
                            If blockname = ComboBoxes(i).Text And Len(ComboBoxes(i + 10).Text) > 0 Then
                                ReplaceBlock(Oid, ComboBoxes(i + 10).Text)
                                Exit For
                            End If
                        Next

                    End If

                Next

                ' Committing here also keeps the nested transactions committed inside
                ' ReplaceBlock; an abort in the Catch rolls them back as well.
                tr.Commit()

            Catch Ex As Exception
                tr.Abort()
                IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(Ex, "")
            End Try

        End Using
        ' The form closes whether the replacement succeeded or the error message was shown.
        Me.Close()

    End Sub

    ''' <summary>
    ''' Replaces one block reference with a reference to the named block. Any failure inside the
    ''' inner transaction is rethrown to ButtonOK_Click.
    ''' </summary>
    Private Sub ReplaceBlock(ByVal Oid As ObjectId, ByVal BlockName As String)

        Dim brf As BlockReference = adds.Tools.GetBlockRef(Oid)

        Dim pos As Point3d
        Dim layer As String
        Dim scale As Scale3d
        Dim rot As Double

        ' Properties are read before the erase, since the original reference is gone afterwards.
        pos = brf.Position
        layer = brf.Layer
        scale = brf.ScaleFactors
        rot = brf.Rotation

        Dim danag As Boolean

        danag = adds.Tools.EntDel(Oid)

        ' If EntDel returns False, nothing is inserted and the original is left as it was.
        If danag Then

            Dim database As Database
            Dim manager As TransactionManager
            Dim SourseBlock As BlockTableRecord
            Dim nid As ObjectId
            Dim objnewBlockRef As BlockReference
            Dim BlockTable As BlockTable
            Dim BlockTableRecord As BlockTableRecord
            Dim mspace As BlockTableRecord
            Dim entId As ObjectId
            Dim ent As Entity
            database = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase
            manager = database.TransactionManager

            Using tr As Transaction = manager.StartTransaction
                Try
                    BlockTable = tr.GetObject(database.BlockTableId, OpenMode.ForRead) '識別子
                    ' Item throws if no block of that name exists, and the Catch below passes it to the caller.
                    SourseBlock = tr.GetObject(BlockTable.Item(BlockName), OpenMode.ForRead)
                    nid = SourseBlock.Id

                    ' The new reference is always added to model space, whatever space held the
                    ' original.
                    mspace = tr.GetObject(BlockTable(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    objnewBlockRef = New BlockReference(pos, nid)

                    mspace.AppendEntity(objnewBlockRef)
                    tr.AddNewlyCreatedDBObject(objnewBlockRef, True)

                    objnewBlockRef.Layer = layer
                    objnewBlockRef.ScaleFactors = scale
                    objnewBlockRef.Rotation = rot

                    BlockTableRecord = tr.GetObject(nid, OpenMode.ForRead)
                    For Each entId In BlockTableRecord
                        ent = tr.GetObject(entId, OpenMode.ForRead)

                        If TypeOf ent Is AttributeDefinition Then
                            Dim attDef As AttributeDefinition = TryCast(ent, AttributeDefinition)
                            Dim AttRef As New AttributeReference()
                            ' BlockTransform combines the reference's position, scale and
                            ' rotation. For example, a definition at (1,0) in a block placed at
                            ' (10,5) with scale 2 and rotation 0 lands at (12,5).
                            Dim trans As Matrix3d = objnewBlockRef.BlockTransform
                            AttRef.Position = attDef.Position.TransformBy(trans)
                            ' Rotation, height and text are copied unchanged from the definition,
                            ' so only the position follows the reference's scale and rotation.
                            AttRef.Rotation = attDef.Rotation
                            AttRef.Tag = attDef.Tag
                            AttRef.TextString = attDef.TextString
                            AttRef.TextStyleId = attDef.TextStyleId
                            AttRef.Height = attDef.Height
                            AttRef.FieldLength = attDef.FieldLength
                            Dim id As ObjectId = objnewBlockRef.AttributeCollection.AppendAttribute(AttRef)
                            tr.AddNewlyCreatedDBObject(AttRef, True)
                        End If
                    Next
                    tr.Commit()

                Catch Ex As Exception
                    tr.Abort()
                    ' Rethrowing sends the error to ButtonOK_Click, which aborts the outer
                    ' transaction and shows the message.
                    Throw
                End Try
            End Using

        End If

    End Sub

End Class
