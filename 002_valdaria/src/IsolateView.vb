' Wraps three view commands: picked objects go to adds.Tools.IsolateObjects with True to isolate
' them or False to hide them, and UnIsolateObjects restores the view. Each returns that call's
' result, or False when nothing is picked or an error is caught; the last one reports only AutoCAD
' exceptions.
Imports IxveNia
Imports Autodesk.AutoCAD.DatabaseServices

Module IsolateView

    Friend Function AddsIsolateObjects() As Boolean
        Try
            Dim AllowdOs() As ObjectId = Nothing
            AddsIsolateObjects = False
            AllowdOs = adds.Tools.SelectOnScreen(Nothing, "隔離（表示）するオブジェクトを選択 :")
            ' A Nothing selection, such as a cancelled pick, skips the call and leaves the result
            ' False.
            If Not IsNothing(AllowdOs) Then
                AddsIsolateObjects = adds.Tools.IsolateObjects(True, AllowdOs)
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "AddsIsolate でエラー")
        Catch
            SolneviaEditorInput.SolneviaMessage.ErrMessage("AddsIsolate でエラー")
        End Try
    End Function

    Friend Function AddsHideObjects() As Boolean
        Try
            Dim AllowdOs() As ObjectId = Nothing
            AllowdOs = adds.Tools.SelectOnScreen(Nothing, "非表示にするオブジェクトを選択 :")
            If Not IsNothing(AllowdOs) Then
                AddsHideObjects = adds.Tools.IsolateObjects(False, AllowdOs)
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "AddsHideObjects でエラー")
        Catch
            SolneviaEditorInput.SolneviaMessage.ErrMessage("AddsHideObjects でエラー")
        End Try
    End Function

    Friend Function AddsUnIsolateObjects() As Boolean
        Try
            AddsUnIsolateObjects = adds.Tools.UnIsolateObjects()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "AddsUnIsolateObjects でエラー")
        Catch

        End Try
    End Function

End Module
