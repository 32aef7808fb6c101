' Adds a custom tab to the CAD Options dialog, fills it from stored per-profile flags and system
' variables, and writes the user's choices back when the dialog's OK action runs. AddTabDialog
' subscribes TabHandler to DisplayingOptionDialog, and each time the dialog opens a new instance
' is built and registered with its own OnOk. The Load handler turns stored "1" values into checked
' boxes and picks a template radio button from the current QNEW template path, while the
' CheckedChanged handlers keep labels, panels, previews and the template text box in step. Option
' Compare Text makes every "=" and Like string test here case-insensitive.
Option Compare Text
#Region " Imports "

Imports System.Windows.Forms
Imports acdb = Autodesk.AutoCAD.DatabaseServices
Imports acge = Autodesk.AutoCAD.Geometry
Imports acap = Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports actr = Autodesk.AutoCAD.GraphicsInterface.TransientManager
Imports adds
Imports actw = Autodesk.AutoCAD.Windows
Imports IxveNia.SolneviaEditorInput.SolneviaMessage
Imports System.IO

#End Region
Public Class ControlOptions

    ''' <summary>
    ''' Shared by Load, which reads the flags, and OnOk, which writes them, so both see the same
    ''' per-profile values.
    ''' </summary>
    Dim AcadReg As AcadRegistry = AcadRegistry.GetInstance

    ''' <summary>
    ''' Does nothing unless CheckBoxOK is checked. All steps share one Try, so any exception is
    ''' reported through ErrMessage and every later step is skipped. Unchecking writes "2", and Load
    ''' treats any value other than "1" as unchecked.
    ''' </summary>
    Public Sub OnOk() '1
        If CheckBoxOK.Checked = True Then
            Try
                If CheckBoxUseAddmenu.Checked = True Then
                    AcadReg.SetEnvA("adds_UseAddmenu", "1")
                    Call CheckAddMenu(True)
                Else
                    AcadReg.SetEnvA("adds_UseAddmenu", "2")
                End If

                '2次元・3次元シート・モデル設定コマンド

                'adds 1		0		0
                'adds_A 0		1		1   (adds 0.5 と adds_A 1	は ペア)

                Dim FlgDIMANNO As Boolean = False
                ' The annotative conversion is offered only when the check box disagrees with the
                ' drawing. For example, if the box is checked and DIMANNO is 0, SetDwgAnno(True)
                ' runs; if both already agree, nothing is asked.
                If SysVar.SysVarInteger("DIMANNO") = 1 Then FlgDIMANNO = True

                If CheckBoxAnno.Checked = True Then
                    AcadReg.SetEnvA("adds_UseAnno", "1")
                    'adds_Aが選択された
                    If FlgDIMANNO = False Then
                        Call SetDwgAnno(True)
                    End If
                Else
                    AcadReg.SetEnvA("adds_UseAnno", "0")
                    'addsが選択された
                    If FlgDIMANNO = True Then
                        Call SetDwgAnno(False)
                    End If
                End If

                'ここで変数に値を設定する（セッション変数)
                Tools.AcadQNewTemplateFile = TextBoxTemplateFile.Text
                ' Only the Model radio button gives 0; Layout, or neither checked, gives 1.
                If RadioButtonModel.Checked = True Then
                    SysVar.SysVarInteger("SAVEFIDELITY") = 0
                Else
                    SysVar.SysVarInteger("SAVEFIDELITY") = 1
                End If

                ' Flg becomes True only when the ribbon is off and the stored toolbar and menu bar
                ' flags, written by an earlier OK rather than taken from the current check boxes,
                ' are both "1". The classic workspace is then chosen and the whole toolbar and
                ' menu bar block below is skipped, so those two flags keep their old values.
                Dim Flg As Boolean = False
                If CheckBoxRibbon.Checked = True Then
                    AcadReg.SetEnvA("adds_UseRibbon", "1")
                    SysVar.SysVarString("WSCURRENT") = "アドメニュー"
                Else
                    AcadReg.SetEnvA("adds_UseRibbon", "0")
                    If AcadReg.GetEnvA("adds_UseToolbar") = "1" And AcadReg.GetEnvA("adds_UseMenubar") = "1" Then
                        SysVar.SysVarString("WSCURRENT") = "アドメニュー クラッシック"
                        Flg = True
                    End If

                End If

                ' Every toolbar in the "adds" menu group is hidden first, so only the fixed set of
                ' eight is shown again when the toolbar box is checked.
                If Flg = False Then
                    'ツールバー
                    Dim oApp = CType(Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication, Autodesk.AutoCAD.Interop.AcadApplication)
                    Dim oDwg As Autodesk.AutoCAD.Interop.AcadDocument = oApp.ActiveDocument
                    Dim oAdd As Autodesk.AutoCAD.Interop.AcadMenuGroup = oApp.MenuGroups.Item("adds")
                    Dim tbars As Autodesk.AutoCAD.Interop.AcadToolbars = oAdd.Toolbars
                    '※ブランクToolbarはないと考える。
                    For Each sTool As Autodesk.AutoCAD.Interop.AcadToolbar In tbars
                        sTool.Visible = False
                    Next

                    '表示
                    If CheckBoxToolbar.Checked = True Then
                        AcadReg.SetEnvA("adds_UseToolbar", "1")
                        tbars.Item("Adds_文字スタイル").Visible = True
                        tbars.Item("Adds_寸法スタイル").Visible = True
                        tbars.Item("Adds_表スタイル").Visible = True
                        tbars.Item("Adds_プロパティ").Visible = True
                        tbars.Item("Adds_標準").Visible = True
                        tbars.Item("Adds_作図").Visible = True
                        tbars.Item("Adds_編集").Visible = True
                        tbars.Item("Adds_画層管理").Visible = True
                    Else
                        AcadReg.SetEnvA("adds_UseToolbar", "0")
                    End If

                    'ADDLAYERSのはずしだったら？
                    Try
                        ' The ADDLAYERS toolbar is shown whatever the check box says. If that menu
                        ' group or toolbar cannot be found, the exception is swallowed and the
                        ' remaining steps still run.
                        tbars = oApp.MenuGroups.Item("ADDLAYERS").Toolbars
                        tbars.Item("Add_Layers").Visible = True
                    Catch ex As System.Exception
                    End Try

                    'メニューバー 必ず最後にする CADの再立ち上げでコマンドに戻らないため？
                    If CheckBoxMenubar.Checked = True Then
                        ' If MENUBAR cannot be set, the error is swallowed, but Finally still
                        ' records the flag, so the stored value follows the check box in either
                        ' case.
                        Try
                            SysVar.SysVarInteger("MENUBAR") = 1
                        Catch ex As Exception
                        Finally
                            AcadReg.SetEnvA("adds_UseMenubar", "1")
                        End Try

                    Else
                        Try
                            SysVar.SysVarInteger("MENUBAR") = 0
                        Catch ex As Exception
                        Finally
                            AcadReg.SetEnvA("adds_UseMenubar", "0")
                        End Try
                    End If
                End If

            Catch ex As Exception
                ErrMessage(ex, "アドメニュー オプション")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Each call adds another subscription. Calling it twice makes the tab appear twice, and each
    ''' RemoveTabDialog call removes only one subscription.
    ''' </summary>
    Public Shared Sub AddTabDialog()
        AddHandler Autodesk.AutoCAD.ApplicationServices.Application.DisplayingOptionDialog, AddressOf TabHandler
    End Sub

    Public Shared Sub RemoveTabDialog()
        RemoveHandler Autodesk.AutoCAD.ApplicationServices.Application.DisplayingOptionDialog, AddressOf TabHandler
    End Sub

    ''' <summary>
    ''' A new instance is made every time the dialog is displayed. OnOk is bound to that instance,
    ''' so it reads the controls the user just edited.
    ''' </summary>
    Private Shared Sub TabHandler(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.TabbedDialogEventArgs)
        Dim tabPage1 As New ControlOptions()
        e.AddTab("アドメニュー", New Autodesk.AutoCAD.ApplicationServices.TabbedDialogExtension(tabPage1, New Autodesk.AutoCAD.ApplicationServices.TabbedDialogAction(AddressOf tabPage1.OnOk)))
    End Sub

    ''' <summary>
    ''' The annotation check box is set before the template block. When that changes its state,
    ''' CheckBoxAnno_CheckedChanged switches Label2d and Label3d, and the template checks below
    ''' compare against those file names.
    ''' </summary>
    Private Sub ControlOptions_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Label1.Text = "現在のプロファイル " & Tools.AcadActiveProfileName & " で"

        If AcadReg.GetEnvA("adds_UseAddmenu") = "1" Then
            CheckBoxUseAddmenu.Checked = True
        Else
            CheckBoxUseAddmenu.Checked = False
        End If

        If AcadReg.GetEnvA("adds_UseMenubar") = "1" Then
            CheckBoxMenubar.Checked = True
        Else
            CheckBoxMenubar.Checked = False
        End If

        If AcadReg.GetEnvA("adds_UseToolbar") = "1" Then
            CheckBoxToolbar.Checked = True
        Else
            CheckBoxToolbar.Checked = False
        End If

        If AcadReg.GetEnvA("adds_UseRibbon") = "1" Then
            CheckBoxRibbon.Checked = True
        Else
            CheckBoxRibbon.Checked = False
        End If

        'UseAnno１→adds_A
        If AcadReg.GetEnvA("adds_UseAnno") = "1" Then
            CheckBoxAnno.Checked = True
        Else
            CheckBoxAnno.Checked = False
        End If


        'テンプレートの設定
        Dim str As String = Tools.AcadQNewTemplateFile
        ' A preset radio button is disabled when its template file is missing from the template
        ' folder. It is checked only when the stored path's folder equals that folder and its file
        ' name matches the label; Like with no wildcards works as a case-insensitive equality test
        ' here.
        If Not System.IO.File.Exists(Path.Combine(Tools.AcadTemplateDwgPath, Label2d.Text)) Then
            RadioButton1.Checked = False
            RadioButton1.Enabled = False
        Else
            If Len(str) > 0 Then
                If Path.GetDirectoryName(str) = Tools.AcadTemplateDwgPath And Path.GetFileName(str) Like Label2d.Text Then
                    RadioButton1.Checked = True
                End If
            End If
        End If
        If Not System.IO.File.Exists(Path.Combine(Tools.AcadTemplateDwgPath, Label3d.Text)) Then
            RadioButton2.Checked = False
            RadioButton2.Enabled = False
        Else
            If Tools.AcadQNewTemplateFile <> "" Then
                If Path.GetDirectoryName(str) = Tools.AcadTemplateDwgPath And Path.GetFileName(str) Like Label3d.Text Then
                    RadioButton2.Checked = True
                End If
            End If
        End If
        ' A custom template is recognised when the stored file exists and its name matches neither
        ' label. For example, custom.dwt selects RadioButton3, but adds.dwt does not while Label2d
        ' shows that name.
        If System.IO.File.Exists(str) Then
            If Path.GetFileName(str) Like Label2d.Text = False And Path.GetFileName(str) Like Label3d.Text = False Then
                RadioButton3.Checked = True
            End If
        End If
        ' This is set last because checking RadioButton1 or RadioButton2 above fires their
        ' handler, which rewrites the box with the combined path. This line restores the path
        ' exactly as it was stored.
        TextBoxTemplateFile.Text = str

        If SysVar.SysVarInteger("SAVEFIDELITY") = 0 Then
            RadioButtonModel.Checked = True
        Else
            RadioButtonLayout.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Only the annotative choice enables the Model/Layout choice and switches both preset names to
    ''' the _A templates. A preset path already shown is rebuilt with the new name, while a custom
    ''' path under RadioButton3 is left unchanged.
    ''' </summary>
    Private Sub CheckBoxAnno_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxAnno.CheckedChanged
        If CheckBoxAnno.Checked = True Then
            Label3.Enabled = True
            RadioButtonLayout.Enabled = True
            RadioButtonModel.Enabled = True
            Label2d.Text = "adds_A.dwt"
            Label3d.Text = "adds3d_A.dwt"
        Else
            Label3.Enabled = False
            RadioButtonLayout.Enabled = False
            RadioButtonModel.Enabled = False
            Label2d.Text = "adds.dwt"
            Label3d.Text = "adds3d.dwt"
        End If

        If RadioButton1.Checked = True Then
            TextBoxTemplateFile.Text = Path.Combine(Tools.AcadTemplateDwgPath, Label2d.Text)
        ElseIf RadioButton2.Checked = True Then
            TextBoxTemplateFile.Text = Path.Combine(Tools.AcadTemplateDwgPath, Label3d.Text)
        End If
    End Sub

    ''' <summary>
    ''' The panel follows the main check box, so its controls can be used only while the menu is
    ''' enabled.
    ''' </summary>
    Private Sub CheckBoxUseAddmenu_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxUseAddmenu.CheckedChanged
        If CheckBoxUseAddmenu.Checked = True Then
            Panel1.Enabled = True
        Else
            Panel1.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' This handles all three buttons, so it runs for the one being unchecked and for the one being
    ''' checked; only checked buttons have any effect. The presets fill in the path and lock the
    ''' box, while the custom button unlocks it and keeps the current text.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged, RadioButton2.CheckedChanged, RadioButton3.CheckedChanged
        If RadioButton1.Checked = True Then
            TextBoxTemplateFile.Text = Path.Combine(Tools.AcadTemplateDwgPath, Label2d.Text)
            TextBoxTemplateFile.ReadOnly = True
        End If

        If RadioButton2.Checked = True Then
            TextBoxTemplateFile.Text = Path.Combine(Tools.AcadTemplateDwgPath, Label3d.Text)
            TextBoxTemplateFile.ReadOnly = True
        End If

        If RadioButton3.Checked = True Then
            TextBoxTemplateFile.ReadOnly = False
        End If
    End Sub

    ''' <summary>
    ''' The box is cleared before the empty-name check, so a failed pick leaves it empty. A valid
    ''' pick is written before RadioButton3 is checked, and that handler unlocks the box without
    ''' changing the text.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        With OpenFileDialog1
            .Filter = "図面テンプレート (*.dwt)|*.dwt"
            .Title = "テンプレートを選択"
            .CheckFileExists = True

            If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
                TextBoxTemplateFile.Text = ""

                If Len(.FileName) = 0 Then
                    CriticalMessage("テンプレートの選択に失敗しました")
                    Exit Sub
                End If

                TextBoxTemplateFile.Text = .FileName
                RadioButton3.Checked = True
            End If
        End With
    End Sub
    ''' <summary>
    ''' Asks once, and only on Yes goes through the current text, dimension and multileader styles,
    ''' changing each one whose annotative state differs from FlgAnno. On No, nothing in the drawing
    ''' changes.
    ''' </summary>
    Private Sub SetDwgAnno(ByVal FlgAnno As Boolean)
        Dim DimStyle As String = String.Empty
        Dim ans As MsgBoxResult = MsgBoxResult.No
        If FlgAnno = True Then
            ans = MsgBox("現在の図面は非異尺度対応です。" & vbCrLf & "現在のスタイル(文字・寸法・マルチ引出線)を異尺度対応に変更しますか？", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "アドメニュー21")
        Else
            ans = MsgBox("現在の図面は異尺度対応です。" & vbCrLf & "現在のスタイル(文字・寸法・マルチ引出線)を非異尺度対応に変更しますか？", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "アドメニュー21")
        End If

        If ans = MsgBoxResult.Yes Then
            'TextStyle
            Dim TextStyle As String = SysVar.SysVarString("TEXTSTYLE")
            If Tools.getTextStyleAnno(TextStyle) <> FlgAnno Then
                'ここでエラー  文字スタイル "Adds_寸法" を変更することはできません。
                Tools.SetTextStyleAnno(TextStyle, FlgAnno)
            End If

            'DimStyle
            Dim DimmStyle As String = SysVar.SysVarString("DIMSTYLE")
            If Tools.getDimStyleAnno(DimmStyle) <> FlgAnno Then
                Tools.SetDimStyleAnno(DimmStyle, FlgAnno)
            End If

            Dim MLdrStyle As String = SysVar.SysVarString("CMLEADERSTYLE")
            If Tools.getMLeaderStyleAnno(MLdrStyle) <> FlgAnno Then
                Tools.SetMLeaderStyleAnno(MLdrStyle, FlgAnno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Each preview picture is shown only while its matching check box is checked; the ribbon and
    ''' toolbar handlers below do the same.
    ''' </summary>
    Private Sub CheckBoxMenubar_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxMenubar.CheckedChanged
        If CheckBoxMenubar.Checked = True Then
            PictureBoxMenubar.Visible = True
        Else
            PictureBoxMenubar.Visible = False
        End If
    End Sub

    Private Sub CheckBoxRibbon_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxRibbon.CheckedChanged
        If CheckBoxRibbon.Checked = True Then
            PictureBoxRibbon.Visible = True
        Else
            PictureBoxRibbon.Visible = False
        End If
    End Sub

    Private Sub CheckBoxToolbar_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxToolbar.CheckedChanged
        If CheckBoxToolbar.Checked = True Then
            PictureBoxToolbar.Visible = True
        Else
            PictureBoxToolbar.Visible = False
        End If
    End Sub

End Class
