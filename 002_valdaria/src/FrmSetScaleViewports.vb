' Sets the scale and lock state of a paper-space viewport from a dialog. On load it refuses to run
' on the Model layout, fills the combo box with the annotation scales in reversed order followed
' by two fixed entries, preselects the current annotation scale and, when viewports exist, mirrors
' the active viewport's scale and lock. The user can pick another viewport while the form is
' hidden. OK unlocks the active viewport, applies a custom, fit-to-view or annotation scale,
' relocks it according to the checkbox and redraws. ScaleList ties combo indexes to scales, so
' both must be built in the same order.
Option Compare Text

Imports System.Windows.Forms

Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices

Imports adds.Tools
Imports adds.Math
Imports adds.Annotation
Imports IxveNia.SolneviaEditorInput

Public Class FrmSetScaleViewports
    ''' <summary>
    ''' Combo index i below ScaleList.Count refers to ScaleList(i); the custom and automatic entries
    ''' sit at indexes Count and Count + 1 and have no matching scale.
    ''' </summary>
    Dim ScaleList As List(Of AnnotationScale)

#Region "プロパティ"

#End Region

#Region "コンストラクタ"

#End Region

#Region "コールバック関数"

    Private Sub FrmSetScaleViewports_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim NotViewPort As Boolean = False

        Try
            Dim lm As LayoutManager = LayoutManager.Current

            Dim CurrentLayout As String = lm.CurrentLayout

            'モデル空間で実行しようとした場合
            If (CurrentLayout = "Model") Then
                SolneviaMessage.CriticalMessage("｢ビューポート尺度設定｣はモデルタブでは使えません" & vbCr & _
                             "レイアウトタブに切り替えてから、実行してください")
                ' Exit Sub is needed after Close so that the combo box is not filled for a form
                ' that is already closing.
                Me.Close()
                Exit Sub
            End If

            'ペーパースペース上のビューポートを抽出（ビューポートが無い場合は、NOTHINGを返す）
            Dim viewports As ArrayList = GetViewPorts()

            ' The list itself is not used again; only whether viewports exist matters, and that
            ' decides below whether the active viewport is read.
            If IsNothing(viewports) Then
                viewports = New ArrayList
                NotViewPort = False
            Else
                NotViewPort = True
            End If

            '尺度リストを作成
            ScaleList = ListAnnoScales()
            ' Reversing happens before the combo box is filled, so ScaleList and the combo items
            ' share one order.
            ScaleList.Reverse()

            ' 尺度を選択コンボボックスに追加
            Dim descending As Integer = 0
            For Each scl As AnnotationScale In ScaleList
                ComboBoxScl.Items.Add(scl.Name)
            Next

            '自動尺度の追加
            Dim AutoScaleList() As String = {"カスタム", "自動尺度"}
            ' These two entries are appended after every scale name, so a ScaleList lookup never
            ' uses their indexes.
            For i As Integer = 0 To 1
                ComboBoxScl.Items.Add(AutoScaleList(i))
            Next

            'デフォルトの尺度を初期スケールに設定
            Dim nowscl As AnnotationScale = CannoScale()
            ' Selecting an item raises SelectedIndexChanged, which fills TextBoxScl with the
            ' scale's denominator.
            ComboBoxScl.SelectedItem = nowscl.Name

            ' カレントビューポートがあれば、その尺度を表示
            If NotViewPort = True Then
                ' This runs after the default scale is selected, so the active viewport's own
                ' scale and lock replace that default.
                CheckCurrentViewport()
            End If


        Catch ex As Exception
            ' On any error the message is shown and the form stays open with whatever was filled
            ' so far.
            SolneviaMessage.ErrMessage(ex, "「ビューポート尺度設定」ダイアログボックスでエラー")
        End Try
    End Sub

    ' 尺度の選択が変わったとき
    Private Sub ComboBoxScl_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxScl.SelectedIndexChanged
        ' The index is used directly as a ScaleList position, which relies on the scale names
        ' coming first in the combo box.
        Dim index As Integer = ComboBoxScl.SelectedIndex
        Dim AvtiveStr As String = ComboBoxScl.Text

        ' カスタムが選択された場合は１／None表示
        If (AvtiveStr = "カスタム") Then
            ' Only the custom entry lets the user type a denominator; OK later reads it as 1 /
            ' value.
            TextBoxScl.Enabled = True
            LabelScl.Enabled = True
            TextBoxScl.Text = ""
            TextBoxScl.Focus()
        Else   ' 尺度が選択されたら、尺度の数値をテキストボックスに表示
            TextBoxScl.Enabled = False
            LabelScl.Enabled = False
            Try
                ' Example: a scale of 0.01 gives 1 / 0.01 = 100, shown as "100". For the automatic
                ' entry the index equals ScaleList.Count, so the lookup throws and the text is
                ' cleared.
                TextBoxScl.Text = (CInt(1 / ScaleList(index).Scale)).ToString
                TextBoxScl.Enabled = False
            Catch ex As Exception
                TextBoxScl.Text = ""
            End Try
        End If
    End Sub

    ' 「ビューポートを選択」ボタンを押したとき
    Private Sub ButtonSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSelect.Click
        ' Paper space is switched on first so that viewport entities can be picked.
        adds.Tools.PaperSpace()
        Try
            ' The form is hidden so the drawing can be clicked, and it is shown again in Finally
            ' on every path.
            Me.Hide()

            ' The filter admits only entities whose DXF start type is VIEWPORT.
            Dim type() As TypedValue = {New TypedValue(CInt(DxfCode.Operator), "<or"), _
                                        New TypedValue(CInt(DxfCode.Start), "VIEWPORT"), _
                                        New TypedValue(CInt(DxfCode.Operator), "or>")}
            ' A null id means no viewport was picked.
            Dim id As ObjectId = adds.Tools.SelectOnScreenSingle(type, "ビューポートを選択")
            If Not id.IsNull Then
                'Tools.SelectOnScreenSingleの返り値がペーパー空間に依存しないオブジェクトIDなのでアクティブビューポートに変換する
                adds.Tools.SetActivePViewport(id)
                ' The controls are refreshed from the newly activated viewport.
                CheckCurrentViewport()
            Else
                SolneviaMessage.AcadMessage("[ビューポート] ではありません")
            End If
        Catch ex As Exception

        Finally
            Me.Show()
        End Try
    End Sub

    '［OK］をクリックしたとき、チェックボックスにチェックがあった場合は、選択中のビューポートをロックする
    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        ' The scale is applied to the viewport that is current in model space, so the form stays
        ' open if paper space is active.
        If IsPaperSpace() Then
            SolneviaMessage.AcadMessage("ビューポート内のモデル空間に移動してから［OK］ボタンで実行してください")
            Exit Sub
        End If
        Try
            ' 変更前のアクティブビューポートを取得する
            Dim activeViewport As ObjectId = GetCurrentViewPort()
            ' Without an active viewport, nothing is changed.
            If Not activeViewport.IsNull Then
                ' スケールを設定する前に、アクティブビューポートのロックを解除する
                SetViewPortLocked(activeViewport, False)
                Select Case ComboBoxScl.Text
                    Case "カスタム"
                        ' The text is a denominator. Example: "50" gives 1 / 50 = 0.02. Text that
                        ' is not a number makes CDbl throw, which leads to the failure message.
                        SetViewPortCustomScale(activeViewport, 1 / CDbl(TextBoxScl.Text))
                    Case "自動尺度"
                        ' Fit-to-view lets the viewport choose its own scale.
                        SetViewPortStandardScale(activeViewport, StandardScaleType.ScaleToFit)
                    Case Else
                        ' The selected index is valid here because the two special entries are
                        ' handled above.
                        SetViewPortAnnotationScale(activeViewport, ScaleList(ComboBoxScl.SelectedIndex))
                End Select
                ' スケール設定後、ビューポートをロックする場合
                ' 値の変更はビューポートをロックしている状態では正常に行われないためいったん解除してスケールを設定後、状態を戻す
                SetViewPortLocked(activeViewport, CheckBox2.Checked)
                ' 画面の更新
                SetViewPortUpdateDisplay(activeViewport)
            Else
                ' Finally still closes the form after this message.
                SolneviaMessage.AcadMessage("設定対象のビューポートがありません")
            End If
        Catch ex As System.Exception
            ' Any failure during unlocking, scaling or relocking ends here and leaves the viewport
            ' as far as it got.
            SolneviaMessage.AcadMessage("このビューポートに設定できませんでした")
        Finally
            ' Once the paper-space check has passed, the form closes whatever the outcome.
            Me.Close()
        End Try
    End Sub
