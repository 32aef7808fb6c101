' Switches dimension styles, multileader styles and text styles, along with the objects that use
' them, to annotative scaling, and reports each outcome on the command line. The three stages run
' in a fixed order but do not depend on each other, so a failure in one does not stop the next.
' For dimensions and text, each style is changed first, and its objects are updated only if that
' style change succeeded.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports System.Runtime.InteropServices

Module ChangeAnno

    Friend Sub AddsChangeAnno()
        Dim aDimStyleNames As ArrayList = New ArrayList
        ' If the style names cannot be read, no dimension style or dimension is changed and only
        ' the failure message is shown.
        If (adds.Tools.getDimStyleNames(aDimStyleNames)) Then
            Dim strDimStyleName As String
            For Each strDimStyleName In aDimStyleNames
                ' A style that fails is reported by name and skipped, and the loop moves on to the
                ' remaining styles.
                If (adds.Tools.SetDimStyleAnno(strDimStyleName, True)) Then
                    adds.Tools.setDimAnno(strDimStyleName, True)
                Else
                    IxveNia.SolneviaEditorInput.SolneviaMessage.AcadMessage("寸法スタイル " & strDimStyleName & " の異尺度対応への変更に失敗しました")
                End If
            Next
            ' This completion message appears even when some individual styles failed in the loop
            ' above.
            IxveNia.SolneviaEditorInput.SolneviaMessage.AcadMessage("寸法の異尺度対応への変更が完了しました")
        Else
            IxveNia.SolneviaEditorInput.SolneviaMessage.AcadMessage("寸法スタイル名の取得に失敗しました")
        End If

        ' Multileaders are handled in one call for all styles rather than per style name.
        If (adds.Tools.setMLeaderStylesAnno(True)) Then
            adds.Tools.setMLeaderAnno(True)
            IxveNia.SolneviaEditorInput.SolneviaMessage.AcadMessage("マルチ引出線の異尺度対応への変更が完了しました")
        Else
            IxveNia.SolneviaEditorInput.SolneviaMessage.AcadMessage("マルチ引出線スタイルの異尺度対応への変更に失敗しました")
        End If

        Dim aTextStyleNames As ArrayList = New ArrayList
        ' This follows the same pattern as the dimension stage: style first, then its text
        ' objects, with a per-name failure message.
        If (adds.Tools.getTextStyleNames(aTextStyleNames)) Then
            Dim strTextStyleName As String
            For Each strTextStyleName In aTextStyleNames
                If (adds.Tools.SetTextStyleAnno(strTextStyleName, True)) Then
                    adds.Tools.setTextAnno(strTextStyleName, True)
                Else
                    IxveNia.SolneviaEditorInput.SolneviaMessage.AcadMessage("文字スタイル " & strTextStyleName & " の異尺度対応への変更に失敗しました")
                End If
            Next
            IxveNia.SolneviaEditorInput.SolneviaMessage.AcadMessage("文字の異尺度対応への変更が完了しました")
        Else
            IxveNia.SolneviaEditorInput.SolneviaMessage.AcadMessage("文字スタイル名の取得に失敗しました")
        End If

    End Sub
End Module
