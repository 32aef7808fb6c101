' Drives a dialog that places one or two section-mark blocks in an AutoCAD drawing. On load it
' fills the layer list and restores the layer remembered under the DKigo_Layer environment key.
' The radio buttons, the circle check box and the symbol text then rebuild a preview: an image,
' the corner labels and a single enabled pair of check boxes. Each check-box change renumbers the
' preview labels. ButtonOK_Click turns the checked boxes into one or two position codes, hides the
' form while the user picks points, and calls InsertKigo once per code to choose the block, scale
' and flip parameters.
Option Compare Text
Option Strict Off
Public Class FrmDanmenKigo

    Private Sub FrmDanmenKigo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            Dim AdsReg As adds.AcadRegistry = adds.AcadRegistry.GetInstance  'レジストリクラスの初期化

            ' An empty value means no layer has been remembered yet, so layer 0 is stored to give
            ' the combo box something to select.
            If AdsReg.GetEnv("DKigo_Layer") = "" Then       'レジストリ値がNULLなら
                AdsReg.SetEnv("DKigo_Layer", "0")           '"0"レイヤを設定
            End If

            Dim LayerNames As System.Collections.ArrayList = Nothing

            ' The list starts as Nothing and is expected to be filled by getLayerNames; if it is
            ' still Nothing, the For Each below throws and the catch shows the dialog error
            ' message.
            adds.Tools.getLayerNames(LayerNames)            ' コンボボックスにレイヤ名を設定

            Dim LayerName As String
            For Each LayerName In LayerNames
                Me.ComboBoxLyr.Items.Add(LayerName)
            Next

            ' Restores the layer used last time, as written by ButtonOK_Click after a run in which
            ' no exception escaped.
            Me.ComboBoxLyr.SelectedItem = AdsReg.GetEnv("DKigo_Layer")

        Catch ex As Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.AcadMessage("［断面記号］ダイアログボックスでエラー")
        End Try

    End Sub

    'Option button click()時の動作
    Private Sub RadioButtonL_CheckedChanged(ByVal sender As Object, _
                                            ByVal e As System.EventArgs) Handles RadioButtonL.CheckedChanged, _
                                                                               RadioButtonR.CheckedChanged, _
                                                                               RadioButtonB.CheckedChanged, _
                                                                               RadioButtonT.CheckedChanged, _
                                                                               CheckBox1.CheckedChanged, _
                                                                               TextBoxKigo.TextChanged

        ' Every preview control is reset first so that only the selected side ends up filled;
        ' because everything is rebuilt from current control values, running twice on one radio
        ' change (the old and new buttons both raise CheckedChanged) gives the same result.
        LabelTL.Text = "" : LabelTR.Text = "" : LabelBL.Text = "" : LabelBR.Text = ""
        LabelNLT.Text = "" : LabelNLB.Text = "" : LabelNRT.Text = "" : LabelNRB.Text = ""
        LabelNTL.Text = "" : LabelNTR.Text = "" : LabelNBL.Text = "" : LabelNBR.Text = ""

        ' Unchecking and then checking these boxes raises CheckBoxLT_CheckedChanged each time,
        ' which recomputes the number labels cleared above.
        CheckBoxLT.Checked = False : CheckBoxLB.Checked = False
        CheckBoxRT.Checked = False : CheckBoxRB.Checked = False
        CheckBoxTL.Checked = False : CheckBoxTR.Checked = False
        CheckBoxBL.Checked = False : CheckBoxBR.Checked = False
        CheckBoxLT.Enabled = False : CheckBoxLB.Enabled = False
        CheckBoxRT.Enabled = False : CheckBoxRB.Enabled = False
        CheckBoxTL.Enabled = False : CheckBoxTR.Enabled = False
        CheckBoxBL.Enabled = False : CheckBoxBR.Enabled = False

        ' Each side fills its two corner labels with the symbol text, enables and checks only its
        ' own pair of boxes, and shows the preview with or without the circle according to
        ' CheckBox1; for example, side R with CheckBox1 on shows DanmenCR and sets LabelTR and
        ' LabelBR.
        If RadioButtonL.Checked = True Then
            LabelTL.Text = TextBoxKigo.Text
            LabelBL.Text = TextBoxKigo.Text
            CheckBoxLT.Enabled = True : CheckBoxLB.Enabled = True
            CheckBoxLT.Checked = True : CheckBoxLB.Checked = True
            If CheckBox1.Checked = True Then
                PictureBox1.Image = My.Resources.DanmenCL
            Else
                PictureBox1.Image = My.Resources.DanmenNL
            End If
        End If

        If RadioButtonR.Checked = True Then
            LabelTR.Text = TextBoxKigo.Text
            LabelBR.Text = TextBoxKigo.Text
            CheckBoxRT.Enabled = True : CheckBoxRB.Enabled = True
            CheckBoxRT.Checked = True : CheckBoxRB.Checked = True
            If CheckBox1.Checked = True Then
                PictureBox1.Image = My.Resources.DanmenCR
            Else
                PictureBox1.Image = My.Resources.DanmenNR
            End If

        End If

        ' Top and bottom reuse the same corner labels as left and right but drive the TL/TR and
        ' BL/BR box pairs.
        If RadioButtonT.Checked = True Then
            LabelTL.Text = TextBoxKigo.Text
            LabelTR.Text = TextBoxKigo.Text
            CheckBoxTL.Enabled = True : CheckBoxTR.Enabled = True
            CheckBoxTL.Checked = True : CheckBoxTR.Checked = True
            If CheckBox1.Checked = True Then
                PictureBox1.Image = My.Resources.DanmenCT
            Else
                PictureBox1.Image = My.Resources.DanmenNT
            End If
        End If

        If RadioButtonB.Checked = True Then
            LabelBL.Text = TextBoxKigo.Text
            LabelBR.Text = TextBoxKigo.Text
            CheckBoxBL.Enabled = True : CheckBoxBR.Enabled = True
            CheckBoxBL.Checked = True : CheckBoxBR.Checked = True
            If CheckBox1.Checked = True Then
                PictureBox1.Image = My.Resources.DanmenCB
            Else
                PictureBox1.Image = My.Resources.DanmenNB
            End If
        End If

    End Sub

    'CheckBox変更時の番号表示
    Private Sub CheckBoxLT_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxLT.CheckedChanged, _
                                                                                                       CheckBoxLB.CheckedChanged, _
                                                                                                       CheckBoxRT.CheckedChanged, _
                                                                                                       CheckBoxRB.CheckedChanged, _
                                                                                                       CheckBoxTL.CheckedChanged, _
                                                                                                       CheckBoxTR.CheckedChanged, _
                                                                                                       CheckBoxBL.CheckedChanged, _
                                                                                                       CheckBoxBR.CheckedChanged

        ' Numbers are assigned per side: with both boxes checked the first is 1 and the second is
        ' 2, and with one checked that one is 1; for example, only CheckBoxLB checked gives an
        ' empty LabelNLT and a LabelNLB of 1.
        LabelNLT.Text = "" : LabelNLB.Text = "" : LabelNRT.Text = "" : LabelNRB.Text = ""
        LabelNTL.Text = "" : LabelNTR.Text = "" : LabelNBL.Text = "" : LabelNBR.Text = ""

        'Left
        If CheckBoxLT.Checked = True And CheckBoxLB.Checked = True Then
            LabelNLT.Text = "1"
            LabelNLB.Text = "2"
        ElseIf CheckBoxLT.Checked = True And CheckBoxLB.Checked = False Then
            LabelNLT.Text = "1"
            LabelNLB.Text = ""
        ElseIf CheckBoxLT.Checked = False And CheckBoxLB.Checked = True Then
            LabelNLT.Text = ""
            LabelNLB.Text = "1"
        ElseIf CheckBoxLT.Checked = False And CheckBoxLB.Checked = False And RadioButtonL.Checked = True Then
            LabelNLT.Text = "1"
            LabelNLB.Text = "2"
        End If

        'Right
        If CheckBoxRT.Checked = True And CheckBoxRB.Checked = True Then
            LabelNRT.Text = "1"
            LabelNRB.Text = "2"
        ElseIf CheckBoxRT.Checked = True And CheckBoxRB.Checked = False Then
            LabelNRT.Text = "1"
            LabelNRB.Text = ""
        ElseIf CheckBoxRT.Checked = False And CheckBoxRB.Checked = True Then
            LabelNRT.Text = ""
            LabelNRB.Text = "1"
        ElseIf CheckBoxRT.Checked = False And CheckBoxRB.Checked = False And RadioButtonR.Checked = True Then
            LabelNRT.Text = "1"
            LabelNRB.Text = "2"
        End If

        'Bottom
        If CheckBoxBL.Checked = True And CheckBoxBR.Checked = True Then
            LabelNBL.Text = "1"
            LabelNBR.Text = "2"
        ElseIf CheckBoxBL.Checked = True And CheckBoxBR.Checked = False Then
            LabelNBL.Text = "1"
            LabelNBR.Text = ""
        ElseIf CheckBoxBL.Checked = False And CheckBoxBR.Checked = True Then
            LabelNBL.Text = ""
            LabelNBR.Text = "1"
        ElseIf CheckBoxBL.Checked = False And CheckBoxBR.Checked = False And RadioButtonB.Checked = True Then
            LabelNBL.Text = "1"
            LabelNBR.Text = "2"
        End If

        'Top
        If CheckBoxTL.Checked = True And CheckBoxTR.Checked = True Then
            LabelNTL.Text = "1"
            LabelNTR.Text = "2"
        ElseIf CheckBoxTL.Checked = True And CheckBoxTR.Checked = False Then
            LabelNTL.Text = "1"
            LabelNTR.Text = ""
        ElseIf CheckBoxTL.Checked = False And CheckBoxTR.Checked = True Then
            LabelNTL.Text = ""
            LabelNTR.Text = "1"
        ElseIf CheckBoxTL.Checked = False And CheckBoxTR.Checked = False And RadioButtonT.Checked = True Then
            LabelNTL.Text = "1"
            LabelNTR.Text = "2"
        End If

    End Sub

    'Button click時の動作
    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click

        ' Each pair fills Type with its first position and Type2 with its second; the radio
        ' handler enables only one pair, and if several were checked the later assignments would
        ' win (LT over TL over RT over BL).
        Dim Type As String = "" : Dim Type2 As String = ""
        If CheckBoxBL.Checked = True Then Type = "BL"
        If CheckBoxBR.Checked = True Then Type2 = "BR"
        If CheckBoxRT.Checked = True Then Type = "RT"
        If CheckBoxRB.Checked = True Then Type2 = "RB"
        If CheckBoxTL.Checked = True Then Type = "TL"
        If CheckBoxTR.Checked = True Then Type2 = "TR"
        If CheckBoxLT.Checked = True Then Type = "LT"
        If CheckBoxLB.Checked = True Then Type2 = "LB"

        ' With nothing to insert, the form stays open so the selection can be corrected.
        If Type = "" And Type2 = "" Then
            IxveNia.SolneviaEditorInput.SolneviaMessage.CriticalMessage("記号が一つも選択されていません")
            Exit Sub
        End If

        Dim LayerName As String
        ' With the current-layer option, an empty layer name is passed on and the combo box is set
        ' to CLAYER, so that value is what gets remembered below.
        If CheckBoxClyr.Checked = True Then
            LayerName = ""
            ComboBoxLyr.Text = adds.SysVar.SysVarString("CLAYER")
        Else
            LayerName = ComboBoxLyr.Text
        End If

        ' Rotation is the angle, measured about the Z axis, from the X axis to the UCS X axis
        ' converted to WCS; for example, a UCS turned 90 degrees about Z gives a Normal of (0,1,0)
        ' and a Rotation of pi/2, so the symbols follow the UCS.
        Dim V As New Autodesk.AutoCAD.Geometry.Vector3d(1.0, 0.0, 0.0)

        Dim Normal As Autodesk.AutoCAD.Geometry.Vector3d = adds.Tools.UcsToWcs(V)

        ' V is set again to the X axis to serve as the reference direction for GetAngleTo.
        V = New Autodesk.AutoCAD.Geometry.Vector3d(1.0, 0.0, 0.0)

        Dim Rotation As Double = V.GetAngleTo(Normal, Autodesk.AutoCAD.Geometry.Vector3d.ZAxis)

        Dim Kigo As String = TextBoxKigo.Text

        Dim WithCircle As Boolean = CheckBox1.Checked

        Try

            ' The form is hidden so points can be picked in the drawing; the Finally block shows
            ' it again whether picking succeeds, is declined or throws.
            Me.Hide()

            Dim Pnt As New Autodesk.AutoCAD.Geometry.Point3d(0.0, 0.0, 0.0)
            Dim Pnt2 As New Autodesk.AutoCAD.Geometry.Point3d(0.0, 0.0, 0.0)

            ' A single code, for example "" & "LB" giving "LB", produces one prompt and one
            ' insert; declining the prompt inserts nothing.
            If Type = "" Or Type2 = "" Then
                If IxveNia.SolneviaEditorInput.SolneviaPrompt.GetPoint("記号 1 の挿入点を指定", Pnt) = True Then
                    InsertKigo(Type & Type2, Pnt, LayerName, Rotation, Kigo, WithCircle)
                End If
            End If

            ' For a pair, the second point is picked with a rubber band from the first; if that
            ' prompt is declined, the first symbol stays in the drawing alone.
            If Type <> "" And Type2 <> "" Then
                If IxveNia.SolneviaEditorInput.SolneviaPrompt.GetPoint("記号 1 の挿入点を指定", Pnt) = True Then
                    InsertKigo(Type, Pnt, LayerName, Rotation, Kigo, WithCircle)
                    If IxveNia.SolneviaEditorInput.SolneviaPrompt.GetPointRubberBandArea("記号 2 の挿入点を指定", Pnt, Pnt2) = True Then
                        InsertKigo(Type2, Pnt2, LayerName, Rotation, Kigo, WithCircle)
                    End If
                End If
            End If

            Autodesk.AutoCAD.ApplicationServices.Application.UpdateScreen()

            ' This is reached only if no exception escaped from the prompts or inserts above, so a
            ' failed run leaves the remembered layer unchanged.
            Dim AdsReg As adds.AcadRegistry = adds.AcadRegistry.GetInstance  'レジストリクラスの初期化
            AdsReg.SetEnv("DKigo_Layer", ComboBoxLyr.Text)

        Catch ex As Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.AcadMessage("「断面記号」を挿入できません")
        Finally
            Me.Show()
        End Try

    End Sub

    ''' <summary>
    ''' Inserts one section-mark block for a two-letter position code: B and T codes use Xsec, L and
    ''' R codes use Ysec, and the flags select the flip parameters (Invert1 for BL, BR, LT, LB and
    ''' Invert2 for BR, TR, RB, LB); any other code leaves Block empty and both flags false.
    ''' </summary>
    Private Sub InsertKigo(ByVal Type As String, ByVal Pnt As Autodesk.AutoCAD.Geometry.Point3d, ByVal LayerName As String, ByVal Rotation As Double, ByVal Kigo As String, ByVal WithCircle As Boolean)

        Dim Invert1 As Boolean = False
        Dim Invert2 As Boolean = False

        Dim Block As String = ""
        ' Because Option Compare Text is on, these code matches and the other string comparisons
        ' in the file ignore letter case.
        Select Case Type
            Case "BL"
                Block = "Xsec"
                Invert1 = True
                Invert2 = False
            Case "BR"
                Block = "Xsec"
                Invert1 = True
                Invert2 = True
            Case "TL"
                Block = "Xsec"
                Invert1 = False
                Invert2 = False
            Case "TR"
                Block = "Xsec"
                Invert1 = False
                Invert2 = True
            Case "RT"
                Block = "Ysec"
                Invert1 = False
                Invert2 = False
            Case "RB"
                Block = "Ysec"
                Invert1 = False
                Invert2 = True
            Case "LT"
                Block = "Ysec"
                Invert1 = True
                Invert2 = False
            Case "LB"
                Block = "Ysec"
                Invert1 = True
                Invert2 = True
        End Select

        ' Non-annotative symbols are scaled by DIMSCALE, so a value of 50 gives an insert at scale
        ' 50; with DIMANNO set to 1, the _A variant is used at scale 1 and marked annotative, so
        ' Xsec becomes Xsec_A.
        Dim Scale As Double = adds.SysVar.SysVarDouble("DIMSCALE")
        Dim Anno As Boolean = False

        If adds.SysVar.SysVarInteger("DIMANNO") = 1 Then
            Block &= "_A"
            Scale = 1.0
            Anno = True
        End If

        ' If the block is not defined in the drawing, a DWG file of that name is searched for, and
        ' Block then holds what FindFile returned, which InsertBlk receives in place of the block
        ' name; a Nothing result ends the insert with a message.
        If adds.Tools.GetBlockId(Block).IsNull = True Then
            Block = adds.Tools.FindFile(Block & ".DWG")
            If IsNothing(Block) = True Then
                IxveNia.SolneviaEditorInput.SolneviaMessage.AcadMessage("「断面記号」のファイルが見つかりません")
                Exit Sub
            End If
        End If

        Try

            ' The point from the prompt is converted from UCS to WCS before insertion, matching
            ' the rotation that was already computed in WCS terms.
            Pnt = adds.Tools.UcsToWcs(Pnt)
            Dim Id As Autodesk.AutoCAD.DatabaseServices.ObjectId = adds.Tools.InsertBlk(Block, Pnt, _
                                                                                        adds.Tools.IsPaperSpace, _
                                                                                        LayerName, Scale, _
                                                                                        Rotation)
            ' Annotative state, attribute text and dynamic parameters are set in turn on the new
            ' reference through its returned Id.
            adds.Tools.SetBlockAnno(Id, Anno)
            adds.Tools.ChangeAttVal(Id, Kigo)

            ' The visibility parameter selects the variant with or without the circle, matching
            ' the preview image and the CheckBox1 choice.
            If WithCircle = True Then
                adds.Tools.SetPara(Id, "可視", "○あり")
            Else
                adds.Tools.SetPara(Id, "可視", "○なし")
            End If

            ' Flip parameters are written only when a flag is true; otherwise the parameter keeps
            ' the value the block defines.
            If Invert1 = True Then adds.Tools.SetPara(Id, "反転1", 1)
            If Invert2 = True Then adds.Tools.SetPara(Id, "反転2", 1)

        Catch ex As Exception
            ' Errors are reported here and not rethrown, so ButtonOK_Click continues to the next
            ' prompt and still saves the layer.
            IxveNia.SolneviaEditorInput.SolneviaMessage.AcadMessage("「断面記号」を挿入できません")
        End Try

    End Sub

End Class