#End Region

#Region "コマンド関数"

#End Region

#Region "ビジネスロジック"

    ''' <summary>
    ''' Copies the active viewport's lock state (vpInfo(3)) and scale (vpInfo(1)) into the controls.
    ''' The checkbox is set or cleared to match the lock state.
    ''' </summary>
    Private Sub CheckCurrentViewport()
        ' アクティブなビューポートの情報を取得する
        Dim activeViewport As ObjectId = GetCurrentViewPort()
        ' A null id leaves the controls at their defaults.
        If Not activeViewport.IsNull Then
            ' ビューポートの情報を入れるListオブジェクトを作成し、初期化する
            Dim vpInfo As ArrayList = Nothing
            ' ビューポートの情報を取得する
            If ViewPortProperties(activeViewport, vpInfo) Then
                ' 配列の中でも、ビューポートがロックされているかを取得する
                Dim lockInfo As Boolean = CBool(vpInfo(3))
                ' ロックされていた場合
                If lockInfo = True Then
                    ' Mirrors the lock state so that OK keeps the viewport locked unless the user
                    ' clears the box.
                    CheckBox2.Checked = True
                Else
                    CheckBox2.Checked = False
                End If
                ' 配列の中から、ビューポートの尺度情報を取り出す
                Dim vpScaleNumber As Double = CDbl(vpInfo(1))
                ' 取り出した尺度を、 AutoCADダイアログに表示する尺度のフォーマットへ変換する
                Dim vpScale As String = "1:" & CInt(1 / vpScaleNumber).ToString()
                ' ダイアログにビューポートの尺度を表示する
                ComboBoxScl.SelectedItem = vpScale
                ' If no combo item matched the formatted text, the scale is shown as custom.
                ' Example: 0.03 gives CInt(33.33) = 33, so "1:33" is not matched and the box shows
                ' 33.333… instead.
                If ComboBoxScl.Text <> vpScale Then
                    ' Selecting custom raises SelectedIndexChanged, which clears TextBoxScl, so
                    ' the exact value must be written afterwards.
                    ComboBoxScl.SelectedItem = "カスタム"
                    TextBoxScl.Text = (1 / vpScaleNumber).ToString()
                End If
            End If
        End If
    End Sub
#End Region

End Class
