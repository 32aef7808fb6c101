' Runs a dialog that places a slope symbol block in the drawing. The user picks one of four corner
' variants, enters rise and base values and chooses a layer, then clicks a point. ButtonOK_Click
' checks the input, works out the rotation from the current UCS and hides the form while
' InsertKigo picks the block, places it and sets its attributes and parameters. The chosen layer
' is stored in the AutoCAD environment key "FKigo_Layer" so that Load can select it again next
' time. Option Compare Text makes the string tests and the Select Case below case-insensitive.
Option Compare Text

Imports IxveNia.SolneviaEditorInput

Public Class FrmKoubai

    ''' <summary>
    ''' One handler serves all four radio buttons. It first resets every preview to its "0" image,
    ''' then swaps in the highlighted image for the checked button, so exactly one preview stands
    ''' out.
    ''' </summary>
    Private Sub RadioButtonTL_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonTL.CheckedChanged, RadioButtonTR.CheckedChanged, RadioButtonBR.CheckedChanged, RadioButtonBL.CheckedChanged

        PictureBoxTL.Image = My.Resources.DeltaTL0
        PictureBoxTR.Image = My.Resources.DeltaTR0
        PictureBoxBL.Image = My.Resources.DeltaBL0
        PictureBoxBR.Image = My.Resources.DeltaBR0


        If RadioButtonTL.Checked = True Then PictureBoxTL.Image = My.Resources.DeltaTL
        If RadioButtonTR.Checked = True Then PictureBoxTR.Image = My.Resources.DeltaTR
        If RadioButtonBL.Checked = True Then PictureBoxBL.Image = My.Resources.DeltaBL
        If RadioButtonBR.Checked = True Then PictureBoxBR.Image = My.Resources.DeltaBR

    End Sub

    Private Sub FrmKoubai_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try


            Dim Reg As adds.AcadRegistry = adds.AcadRegistry.GetInstance()
            If Reg.GetEnv("FKigo_Layer") = "" Then Reg.SetEnv("FKigo_Layer", "0")

            Dim Lyr As ArrayList = Nothing
            adds.Tools.getLayerNames(Lyr)


            For Each lyrName As String In Lyr
                ComboBoxLyr.Items.Add(lyrName)
            Next

            ' Runs after the list is filled so the saved layer name can be found among the items.
            ComboBoxLyr.SelectedItem = Reg.GetEnv("FKigo_Layer")
        Catch ex As Exception
            ' Any failure during loading shows one message, and the layer list may be left partly
            ' filled.
            SolneviaMessage.AcadMessage("［勾配記号］ダイアログボックスでエラー")
        End Try
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Dim myType As String = ""
        If RadioButtonBL.Checked Then myType = "BL"
        If RadioButtonBR.Checked Then myType = "BR"
        If RadioButtonTL.Checked Then myType = "TL"
        If RadioButtonTR.Checked Then myType = "TR"

        If myType = "" Then
            SolneviaMessage.CriticalMessage("記号が選択されていません")
            Return
        End If

        ' The product of the two lengths is zero when either box is empty.
        If (Len(TextBoxRise.Text) * Len(TextBoxBase.Text)) = 0 Then
            SolneviaMessage.CriticalMessage("高さ、底辺を入力してください")
            Return
        End If

        ' AndAlso stops CDbl from running on text that is not numeric. Requiring Base > 0 also
        ' keeps the division in InsertKigo from hitting zero.
        If Not (IsNumeric(TextBoxRise.Text) AndAlso IsNumeric(TextBoxBase.Text) AndAlso CDbl(TextBoxRise.Text) > 0 AndAlso CDbl(TextBoxBase.Text) > 0) Then
            SolneviaMessage.CriticalMessage("高さ、底辺は 0 より大きな値を入力してください")
            Return
        End If

        Dim myLayer As String
        If CheckBoxClyr.Checked Then
            myLayer = ""
            ComboBoxLyr.Text = adds.SysVar.SysVarString("CLAYER")
        Else
            myLayer = ComboBoxLyr.Text
        End If

        ' The UCS X axis is mapped to WCS, and its angle to WCS X becomes the block rotation.
        ' The angle is counter-clockwise about Z (0 to 2π), so a UCS turned 90° gives π/2 and one
        ' turned -90° gives 3π/2.
        Dim vect As Autodesk.AutoCAD.Geometry.Vector3d = adds.Tools.UcsToWcs(New Autodesk.AutoCAD.Geometry.Vector3d(1, 0, 0))
        Dim myRotate As Double = Autodesk.AutoCAD.Geometry.Vector3d.XAxis.GetAngleTo(vect, Autodesk.AutoCAD.Geometry.Vector3d.ZAxis)

        Try
            ' The form is hidden so the drawing can take the point pick, and Finally shows it
            ' again even when something fails.
            Me.Hide()
            Dim Pnt As New Autodesk.AutoCAD.Geometry.Point3d
            Dim Base As New Autodesk.AutoCAD.Geometry.Point3d

            If SolneviaPrompt.GetPoint("勾配記号の挿入点を指定", Pnt) Then
                InsertKigo(myType, TextBoxBase.Text, TextBoxRise.Text, Pnt, myLayer, myRotate)
            End If

            Autodesk.AutoCAD.ApplicationServices.Application.UpdateScreen()

            Dim Reg As adds.AcadRegistry = adds.AcadRegistry.GetInstance()
            ' The layer is saved even when the point pick is cancelled, but not when an exception
            ' reaches the Catch.
            Reg.SetEnv("FKigo_Layer", ComboBoxLyr.Text)
        Catch ex As Exception
            SolneviaMessage.AcadMessage("「勾配記号」を挿入できません")
        Finally
            Me.Show()
        End Try
    End Sub

    Private Sub InsertKigo(ByVal Type As String, ByVal Base As String, ByVal Rise As String, ByVal Pnt As Autodesk.AutoCAD.Geometry.Point3d, ByVal LayerName As String, ByVal Rotation As Double)

        Dim myDimscale As Double = adds.SysVar.SysVarDouble("DIMSCALE")
        Dim myCannoscale As Double = adds.SysVar.SysVarDouble("CANNOSCALEVALUE")
        Dim mySw As Boolean = False

        ' Dimanno = 1 selects the annotative "_A" block, and the offsets are then divided by the
        ' annotation scale.
        If adds.SysVar.SysVarInteger("Dimanno") = 1 Then mySw = True

        Dim myHanten1 As Object = 0
        Dim myHanten2 As Object = 0
        Dim myBlockName As String = "kobai"
        Select Case Type
            Case "BL"
                ' The first flag is 1 for the left variants and the second is 1 for the bottom
                ' variants.
                myHanten1 = 1
                myHanten2 = 1
                If mySw = True Then
                    Pnt = New Autodesk.AutoCAD.Geometry.Point3d(Pnt.X, Pnt.Y - 20 * myDimscale * 1 / myCannoscale, Pnt.Z)
                Else
                    ' The non-annotative shift is 20 × DIMSCALE, so DIMSCALE 50 moves the point
                    ' down by 1000.
                    Pnt = New Autodesk.AutoCAD.Geometry.Point3d(Pnt.X, Pnt.Y - 20 * myDimscale * 1, Pnt.Z)
                End If
            Case "BR"
                myHanten1 = 0
                myHanten2 = 1
                If mySw = True Then
                    Pnt = New Autodesk.AutoCAD.Geometry.Point3d(Pnt.X, Pnt.Y - 20 * myDimscale * 1 / myCannoscale, Pnt.Z)
                Else
                    Pnt = New Autodesk.AutoCAD.Geometry.Point3d(Pnt.X, Pnt.Y - 20 * myDimscale * 1, Pnt.Z)
                End If
            Case "TL"
                myHanten1 = 1
                myHanten2 = 0
            Case "TR"
                myHanten1 = 0
                myHanten2 = 0

        End Select

        If mySw = True Then
            myBlockName = myBlockName & "_A"
            ' Annotative blocks are inserted at scale 1, and the annotation scale sizes them
            ' instead.
            myDimscale = 1

        End If

        If adds.Tools.GetBlockId(myBlockName).IsNull Then
            ' When the block is not defined in the drawing, the name is replaced by the path of a
            ' matching .DWG file and inserted from there.
            myBlockName = adds.Tools.FindFile(myBlockName & ".DWG")
            If IsNothing(myBlockName) Then
                SolneviaMessage.AcadMessage("「断面記号」のファイルが見つかりません")
                Exit Sub
            End If
        End If

        Dim DammyId As Autodesk.AutoCAD.DatabaseServices.ObjectId
        Dim BlockId As Autodesk.AutoCAD.DatabaseServices.ObjectId
        If mySw = True Then
            DammyId = adds.Tools.InsertBlk(myBlockName, Pnt, adds.Tools.IsPaperSpace, LayerName, myDimscale, Rotation)
            adds.Tools.EntDel(DammyId)
        End If

        Try
            Pnt = adds.Tools.UcsToWcs(Pnt)
            BlockId = adds.Tools.InsertBlk(myBlockName, Pnt, adds.Tools.IsPaperSpace, LayerName, myDimscale, Rotation)
            adds.Tools.SetBlockAnno(BlockId, mySw)
            ' The attributes get the text exactly as it was typed, so "1.50" stays "1.50".
            adds.Tools.ChangeAttVal2(BlockId, "底辺", Base)
            adds.Tools.ChangeAttVal2(BlockId, "高さ", Rise)

            adds.Tools.SetPara(BlockId, "反転1", myHanten1)
            adds.Tools.SetPara(BlockId, "反転2", myHanten2)
            ' Scales the "高さ" parameter by Rise/Base. A value of 10 with rise 1 and base 2 becomes
            ' 5.
            adds.Tools.SetPara(BlockId, "高さ", CDbl(adds.Tools.GetPara(BlockId, "高さ")) * CDbl(Rise) / CDbl(Base))

        Catch ex As Exception
            ' Failures here are caught locally, so the caller's Catch does not run and it still
            ' saves the layer.
            SolneviaMessage.AcadMessage("「勾配記号」を挿入できません")
        End Try


    End Sub

End Class
