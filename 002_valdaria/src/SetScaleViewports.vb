' Toggles the lock flag on viewports that the user picks in the current layout. The command
' refuses to run in the Model tab or in a layout without viewports, and it switches to paper space
' before selecting. Each picked viewport's current lock value is read through
' Tools.ViewPortProperties and written back inverted. A numbered message reports each change.
' Option Compare Text makes the string comparisons here case-insensitive.
Option Compare Text

Imports System
Imports System.Type

Imports System.Runtime.InteropServices

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports Exception = System.Exception
Imports RXClass = Autodesk.AutoCAD.Runtime.RXClass

Imports IxveNia.AeckVariableType
Imports IxveNia.SolneviaEditorInput
Imports adds

Module SetScaleViewports

    ''' <summary>
    ''' ビューポートのロック切り替えコマンド
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub AECK_ChangeVPLocked()

        Dim db As Database = HostApplicationServices.WorkingDatabase
        Dim tm As TransactionManager = db.TransactionManager
        Using tr As Transaction = tm.StartTransaction

            Try

                Dim lm As LayoutManager = LayoutManager.Current '現在のレイアウト
                Dim layoutname As String = lm.CurrentLayout 'レイアウト名
                ' Because of Option Compare Text, a layout name such as "MODEL" or "model" is
                ' rejected too.
                If layoutname = "Model" Then
                    SolneviaMessage.CriticalMessage(
                        "｢ビューポートのロック切り替え｣ はモデルタブでは使えません" & vbCr &
                        "レイアウトタブに切り替えてから、実行してください")
                    Exit Sub
                End If
                ' A Nothing result from Tools.GetViewPorts is taken to mean the layout has no
                ' viewports.
                If IsNothing(Tools.GetViewPorts) Then
                    SolneviaMessage.AcadMessage("このレイアウトにはビューポートがありません")
                    Exit Sub
                End If

                ''ビューポートが存在するので、ペーパー空間にする
                Tools.PaperSpace()
                '－－－－－－－－ここまで共通プロセス－－－－－－－－

                Dim flt() As TypedValue = _
                    {
                        New TypedValue(CInt(DxfCode.Operator), "<or"),
                        New TypedValue(CInt(DxfCode.Start), "VIEWPORT"),
                        New TypedValue(CInt(DxfCode.Operator), "or>")
                    }
                Dim ids() As ObjectId = Nothing
                ids = Tools.SelectOnScreen(flt, "ビューポートを選択")
                If (Not IsNothing(ids)) Then
                    ' Counts only viewports, so the messages number them in selection order. For
                    ' example, the third viewport picked is reported as "3 番目".
                    Dim viewNo As Long = 1

                    Dim id As ObjectId
                    For Each id In ids
                        Dim ent = CType(tr.GetObject(id, OpenMode.ForRead), Entity)
                        If TypeOf ent Is Viewport Then
                            Dim current As ArrayList = Nothing '現在の設定（返り値）
                            Tools.ViewPortProperties(id, current)
                            ' Item 3 of the list filled in by ViewPortProperties is read as the
                            ' lock flag, and the inverse is written back. A locked viewport
                            ' becomes unlocked, and the other way round.
                            Dim islocked As Boolean = CBool(current.Item(3))
                            Tools.SetViewPortLocked(id, Not islocked)

                            If islocked Then
                                SolneviaMessage.AcadMessage(viewNo.ToString & " 番目のビューポートのロックを解除しました")
                            Else
                                SolneviaMessage.AcadMessage(viewNo.ToString & " 番目のビューポートをロックしました")
                            End If
                            viewNo = viewNo + 1

                        Else
                            SolneviaMessage.AcadMessage("[ビューポート] ではない図形があります")
                        End If

                    Next
                    ' Commit happens only when a selection was returned. Early exits and a
                    ' cancelled selection leave the transaction uncommitted, and Using disposes
                    ' it.
                    tr.Commit()
                End If

            Catch ex As Exception
                ' The error is caught inside the Using block, so the transaction is still disposed
                ' without a commit.
                SolneviaMessage.ErrMessage(ex, "「ビューポートのロック切り替え」コマンドでエラー")
            End Try
        End Using
    End Sub

End Module
