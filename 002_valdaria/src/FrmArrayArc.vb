' Copies the selected drawing objects around a chosen circle or arc, so that successive copies sit
' at given distances measured along its circumference. The two selection buttons store the picked
' IDs in the fields. They enable OK when a base is chosen and at least one object is picked. OK
' parses the spacing text, turns running distances into angles about the base centre, and passes
' each object and angle to EntArrayPolar. Option Compare Text makes the label comparisons and
' InStr searches case-insensitive.
Option Compare Text

Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports IxveNia.SolneviaEditorInput.SolneviaMessage
Imports IxveNia.SolneviaLibrary.SolneviaLibrary
Imports adds
Imports adds.Tools

Public Class FrmArrayArc
  ''選択したオブジェクト
  Dim oIds() As ObjectId = Nothing
  ''' <summary>
  ''' Circle or arc whose centre and size define the copy path. It stays null until a base is
  ''' picked.
  ''' </summary>
  Dim oIdArc As ObjectId = Nothing

#Region " イベントプロシージャー "

  ''' <summary>
  ''' Okを押した時
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click

    Dim db As Database = HostApplicationServices.WorkingDatabase
    Dim Tm As TransactionManager = db.TransactionManager

    ' All copies run in one transaction. It is committed only after every copy call returns and is
    ' aborted in the Catch.
    Using Trans As Transaction = Tm.StartTransaction
      Try

        ''回転間隔リストを取得
        Dim lstLength As List(Of Double) = GetLengthList(Me.TextBox1.Text)

        Dim lstAngle As New List(Of Double)

        ''値なし
        If lstLength.Count = 0 Then
          AcadMessage("回転複写の図形間隔を入力してください")
          ' Exit Sub still runs the Finally block, so the form is shown and closed even on this
          ' early return.
          Exit Sub
        End If

        ''基準となる円を求める
        Dim ArcObj As Entity = Trans.GetObject(oIdArc, OpenMode.ForRead)

        Dim cCen As Point3d
        Dim iD As Double

        ' A circle gives its diameter directly. An arc only gives its radius, which is doubled so
        ' both feed the same formula. The arc's start and end angles are not used.
        If TypeOf ArcObj Is Circle Then
          Dim DBCircle As Circle = CType(ArcObj, Circle)
          iD = DBCircle.Diameter
          cCen = DBCircle.Center
        ElseIf TypeOf ArcObj Is Arc Then
          Dim DBArc As Arc = CType(ArcObj, Arc)
          iD = DBArc.Radius * 2.0
          cCen = DBArc.Center
        Else
          AcadMessage("基準となる円または円弧が見つかりません")
          Exit Sub
        End If
        dim nSelectionSet as integer
        nSelectionSet=1
        SolneviaClearSelectionSet(nSelectionSet)
        ''基準点の座標を求める
        Dim Circle As Double = iD * Math.PI

        ' Angles come from running totals, not single spacings. For a diameter of 100
        ' (circumference about 314.16) and spacings 50,50, the sums 50 and 100 give 1 and 2
        ' radians, which is distance divided by radius.
        Dim dSumLength As Double = 0

        For Each iTempLen As Double In lstLength

          dSumLength = dSumLength + iTempLen

          ''角度リストを作成
          lstAngle.Add(dSumLength / Circle * 2.0 * Math.PI)

        Next

        ' Each angle is applied to every selected object, with a count of 2 passed to
        ' EntArrayPolar.
        Me.Hide()
        For Each dAngle As Double In lstAngle
          For Each oIdTemp As ObjectId In oIds
            EntArrayPolar(oIdTemp, 2, dAngle, cCen)
          Next
        Next

        Trans.Commit()
        acadApp.UpdateScreen()

      Catch ex As Exception
        ' Also reached when a spacing token is not numeric, because GetLengthList converts tokens
        ' with CType.
        CriticalMessage("円形状配列複写(円周長を指定) でエラー")
        Trans.Abort()
        ErrMessage(ex, "")
      Finally
        Dim Registory As AcadRegistry = AcadRegistry.GetInstance
        Me.Show()
        ' The form closes after every OK press, whether it succeeded or not.
        Me.Close()
      End Try

    End Using

  End Sub

  ''' <summary>
  ''' 基準となる円を選択
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub ButtonBase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonBase.Click
    Me.Hide()

    ' The <or ... or> operator pair lets the pick accept entities of type CIRCLE or ARC.
    Dim FilterList(3) As TypedValue

    With FilterList
      .SetValue(New TypedValue(DxfCode.Operator, "<or"), 0)
      .SetValue(New TypedValue(DxfCode.Start, "CIRCLE"), 1)
      .SetValue(New TypedValue(DxfCode.Start, "ARC"), 2)
      .SetValue(New TypedValue(DxfCode.Operator, "or>"), 3)
    End With
    Me.oIdArc = SelectOnScreenSingle(FilterList, "基準となる円または円弧を選択")

    ' Label2's text records whether a base is chosen, and the OK-enable checks here and in
    ' ButtonSelect_Click compare against it.
    If Me.oIdArc.IsNull Then
      AcadMessage("円または円弧を選択してください")
      Me.Label2.Text = "基準円 : 未選択"
      Me.Label2.ForeColor = Color.Red
    Else
      Me.Label2.Text = "基準円 : 選択済"
      Me.Label2.ForeColor = Color.Black
    End If
    dim nSelectionSet as integer
    nSelectionSet=1
    SolneviaClearSelectionSet(nSelectionSet)

    If Me.Label2.Text = "基準円 : 選択済" And Not IsNothing(Me.oIds) Then
      If Me.oIds.Count > 0 Then
        Me.ButtonOK.Enabled = True
      End If
    Else
      Me.ButtonOK.Enabled = False
    End If
    Me.Show()

  End Sub

  ''' <summary>
  ''' 繰り返し図形を選択
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub ButtonSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSelect.Click
    Me.Hide()

    oIds = SelectOnScreen(Nothing, "オブジェクトを選択")
    ' A cancelled pick yields an empty array, so the Count calls below work.
    If oIds Is Nothing Then oIds = New ObjectId() {}

    Me.Label3.Text = "選択図形 : " & oIds.Count.ToString & " 個"

    If oIds.Count > 0 Then
      Me.Label3.ForeColor = Color.Black
    Else
      Me.Label3.ForeColor = Color.Red
    End If

    If Me.Label2.Text = "基準円 : 選択済" And Not IsNothing(Me.oIds) Then
      If Me.oIds.Count > 0 Then
        Me.ButtonOK.Enabled = True
      End If
    Else
      Me.ButtonOK.Enabled = False
    End If
    Me.Show()
  End Sub

  ''' <summary>
  ''' 文字列より配列数を取得
  ''' </summary>
  ''' <param name="strTemp"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Private Function GetLengthList(ByVal strTemp As String) As List(Of Double)

    ''文字列分割
    Dim pointer, i As Integer
    Dim strL As List(Of Double) = New List(Of Double)
    pointer = 0

    If InStr(strTemp, ",") > 0 Then
      i = InStr(strTemp, ",")
    Else
      i = 0
    End If

    ' While(i) treats any nonzero comma position as true. Each pass cuts off the text before the
    ' first comma and keeps the rest.
    While (i)
      ''カンマで分割された文字列がある
      Dim nextstr As String = Strings.Left(strTemp, i - 1)
      ''i番目の文字列を削除
      strTemp = Mid(strTemp, i + 1)

      ' A token of the form value*count adds value count times, so "100,50*3" yields 100, 50, 50,
      ' 50. The count string is converted implicitly by the For loop, and a count below 1 adds
      ' nothing.
      If InStr(nextstr, "*") > 0 Then
        ''複数個
        Dim strL_C As String = Strings.Left(nextstr, InStr(nextstr, "*") - 1)

        ''合いの子（個数と判断）
        Dim strL_n As String = Mid(nextstr, InStr(nextstr, "*") + 1)

        For MinCnt As Integer = 1 To strL_n
          strL.Add(CType(strL_C, Double))
        Next
      Else
        ''１つ
        strL.Add(CType(nextstr, Double))
      End If

      If InStr(strTemp, ",") > 0 Then
        i = InStr(strTemp, ",")
      Else
        i = 0
      End If
    End While

    ' The text after the last comma, or the whole string when there is no comma, is parsed the
    ' same way. Empty input or a trailing comma sends an empty string to CType, which raises a
    ' conversion error.
    If InStr(strTemp, "*") > 0 Then
      ''複数個
      Dim strL_C As String = Strings.Left(strTemp, InStr(strTemp, "*") - 1)
      ''合いの子（個数と判断）
      Dim strL_n As String = Mid(strTemp, InStr(strTemp, "*") + 1)

      For MinCnt As Integer = 1 To strL_n
        strL.Add(CType(strL_C, Double))
      Next
    Else
      ''１つ
      strL.Add(CType(strTemp, Double))
    End If

    GetLengthList = strL

  End Function

#End Region

End Class
