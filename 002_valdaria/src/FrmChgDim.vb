' A Windows Forms dialog that changes the look of AutoCAD dimensions. It sets the arrowhead on
' each side, hides extension and dimension lines, puts bracket characters around the text, adds
' overline or underline, and picks the thousands separator. On load it stacks four picture boxes
' into one preview and takes the suppression choices from the current dimension system variables.
' FormRedraw swaps the preview images whenever a choice changes. ButtonOK_Click hides the dialog,
' takes the picked dimensions and applies every setting to each one in one transaction, then shows
' the dialog again or closes it. The separator is read from and written to the current user's
' regional settings in the registry.
Option Compare Text
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Interop
Imports System.Runtime.InteropServices
Imports IxveNia.SolneviaEditorInput
Imports adds
Public Class FrmChgDim
    ''' <summary>
    ''' Snapshots of dimension system variables taken in FrmChgDim_Load. Only DIMSE1, DIMSE2, DIMSD1
    ''' and DIMSD2 are used to set the initial radio buttons.
    ''' </summary>
    Dim DIMSE1 As Integer
    Dim DIMSE2 As Integer
    Dim DIMBLK1 As String
    Dim DIMBLK2 As String
    Dim DIMSD1 As Integer
    Dim DIMSD2 As Integer
    Dim DIMTOFL As Integer
    Dim DIMSAH As Integer
    Dim DIMASZ As Double
    Private Sub FrmChgDim_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Each picture box is parented to the one before it so a transparent background shows its
        ' parent's image. This chain makes the four images overlap into one preview, all at the
        ' parent's origin.
        Dim1L.Parent = DIM0
        Dim1L.BackColor = Color.Transparent
        Dim1L.Location = New Point(0, 0)

        Dim1R.Parent = Dim1L
        Dim1R.BackColor = Color.Transparent
        Dim1R.Location = New Point(0, 0)

        Dim2L.Parent = Dim1R
        Dim2L.BackColor = Color.Transparent
        Dim2L.Location = New Point(0, 0)

        Dim2R.Parent = Dim2L
        Dim2R.BackColor = Color.Transparent
        Dim2R.Location = New Point(0, 0)

        DIMSE1 = SysVar.SysVarInteger("DIMSE1")
        DIMSE2 = SysVar.SysVarInteger("DIMSE2")
        DIMBLK1 = SysVar.SysVarString("DIMBLK1")
        DIMBLK2 = SysVar.SysVarString("DIMBLK2")
        DIMSD1 = SysVar.SysVarInteger("DIMSD1")
        DIMSD2 = SysVar.SysVarInteger("DIMSD2")
        DIMTOFL = SysVar.SysVarInteger("DIMTOFL")
        DIMSAH = SysVar.SysVarInteger("DIMSAH")
        DIMASZ = SysVar.SysVarDouble("DIMASZ")

        ' The dimension-line option shows as suppressed only when both DIMSD1 and DIMSD2 are 1.
        ' Any other mix starts as not suppressed.
        If DIMSD1 = 1 And DIMSD2 = 1 Then
            DIMSDButton1.Checked = True
        Else
            DIMSDButton0.Checked = True
        End If

        If DIMSE1 = 1 Then
            DIMSE1Button1.Checked = True
        Else
            DIMSE1Button0.Checked = True
        End If

        If DIMSE2 = 1 Then
            DIMSE2Button1.Checked = True
        Else
            DIMSE2Button0.Checked = True
        End If

        ' Both sides start on the dot arrowhead whatever the drawing's DIMBLK1 and DIMBLK2 hold. A
        ' change in Checked raises CheckedChanged, so the handler below redraws the preview.
        DotButtonL.Checked = True
        DotButtonR.Checked = True
    End Sub

    ''' <summary>
    ''' Picks each preview layer from the current choices. DIMwhite serves as the blank image for a
    ''' hidden element.
    ''' </summary>
    Private Sub FormRedraw()
        If DIMSDButton1.Checked = True Then
            DIM0.Image = My.Resources.DIMwhite
        Else
            DIM0.Image = My.Resources.DIM0
        End If

        If DIMSE1Button1.Checked = True Then
            Dim1L.Image = My.Resources.DIMwhite
        Else
            Dim1L.Image = My.Resources.DIM1L
        End If

        If DIMSE2Button1.Checked = True Then
            Dim1R.Image = My.Resources.DIMwhite
        Else
            Dim1R.Image = My.Resources.DIM1R
        End If

        ' These are separate Ifs, not ElseIf. Because the buttons share a radio group, at most one
        ' sets the image, and if none is checked the image stays as it was.
        If DotButtonL.Checked = True Then
            Dim2L.Image = My.Resources.DIM2L
        End If
        If ArrowButtonL.Checked = True Then
            Dim2L.Image = My.Resources.DIM3L
        End If
        If NoneButtonL.Checked = True Then
            Dim2L.Image = My.Resources.DIMwhite
        End If

        If DotButtonR.Checked = True Then
            Dim2R.Image = My.Resources.DIM2R
        End If
        If ArrowButtonR.Checked = True Then
            Dim2R.Image = My.Resources.DIM3R
        End If
        If NoneButtonR.Checked = True Then
            Dim2R.Image = My.Resources.DIMwhite
        End If
    End Sub

    ''' <summary>
    ''' In WinForms a radio button also raises CheckedChanged when it loses its check. So watching
    ''' one button of each suppression pair, and two of each three-way arrow group, catches every
    ''' real change, including a switch to None.
    ''' </summary>
    Private Sub DotButtonL_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ArrowButtonL.CheckedChanged, DotButtonL.CheckedChanged, DIMSE1Button0.CheckedChanged, DotButtonR.CheckedChanged, ArrowButtonR.CheckedChanged, DIMSDButton0.CheckedChanged, DIMSE2Button0.CheckedChanged
        FormRedraw()
    End Sub

    ''' <summary>
    ''' Maps the chosen closing bracket to its opening partner for the preview and for
    ''' ButtonOK_Click. For example ")" gives "(", so text "&lt;&gt;" becomes "(&lt;&gt;)". "|"
    ''' pairs with itself, and any other text clears the opening side.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        Select Case ComboBox1.Text
            Case ")"
                Label2.Text = "("
            Case ">"
                Label2.Text = "<"
            Case "]"
                Label2.Text = "["
            Case "|"
                Label2.Text = "|"
            Case "}"
                Label2.Text = "{"
            Case "】"
                Label2.Text = "【"
            Case Else
                Label2.Text = ""
        End Select
    End Sub

    ''' <summary>
    ''' Updates only the preview: TopLine stands in for the overline, and a bold 12-point font with
    ''' underline for the underline.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxO.CheckedChanged, CheckBoxU.CheckedChanged
        If CheckBoxO.Checked = True Then
            TopLine.Visible = True
        Else
            TopLine.Visible = False
        End If

        If CheckBoxU.Checked = True Then
            Label5.Font = New Font(Me.Font.Name, 12, FontStyle.Bold Or FontStyle.Underline)
        Else
            Label5.Font = New Font(Me.Font.Name, 12, FontStyle.Bold)
        End If
    End Sub

    Private Sub RadioButton13_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton13.CheckedChanged
        ' GetThousandSep returns Nothing when the registry read fails. VB compares Nothing as an
        ' empty string, so this test is true and the prompt still appears.
        If RadioButton13.Checked = True And GetThousandSep() <> "," Then
            Dim btn As MsgBoxResult
            btn = MsgBox("Windows のコントロールパネルの設定（数値の桁区切りの記号）を変えます。" & Chr(13) & "図面を保存し AutoCAD を終わらせてから、もう一度起動してください。" & Chr(13) & Chr(13) & "よろしいですか？", MsgBoxStyle.YesNo)
            If btn = MsgBoxResult.No Then
                ' Checking RadioButton15 unchecks this button and raises this handler again with
                ' Checked False, which does nothing. The preview goes back to the plain number.
                RadioButton15.Checked = True
                Label5.Text = "314159"
                Exit Sub
            End If
            ' Answering Yes keeps the dialog open. The registry is written only from
            ' ButtonOK_Click.
        End If
        If RadioButton13.Checked = True Then
            Label5.Text = "314,159"
        End If
    End Sub

    ''' <summary>
    ''' Same flow as RadioButton13_CheckedChanged, for a space separator.
    ''' </summary>
    Private Sub RadioButton14_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton14.CheckedChanged
        If RadioButton14.Checked = True And GetThousandSep() <> " " Then
            Dim btn As MsgBoxResult
            btn = MsgBox("Windows のコントロールパネルの設定（数値の３桁区切りの記号）を変えます。" & Chr(13) & _
                         "図面を保存し AutoCAD を終わらせてから、もう一度起動してください。" & Chr(13) & _
                         "よろしいですか？", MsgBoxStyle.YesNo)
            If btn = MsgBoxResult.No Then
                RadioButton15.Checked = True
                Label5.Text = "314159"
                Exit Sub
            End If
        End If
        If RadioButton14.Checked = True Then
            Label5.Text = "314 159"
        End If
    End Sub

    Private Sub RadioButton15_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton15.CheckedChanged
        If RadioButton15.Checked = True Then
            Label5.Text = "314159"
        End If
    End Sub

    ''' <summary>
    ''' The form is hidden so the user can pick in the drawing. Every picked dimension is changed
    ''' inside one transaction that is committed only after the whole loop has run.
    ''' </summary>
    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Dim sSet() As ObjectId = Nothing
        Me.Hide()
        Dim acCurDb As Database
        acCurDb = HostApplicationServices.WorkingDatabase

        ' The filter is an OR group that holds one entity type, so on-screen picking accepts
        ' DIMENSION entities only.
        Dim aTV(2) As TypedValue
        aTV(0) = New TypedValue(DxfCode.Operator, "<or")
        aTV(1) = New TypedValue(DxfCode.Start, "DIMENSION")
        aTV(2) = New TypedValue(DxfCode.Operator, "or>")
        Dim oSelFilter As TypedValue() = (aTV)

        Dim acTrans As Transaction = acCurDb.TransactionManager.StartTransaction
        Try

            ' When this call returns more than zero, the set it fills is used and its count is
            ' echoed. Otherwise the user is asked to pick on screen.
            If IxveNia.SolneviaLibrary.SolneviaLibrary.SolneviaGetSelectedSSet(sSet, 1) > 0 Then
                Call SolneviaMessage.AcadMessage("認識された数: " & sSet.Count & Chr(13))
            Else
                sSet = Tools.SelectOnScreen(oSelFilter, "寸法を選択")
            End If
            If IsNothing(sSet) = False Then
                Dim MyObjectId As ObjectId
                Dim MyEnt As Entity
                For Each MyObjectId In sSet
                    MyEnt = acTrans.GetObject(MyObjectId, OpenMode.ForRead)
                    ' A pre-selected set is not filtered, so entities that are not dimensions are
                    ' skipped here.
                    If TypeOf MyEnt Is Dimension Then
                        MyEnt.UpgradeOpen()
                        With CType(MyEnt, Dimension)
                            ' If either side uses a plain arrow, DimSah and DimBlk are cleared
                            ' first. Any side branch below then sets DimSah True again.
                            If ArrowButtonR.Checked = True Or ArrowButtonL.Checked = True Then
                                .DimSah = False
                                .DimBlk = ObjectId.Null
                            End If
                            ' The right side is handled before the left. When both set DimAsz, the
                            ' left one wins: dot on the right and arrow on the left gives 2.5, not
                            ' 0.7. "None" leaves DimAsz unchanged.
                            If DotButtonR.Checked = True Then
                                .DimSah = True
                                .DimAsz = 0.7
                                .DimBlk2 = GetArrowObjectId("_DotSmall")
                            ElseIf ArrowButtonR.Checked = True Then
                                .DimSah = True
                                .DimAsz = 2.5
                                .DimBlk2 = ObjectId.Null
                            ElseIf NoneButtonR.Checked = True Then
                                .DimSah = True
                                .DimBlk2 = GetArrowObjectId("_NONE")
                            End If
                            If DotButtonL.Checked = True Then
                                .DimSah = True
                                .DimAsz = 0.7
                                .DimBlk1 = GetArrowObjectId("_DotSmall")
                            ElseIf ArrowButtonL.Checked = True Then
                                .DimSah = True
                                .DimAsz = 2.5
                                .DimBlk1 = ObjectId.Null
                            ElseIf NoneButtonL.Checked = True Then
                                .DimSah = True
                                .DimBlk1 = GetArrowObjectId("_NONE")
                            End If

                            ' Dimse1 and Dimse2 suppress the first and second extension lines,
                            ' each taken from its own radio pair.
                            If DIMSE2Button1.Checked = True Then
                                .Dimse2 = True
                            Else
                                .Dimse2 = False
                            End If

                            If DIMSE1Button1.Checked = True Then
                                .Dimse1 = True
                            Else
                                .Dimse1 = False
                            End If

                            ' One choice drives both dimension-line halves together, matching how
                            ' FrmChgDim_Load reads them.
                            If DIMSDButton1.Checked = True Then
                                .DimSd1 = True
                                .DimSd2 = True
                            Else
                                .DimSd1 = False
                                .DimSd2 = False
                            End If

                            ' An empty override shows the measured value. Writing "<>" makes that
                            ' placeholder explicit so the bracket logic below can find it.
                            If Len(.DimensionText) = 0 Then
                                .DimensionText = "<>"
                            End If

                            ' Option Compare Text makes this match case-insensitively. Leading
                            ' prefixes are removed three characters at a time, so "%%U%%O" is
                            ' removed whole.
                            While Mid(.DimensionText, 1, 3) Like "%%U" Or Mid(.DimensionText, 1, 3) Like "%%O"
                                .DimensionText = Mid(.DimensionText, 4)
                            End While

                            ' When "<>" is present the text is rebuilt from the brackets and
                            ' placeholder alone. For example "R<>mm" with ")" becomes "(<>)", and
                            ' with no bracket it becomes "<>". Override text without "<>" is only
                            ' wrapped.
                            If InStr(.DimensionText, "<>") > 0 Then
                                If Len(ComboBox1.Text) > 0 Then
                                    .DimensionText = Label2.Text & "<>" & ComboBox1.Text
                                Else
                                    .DimensionText = "<>"
                                End If
                            Else
                                If Len(ComboBox1.Text) > 0 Then
                                    .DimensionText = Label2.Text & .DimensionText & ComboBox1.Text
                                End If
                            End If

                            ' The overline code goes on first and the underline in front of it,
                            ' giving "%%U%%O…". The strip loop above removes both on the next run,
                            ' so codes do not pile up.
                            If CheckBoxO.Checked = True Or CheckBoxU.Checked = True Then
                                If CheckBoxO.Checked = True Then
                                    .DimensionText = "%%O" & .DimensionText
                                End If
                                If CheckBoxU.Checked = True Or CheckBoxU.Checked = True Then
                                    .DimensionText = "%%U" & .DimensionText
                                End If
                            End If

                            ' Dimlunit 6 makes the dimension format its numbers from the Windows
                            ' regional settings, which is why the separator is written to the
                            ' registry. Dimlunit 2 is plain decimal. The registry write repeats
                            ' for each dimension in the set.
                            If RadioButton13.Checked = True Then
                                SetThousandSep(",")
                                .Dimlunit = 6
                            End If

                            If RadioButton14.Checked = True Then
                                SetThousandSep(" ")
                                .Dimlunit = 6
                            End If

                            If RadioButton15.Checked = True Then
                                .Dimlunit = 2
                            End If
                        End With
                    End If
                Next
                ' Commit and redraw happen only when a set was obtained. With no set, the
                ' transaction is disposed without a commit.
                acTrans.Commit()
                Application.UpdateScreen()

            End If

        Catch ex As System.Exception
            ' Any failure undoes every change made in this pass, not just the current dimension.
            acTrans.Abort()
            SolneviaMessage.ErrMessage(ex, "")
        Finally
            If Not acTrans Is Nothing Then
                acTrans.Dispose()
            End If
        End Try

        ' No selection, for example a cancelled pick, closes the dialog. Otherwise it comes back
        ' so more dimensions can be changed with the same settings.
        If IsNothing(sSet) = True Then
            Me.Close()
        Else
            Me.Show()
        End If

    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Setting DIMBLK to a named arrowhead makes AutoCAD load that arrow block into the drawing, so
    ''' the lookup that follows can find it. If the lookup throws, ObjectId.Null is returned. The
    ''' user's DIMBLK is restored in Finally in every case.
    ''' </summary>
    Private Shared Function GetArrowObjectId(ByVal newArrName As String) As ObjectId
        GetArrowObjectId = ObjectId.Null
        Dim mDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim mDB As Database = mDoc.Database
        Dim oldArrName As String = TryCast(Application.GetSystemVariable("DIMBLK"), String)
        Application.SetSystemVariable("DIMBLK", newArrName)
        Try
            GetArrowObjectId = Tools.GetBlockId(newArrName)
        Catch ex As System.Exception
        Finally
            Application.SetSystemVariable("DIMBLK", oldArrName)
        End Try
    End Function

    ''' <summary>
    ''' Reads sThousand from HKCU\Control Panel\International. It reports an error and returns
    ''' Nothing if the key cannot be opened or reading it throws.
    ''' </summary>
    Friend Shared Function GetThousandSep() As String
        Try
            Dim key As Microsoft.Win32.RegistryKey
            key = My.Computer.Registry.CurrentUser.OpenSubKey("Control Panel\International")
            If IsNothing(key) = False Then
                Dim value As String
                value = key.GetValue("sThousand")
                key.Close()
                GetThousandSep = value
            Else
                SolneviaMessage.ErrMessage("レジストリから sThousand を取得できません")
                GetThousandSep = Nothing
            End If

        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("レジストリから sThousand を取得できません")
            GetThousandSep = Nothing
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Opens the same key for writing and sets sThousand. A failure is reported but not rethrown,
    ''' so ButtonOK_Click carries on with the dimension edits.
    ''' </summary>
    Friend Shared Sub SetThousandSep(ByVal ThousandSep As String)
        Try
            Dim key As Microsoft.Win32.RegistryKey
            key = My.Computer.Registry.CurrentUser.OpenSubKey("Control Panel\International", True)
            If IsNothing(key) = False Then
                key.SetValue("sThousand", ThousandSep)
                key.Close()
            Else
                SolneviaMessage.ErrMessage("レジストリ sThousand に書き込めません")
            End If
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("レジストリ sThousand に書き込めません")
        Finally
        End Try
    End Sub
End Class
