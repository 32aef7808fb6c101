' Copies user-chosen drawing objects onto the outer ring of a rectangular grid, and keeps the
' spacing and counts as AutoCAD environment settings between uses. On load, the form fills its
' four text boxes from those settings, first writing a default for any that is empty. On OK, the
' values are parsed and checked, the form hides, and objects come from the pick-first set or are
' picked on screen. Each object is then arrayed in two passes inside one transaction. Whatever the
' outcome, the text boxes are written back to the settings and the form is shown again.
Option Compare Text

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports adds
Imports IxveNia.SolneviaEditorInput

Public Class FrmArrayEdge
    'フォームロード時
    Private Sub FrmArrayEdge_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'レジストリー関連
        Dim reg As AcadRegistry
        reg = AcadRegistry.GetInstance        'レジストリーの内容を取得

        ' Only empty settings get a default, so values saved by an earlier OK survive the next
        ' load.
        If reg.GetEnv("ArrayX") = "" Then
            reg.SetEnv("ArrayX", "455")   '配列間隔（X方向）
        End If
        If reg.GetEnv("ArrayY") = "" Then
            reg.SetEnv("ArrayY", "910")   '配列間隔（Y方向）
        End If
        If reg.GetEnv("ArrayXn") = "" Then
            reg.SetEnv("ArrayXn", "5")   '配列個数（X方向）
        End If
        If reg.GetEnv("ArrayYn") = "" Then
            reg.SetEnv("ArrayYn", "3")   '配列個数（Y方向）
        End If

        'フォーム項目にレジストリー値を格納
        TextBoxX.Text = reg.GetEnv("ArrayX")
        TextBoxY.Text = reg.GetEnv("ArrayY")
        TextBoxXN.Text = reg.GetEnv("ArrayXn")
        TextBoxYN.Text = reg.GetEnv("ArrayYn")
    End Sub

    'OK時
    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonOK.Click
        Dim db As Database = HostApplicationServices.WorkingDatabase

        '■ダイアログの値を取得
        Dim selVar(2) As TypedValue
        selVar(0) = New TypedValue(CInt(DxfCode.Operator), "<or")
        selVar(1) = New TypedValue(CInt(DxfCode.Start), "DIMENSION")
        selVar(2) = New TypedValue(CInt(DxfCode.Operator), "or>")

        Dim xn As Integer
        Dim yn As Integer
        Dim x As Double
        Dim y As Double

        'X方向１列、Y方向２行コピー
        Using aTrans As Transaction = db.TransactionManager.StartTransaction()
            Try
                xn = CInt(TextBoxXN.Text)
                yn = CInt(TextBoxYN.Text)
                ' CDbl raises for text that is not a number, as CInt does for the counts, and the
                ' error is shown below.
                x = CDbl(TextBoxX.Text)
                y = CDbl(TextBoxY.Text)

                ' Fewer than three per side would leave no inner cells for the second pass, which
                ' uses xn - 2. Exit Sub still runs the Finally block, so the form reappears and
                ' the typed values are saved.
                If (xn < 3) Or (yn < 3) Then
                    SolneviaMessage.CriticalMessage("個数は 3 以上の整数、距離は数値を入力してください")
                    Exit Sub
                End If

                Dim swx As Double
                Dim swy As Double
                ' These are the spans from the first to the last column and row. With the
                ' defaults, 455 × (5 - 1) = 1820 and 910 × (3 - 1) = 1820.
                swx = x * (xn - 1)
                swy = y * (yn - 1)

                '例題用　始点と終点
                Dim p1, p2 As Point3d
                p1 = New Point3d(0, 0, 0)
                p2 = New Point3d(x, 0, 0)

                'ここまでは「矩形状配列複写（外周）」と同じ
                Me.Hide()
                Dim selSS As ObjectId()
                selSS = Nothing
                Dim i1 As Integer = 1
                ' A positive return means objects were already selected, and their count is
                ' echoed; otherwise the user is prompted.
                If IxveNia.SolneviaLibrary.SolneviaLibrary.SolneviaGetSelectedSSet(selSS, i1) > 0 Then
                    SolneviaMessage.AcadMessage(String.Concat("認識された数: ", CStr(selSS.Count()), vbCr))
                Else
                    selSS = Tools.SelectOnScreen(Nothing, "オブジェクトを選択")
                End If
                If IsNothing(selSS) Then
                    Exit Sub
                End If

                For Each oID As ObjectId In selSS
                    Dim oID1 As ObjectId
                    ' The first pass makes yn × 2 copies spaced y and swx. The second pass shifts
                    ' a copy one step x and arrays it 2 × (xn - 2), spaced swy and x. The defaults
                    ' give 6 + 6 = 12, the number of cells on the border of a 5 × 3 grid.
                    Tools.EntArrayRect(oID, yn, 2, 1, y, swx, 0)
                    oID1 = Tools.EntCopy(oID)
                    ' Both points are in UCS, so after conversion to world the shift by x follows
                    ' the current UCS X axis.
                    Tools.EntMove(oID1, Tools.UcsToWcs(p1), Tools.UcsToWcs(p2))
                    Tools.EntArrayRect(oID1, 2, xn - 2, 1, swy, x, 0)
                Next
                aTrans.Commit()

                Autodesk.AutoCAD.ApplicationServices.Application.UpdateScreen()

            Catch ex As System.Exception
                ' Non-numeric text also lands here, since CInt and CDbl throw on it. Aborting
                ' discards this transaction's changes.
                SolneviaMessage.CriticalMessage("個数は整数、距離は数値を入力してください")
                aTrans.Abort()
                SolneviaMessage.ErrMessage(ex, "") '警告メッセージ
            Finally
                'レジストリー関連
                Dim reg As AcadRegistry
                ' Text is saved as typed, even when invalid, so the dialog reopens with what the
                ' user last entered.
                reg = AcadRegistry.GetInstance        'レジストリーの内容を取得

                'フォーム項目の値をレジストリーに書込
                reg.SetEnv("ArrayX", TextBoxX.Text)   '配列間隔（X方向）
                reg.SetEnv("ArrayY", TextBoxY.Text)   '配列間隔（Y方向）
                reg.SetEnv("ArrayXn", TextBoxXN.Text)   '配列個数（X方向）
                reg.SetEnv("ArrayYn", TextBoxYN.Text)   '配列個数（Y方向）
                Me.Show()
            End Try
        End Using
    End Sub
End Class
