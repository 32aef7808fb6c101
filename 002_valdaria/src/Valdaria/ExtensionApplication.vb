' Loads as an AutoCAD extension and, during Initialize, decides whether AutoCAD was started in the
' add-menu setup. Only in that case does it apply the initial menu setup, hook document
' activation, add the control options palette tab and refresh the shared AppPane. Two conditions
' must both hold: a base menu group named ADDS exists, and the active profile has the expected
' name. Option Compare Text makes both name comparisons case-insensitive. Terminate does nothing.
Option Compare Text
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports System
Namespace Valdaria
Public Class ExtensionApplication
    Implements Autodesk.AutoCAD.Runtime.IExtensionApplication

    Private AcadReg As adds.AcadRegistry = adds.AcadRegistry.GetInstance()

    Private CommandClass As New CommandClass()

    Private IsAddmenuUI As Boolean = False

    Public Sub Initialize() Implements Autodesk.AutoCAD.Runtime.IExtensionApplication.Initialize
        Try
            ''メニュー起動の場合
            Dim acadApplication As Autodesk.AutoCAD.Interop.AcadApplication = _
            DirectCast(Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication, _
                       Autodesk.AutoCAD.Interop.AcadApplication)
            Dim acadDocument As Autodesk.AutoCAD.Interop.AcadDocument = acadApplication.ActiveDocument

            'アドメニューの登録チェック
            Dim acadmenuGroup As Autodesk.AutoCAD.Interop.AcadMenuGroup
            Dim acadMenuGroups As Autodesk.AutoCAD.Interop.AcadMenuGroups = acadApplication.MenuGroups
            acadmenuGroup = Nothing
            Dim addMenuUI As Boolean = False
            '登録済メニューグループの検索
            For Each acadmenuGroup In acadMenuGroups

                ' The loop stops at the first group named ADDS, so only that group's type is
                ' checked, even if it is not a base menu group.
                If acadmenuGroup.Name = "ADDS" Then
                    If acadmenuGroup.Type = Autodesk.AutoCAD.Interop.Common.AcMenuGroupType.acBaseMenuGroup Then
                        '登録あり
                        addMenuUI = True
                    End If
                    Exit For
                End If
            Next
            'プロファイル名が「アドメニュー」の時以外は「メニュー起動ではない」とする
            Dim acadProfileName As String = acadDocument.Application.Preferences.Profiles.ActiveProfile
            ' The profile check can override a positive menu-group result, so both conditions are
            ' required.
            If acadProfileName <> "アドメニュー" Then
                addMenuUI = False
            End If

            If addMenuUI Then
                '初回アドメニュー設定
                If CheckAddMenu(True) Then
                    IxveNia.SolneviaEditorInput.SolneviaMessage.AcadMessage("アドメニューを設定しました")
                End If
                'ドキュメントアクティベート時処理
                AddHandler Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.DocumentActivated, _
                    AddressOf callback_DocumentActivated
                'コントロールオプションパレットをタブに追加
                ControlOptions.AddTabDialog()
                IxveNia.SolneviaEditorInput.SolneviaMessage.AcadMessage("ControlOptions.AddTabDialog")
                '初期化
                Dim pane As AppPane = AppPane.GetInstance()
                ' This refreshes the pane once for the document that is active at load time; later
                ' refreshes come from the activation callback.
                pane.Refresh()
                IxveNia.SolneviaEditorInput.SolneviaMessage.AcadMessage("初期化しました")
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "初期化できません")
        Catch ex As System.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage("初期化できません")
        End Try
    End Sub

    Public Sub Terminate() Implements Autodesk.AutoCAD.Runtime.IExtensionApplication.Terminate
    End Sub


    ''' <summary>
    ''' Errors are caught and reported here, so they do not propagate out of the DocumentActivated
    ''' event.
    ''' </summary>
    Private Sub callback_DocumentActivated(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs)
        Try
            '初期化
            Dim pane As AppPane = AppPane.GetInstance()
            pane.Refresh()
        Catch ex As System.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "DocumentActivated リアクターを設定できません")
        End Try
    End Sub

End Class
End Namespace
