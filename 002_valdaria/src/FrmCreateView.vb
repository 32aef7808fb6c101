' A dialog that lists the drawing's views, lets the user pick a name, asks before overwriting a
' view or UCS of that name, then has the user pick three corner points and registers the view. The
' form hides while points are picked, then shows again. Option Compare Text makes this file's
' string comparisons ignore case.
Option Compare Text

Public Class FrmCreateView

    Private Sub FrmCreateView_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim viewNames As System.Collections.ArrayList = Nothing

            ' getViewNames fills viewNames through its argument; on False or an exception the same
            ' error is shown, and the list may be empty or only partly filled.
            If adds.Views.getViewNames(viewNames) = True Then
                For Each viewName As String In viewNames
                    ComboBoxView.Items.Add(viewName)
                Next
            Else
                IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage("ビュー一覧の読込みに失敗しました")
            End If
        Catch ex As Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage("ビュー一覧の読込みに失敗しました")
        End Try
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        'ビュー名
        If ComboBoxView.Text = String.Empty Then
            IxveNia.SolneviaEditorInput.SolneviaMessage.CriticalMessage("ビュー名を選択してください")
            Exit Sub
        End If

        ' Starts as Yes so that, when neither name clash is found, the handler goes on without
        ' prompting.
        Dim Result As MsgBoxResult = MsgBoxResult.Yes '重複時の動作
        '重複確認
        If adds.Views.CheckView(ComboBoxView.Text) = True Then
            Result = MsgBox("ビュー名が重複しています、上書きしますか", MsgBoxStyle.Critical Or MsgBoxStyle.YesNo, Me.Text)
            If Result = MsgBoxResult.No Then
                Exit Sub
            End If
        End If
        ' Checked apart from the view clash, so a UCS of that name is warned about even when no
        ' view has it; answering No to either prompt cancels.
        If adds.Tools.GetUCS(ComboBoxView.Text) <> Nothing Then
            '同名のUCSが既にあればメッセージ出力
            Result = MsgBox("ビュー名と同じ名前の付いた UCS が存在しています、上書きしますか", MsgBoxStyle.Critical Or MsgBoxStyle.YesNo, Me.Text)
            If Result = MsgBoxResult.No Then
                Exit Sub
            End If
        End If

        ' The form is shown again even when AddView stops early on a failed pick.
        Hide()
        AddView()
        Show()
    End Sub

    Private Sub AddView()
        Dim viewName As String = ComboBoxView.Text

        Dim lowerLeft As New Autodesk.AutoCAD.Geometry.Point3d
        Dim lowerRight As New Autodesk.AutoCAD.Geometry.Point3d
        Dim upperLeft As New Autodesk.AutoCAD.Geometry.Point3d

        If IxveNia.SolneviaEditorInput.SolneviaPrompt.GetPoint("ビューの左下点を指定", lowerLeft) = False Then
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage("ビューの左下点の指定に失敗しました。")
            Exit Sub
        End If

        ' Both rubber-band prompts anchor on lowerLeft, so the other two corners are picked
        ' relative to the first point.
        If IxveNia.SolneviaEditorInput.SolneviaPrompt.GetPointRubberBandArea("ビューの右下点を指定", lowerLeft, lowerRight) = False Then
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage("ビューの右下点の指定に失敗しました。")
            Exit Sub
        End If

        If IxveNia.SolneviaEditorInput.SolneviaPrompt.GetPointRubberBandArea("ビューの左上点を指定", lowerLeft, upperLeft) = False Then
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage("ビューの左上点の指定に失敗しました。")
            Exit Sub
        End If

        '同名ビューがあれば削除
        If adds.Views.CheckView(viewName) = True Then
            adds.Views.DelView(viewName)
            If adds.Tools.GetUCS(viewName) <> Nothing Then
                adds.Tools.DelUcs(viewName)
            End If
        End If
        '登録処理
        adds.Views.CreateView(viewName, lowerLeft, lowerRight, upperLeft, True)

    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Me.Close()
    End Sub

End Class
