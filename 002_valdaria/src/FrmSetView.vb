' Lets the user apply a saved named view. Loading fills the list with the view names or closes the
' form when there are none. OK applies the selected view at once on the Model tab. On a layout
' with paper space active, it first asks for a viewport and makes it active. In model space inside
' a viewport it applies the view to the current viewport.
Option Explicit On

Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices

Imports adds.Tools
Imports adds.Views
Imports adds.SysVar

Imports IxveNia.SolneviaEditorInput


Public Class FrmSetView

#Region "プロパティ"

#End Region

#Region "コンストラクタ"


#End Region

#Region "コールバック関数"

    Private Sub FrmSetView_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim listViews As ArrayList
        Dim viewName As String
        Try
            ' The list is cleared before the call because getViewNames fills it through its
            ' argument.
            listViews = Nothing
            If getViewNames(listViews) Then
                For Each viewName In listViews
                    ListBoxView.Items.Add(viewName)
                Next
            Else
                ' The form closes when getViewNames reports no views.
                MsgBox("ビューが登録されていません", MsgBoxStyle.Critical, Me.Text)
                Me.Close()
            End If
        Catch e1 As Exception
        End Try
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        ' Without a selection the form stays open.
        If IsNothing(ListBoxView.SelectedItem) Then
            SolneviaMessage.ErrMessage("ビュー名が指定されていません")
            Exit Sub
        End If
        Dim vname As String = ListBoxView.SelectedItem.ToString
        Dim vtilemode As Integer = SysVarInteger("TILEMODE")
        ' A nonzero TILEMODE converts to True and means the Model tab is showing.
        If vtilemode Then ' モデル空間の場合はそのまま切り替える
            If Not SetView(vname) Then
                SolneviaMessage.ErrMessage("ビューの切り替えに失敗しました")
            End If
        Else ' ペーパー空間の場合は選択したビューポートのビューを切り替える
            If IsPaperSpace() Then
                Dim vport As ObjectId
                ' No filter is passed; whether the picked object can serve as a viewport is
                ' decided by SetActivePViewport.
                vport = SelectOnScreenSingle(Nothing, "ビューを設定するビューポートを選択")
                ' If activation fails, no view is applied and no message is shown.
                If SetActivePViewport(vport) Then
                    If Not SetView(vname) Then
                        SolneviaMessage.ErrMessage("ビューの切り替えに失敗しました")
                    End If
                End If
            Else
                ' In model space inside a viewport, the view goes to the viewport that is already
                ' current.
                If Not SetView(vname) Then
                    SolneviaMessage.ErrMessage("ビューの切り替えに失敗しました")
                End If
            End If
        End If
        ' The form closes on every path that had a selected view, whether or not the switch
        ' succeeded.
        Me.Close()
    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Me.Close()
    End Sub

#End Region

#Region "コマンド関数"

#End Region

#Region "ビジネスロジック"

#End Region
End Class
