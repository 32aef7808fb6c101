Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices
Imports adds
Imports IxveNia.SolneviaEditorInput

''' <summary>
''' ADDS_LayerChange: lists the drawing's layers; OK hides the dialog, asks for objects and puts them on the chosen
''' layer; Cancel closes it.
''' </summary>
Public Class FrmLayerChange

    Private Sub FrmLayerChange_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim LayerNames As ArrayList = Nothing
        ListBoxLayers.Items.Clear()
        If Tools.getLayerNames(LayerNames) Then
            For Each LayerName As String In LayerNames
                ListBoxLayers.Items.Add(LayerName)
            Next
        End If
        ' The current layer is chosen at first.
        Dim Index As Integer = ListBoxLayers.FindStringExact(SysVar.SysVarString("CLAYER"))
        If Index >= 0 Then ListBoxLayers.SelectedIndex = Index
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonOK.Click
        If ListBoxLayers.SelectedItem Is Nothing Then
            SolneviaMessage.CriticalMessage("画層を選択してください")
            Exit Sub
        End If
        Dim LayerName As String = ListBoxLayers.SelectedItem.ToString

        Me.Hide()
        Dim Ids As ObjectId() = Tools.SelectOnScreen(Nothing, "画層を変更するオブジェクトを選択")
        If Ids IsNot Nothing Then
            Dim Count As Integer = 0
            For Each Id As ObjectId In Ids
                If Tools.EntLayer(Id, LayerName) Then Count += 1
            Next
            SolneviaMessage.AcadMessage(Count.ToString & " 個のオブジェクトを画層 " & LayerName & " に変更しました")
        End If
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
