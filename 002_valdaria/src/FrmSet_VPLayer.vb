' Lets the user choose which layers to freeze in one numbered viewport (1 to 5) by ticking a
' checkbox beside each layer name. On load, every layer name is listed in sorted order and
' pre-ticked from the viewport's live frozen state. Any saved pattern list for that viewport then
' overrides those ticks. OK writes the ticked names into the shared array chosen by intViewPortNo,
' and Cancel leaves it untouched. Option Compare Text makes the Like and <> string tests here
' case-insensitive.
Option Compare Text
#Region " Imports "
Option Explicit On
Imports System
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.Windows
Imports EXP = adds.Export
Imports Trans = adds.TransactionControl
Imports System.Windows.Forms
#End Region
Public Class FrmSet_VPLayer

    Private Sub FrmSet_VPLayer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Format$ with an empty format string just turns the viewport number into text for the
        ' caption.
        Label1.Text = "ビューポート" & Format$(intViewPortNo, "")

        'リストビュー初期化処理
        With ListView1
            .Clear()
            'リストビューにヘッダーを作成
            .Columns.Add("フリーズ", CInt(.Width * 0.25), HorizontalAlignment.Left)
            ' The first column holds only the checkbox, which carries the frozen state, and the
            ' layer name sits in subitem 1; every later lookup reads SubItems(1).
            .Columns.Add("画層名", CInt(.Width * 0.65), HorizontalAlignment.Left)

            '詳細表示
            .BorderStyle = BorderStyle.FixedSingle  '境界線
            .View = View.Details                '詳細表示
            .MultiSelect = False

            'フルロートセレクト可能にするときは、true
            .CheckBoxes = True              'チェックボックス表示
            '選択したカラム行を無効にする,アイコンの指定が必要
            .FullRowSelect = True

            '防止のため取り消しておく
            .Items.Clear()
        End With
        ' The list starts as Nothing and is sorted right after the call, so getLayerNames must
        ' fill it.
        Dim LayerNameCollection As ArrayList = Nothing
        Call adds.Tools.getLayerNames(LayerNameCollection)
        LayerNameCollection.Sort()
        For Each LayerName As String In LayerNameCollection
            With ListView1.Items.Add("")
                .SubItems.Add(LayerName)
            End With
        Next
        If blnViewPorts = True Then
            Dim V As ObjectId
            ' Viewport numbers are 1-based but ViewPorts is 0-based, so viewport 3 reads
            ' ViewPorts(2).
            V = ViewPorts(intViewPortNo - 1)
            For I As Integer = 0 To ListView1.Items.Count - 1
                Dim NAME As String = ListView1.Items.Item(I).SubItems(1).Text
                ListView1.Items(I).Checked = adds.Tools.IsLayerFrozenInViewport(V, NAME)
            Next

            Dim tempLayerNames() As String = Nothing
            ' And does not short-circuit, so element 0 of each of the five arrays is read whatever
            ' the viewport number, and each array must already hold at least one element.
            If intViewPortNo = 1 And _
                        strVFLyrName1(0) <> String.Empty Then
                tempLayerNames = strVFLyrName1
            End If
            If intViewPortNo = 2 And _
                        strVFLyrName2(0) <> String.Empty Then
                tempLayerNames = strVFLyrName2
            End If
            If intViewPortNo = 3 And _
                        strVFLyrName3(0) <> String.Empty Then
                tempLayerNames = strVFLyrName3
            End If
            If intViewPortNo = 4 And _
                        strVFLyrName4(0) <> String.Empty Then
                tempLayerNames = strVFLyrName4
            End If
            If intViewPortNo = 5 And _
                        strVFLyrName5(0) <> String.Empty Then
                tempLayerNames = strVFLyrName5
            End If

            ' Saved patterns override the live frozen ticks. Patterns are tried in order, and a
            ' miss unticks the row. The first Like match ticks it and stops, so {"A*","WALL"}
            ' ticks layer "wall". A saved "Nothing" entry is non-empty, so it is used as a pattern
            ' too.
            If IsNothing(tempLayerNames) = False Then
                For j As Integer = 0 To ListView1.Items.Count - 1
                    Dim NAME As String = ListView1.Items.Item(j).SubItems(1).Text
                    For Each F As String In tempLayerNames
                        If NAME Like F Then
                            ListView1.Items(j).Checked = True
                            Exit For
                        Else
                            ListView1.Items(j).Checked = False
                        End If
                    Next
                Next
            End If
        End If

    End Sub

#Region " コマンドボタンがクリックされた場合の処理 "
    Private Sub CommandButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CommandButtonOK.Click

        Dim I As Integer
        Dim J As Integer
        Dim strVFLyrName() As String = Nothing

        J = 0
        Dim blnLyrNameExist As Boolean = False
        ' Each ticked row grows the array by one with ReDim Preserve; ticking rows 2 and 5 yields
        ' two names in list order.
        For I = 0 To ListView1.Items.Count - 1
            If ListView1.Items.Item(I).Checked Then
                ReDim Preserve strVFLyrName(J)
                strVFLyrName(J) = ListView1.Items.Item(I).SubItems(1).Text
                J = J + 1
                blnLyrNameExist = True
            End If
        Next

        ' The collected array then replaces the viewport's stored array outright.
        If J > 0 Then
            If intViewPortNo = 1 Then
                ReDim strVFLyrName1(J - 1)
                strVFLyrName1 = strVFLyrName
            ElseIf intViewPortNo = 2 Then
                ReDim strVFLyrName2(J - 1)
                strVFLyrName2 = strVFLyrName
            ElseIf intViewPortNo = 3 Then
                ReDim strVFLyrName3(J - 1)
                strVFLyrName3 = strVFLyrName
            ElseIf intViewPortNo = 4 Then
                ReDim strVFLyrName4(J - 1)
                strVFLyrName4 = strVFLyrName
            ElseIf intViewPortNo = 5 Then
                ReDim strVFLyrName5(J - 1)
                strVFLyrName5 = strVFLyrName
            End If
        Else
            ' With nothing ticked, slot 0 of the existing array is set to the text "Nothing" so
            ' that the array keeps one element.
            If intViewPortNo = 1 Then
                strVFLyrName1(0) = "Nothing"
            End If
            If intViewPortNo = 2 Then
                strVFLyrName2(0) = "Nothing"
            End If
            If intViewPortNo = 3 Then
                strVFLyrName3(0) = "Nothing"
            End If
            If intViewPortNo = 4 Then
                strVFLyrName4(0) = "Nothing"
            End If
            If intViewPortNo = 5 Then
                strVFLyrName5(0) = "Nothing"
            End If
        End If
        Me.Close() 'フォーム画面を閉じる

    End Sub
#End Region

#Region " キャンセルボタンがクリックされた場合の処理 "
    ''' <summary>
    ''' Closing without writing keeps the stored layer list for this viewport as it was.
    ''' </summary>
    Private Sub CommandButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CommandButtonCancel.Click
        Me.Close() 'フォーム画面を閉じる
    End Sub
#End Region

    ''' <summary>
    ''' Inverts every row's tick; nothing is stored until OK is pressed.
    ''' </summary>
    Private Sub ButtonReverse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonReverse.Click
        For index As Integer = 0 To ListView1.Items.Count - 1
            With ListView1.Items(index)
                If .Checked = True Then
                    .Checked = False
                Else
                    .Checked = True
                End If
            End With
        Next
    End Sub


End Class
