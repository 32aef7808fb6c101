' Shows the isolation state as a clickable pane on the AutoCAD status bar and toggles that state
' on click. A single instance is built when the class is first used. Its constructor creates the
' pane, hooks its MouseDown event and adds it to the status bar. Refresh reads the current state
' from Tools and redraws the pane to match. The click handler switches the state through
' IsolateView and then calls Refresh.
Imports System.Runtime.InteropServices.Marshal
Imports Exception = System.Exception
Imports AcadApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows
Imports IxveNia.SolneviaEditorInput
Imports adds


Public Class AppPane

    Private _pane As Pane

    ''' <summary>
    ''' Mirrors the Pushed style set by Refresh and decides which way a click toggles. It starts
    ''' True, so a click that comes before any Refresh tries to un-isolate first.
    ''' </summary>
    Private _pushed As Boolean = True

    ''' <summary>
    ''' Created eagerly with the class, so the pane joins the status bar as soon as GetInstance is
    ''' first reached.
    ''' </summary>
    Private Shared _AppPane As New AppPane

    ''' <summary>
    ''' AppPaneのインスタンスを返す
    ''' </summary>
    ''' <returns>AppPaneのインスタンス</returns>
    ''' <remarks>シングルトンパターン</remarks>
    Public Shared Function GetInstance() As AppPane
        Return _AppPane
    End Function

    ''' <summary>
    ''' The constructor is private so that only the shared field can build the pane, which keeps the
    ''' pane from being added to the status bar twice.
    ''' </summary>
    Private Sub New()

        _pane = New Pane()

        'クリック時のコールバックを登録する
        AddHandler _pane.MouseDown, AddressOf callback_MouseDown

        'ステータスバーにペインを追加する
        AcadApp.StatusBar.Panes.Add(_pane)

    End Sub

    Public Sub Refresh()
        Try
            With _pane
                '元に戻ると、enabledとvisibleがfalseにされてしまう
                .Enabled = True
                .Visible = True
                .MinimumWidth = 10

                ' Only the Text, ToolTipText, Style and _pushed values depend on this check. The
                ' enabled, visible and width settings above are restored on every call.
                If Tools.IsNotIsolated() Then
                    '隔離されていない
                    .Text = " 全表示中 "
                    .ToolTipText = "図形は隔離（表示）されていません"
                    .Style = PaneStyles.Borderless
                    _pushed = False

                Else
                    '隔離されている
                    .Text = "隔離表示中"
                    .ToolTipText = "図形が隔離（表示）されています"
                    .Style = PaneStyles.Pushed
                    _pushed = True

                End If

                AcadApp.StatusBar.Update()

            End With
        Catch ex As Exception
            SolneviaMessage.ErrMessage(ex, "AppPane.Refresh でエラー")
        End Try
    End Sub

    ''' <summary>
    ''' Only the click handler is detached here. The pane itself stays on the status bar.
    ''' </summary>
    Public Sub Remove()
        Try
            ' コールバックを解除する
            RemoveHandler _pane.MouseDown, AddressOf callback_MouseDown
        Catch ex As Exception
            SolneviaMessage.ErrMessage(ex, "AppPane.Remove でエラー")
        End Try
    End Sub

    ''' <summary>
    ''' クリック時に開放/隔離を切り替える
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub callback_MouseDown(ByVal sender As Object, ByVal e As StatusBarMouseDownEventArgs)
        Try
            Dim ret As Boolean = False
            ' Pushed means isolated, so the click releases the isolation. Otherwise it isolates.
            ' Refresh then re-reads the real state rather than trusting _pushed.
            If _pushed Then
                ret = IsolateView.AddsUnIsolateObjects()
            Else
                ret = IsolateView.AddsIsolateObjects()
            End If
            Refresh()
            Tools.UpdateCommandPrompt()
        Catch ex As Exception
            SolneviaMessage.ErrMessage(ex, "AppPane.callback_MouseDown でエラー")
        End Try
    End Sub

End Class
