Imports ac = Autodesk.AutoCAD
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Application

''' <summary>
''' Adds a custom pane to the active document's status bar and flips the pane's style between
''' bordered and borderless on each click.
''' </summary>
Public Class ButtonOnStatusbar

    Public Shared Sub AddDocumentPane()
        Dim dockPane As New ac.Windows.Pane()
        dockPane.Enabled = True
        dockPane.Visible = True

        ' test for ToggleButton (style).
        dockPane.Style = ac.Windows.PaneStyles.Command
        dockPane.Text = "TEST TEST"
        dockPane.ToolTipText = "テストです!"
        AddHandler dockPane.MouseDown, AddressOf OnDocMouseDown

        ' The pane is attached only to the document that is active at call time, and every call
        ' adds another pane.
        acApp.DocumentManager.MdiActiveDocument.StatusBar.Panes.Add(dockPane)
        acApp.DocumentManager.MdiActiveDocument.StatusBar.Update()

    End Sub 'AddDocumentPane

    Private Shared Sub OnDocMouseDown(ByVal sender As Object, ByVal e As ac.Windows.StatusBarMouseDownEventArgs)

        Dim newTxt As String
        Dim docPane As ac.Windows.Pane = CType(sender, ac.Windows.Pane)
        ' The pane style itself serves as the on/off state: it starts as Command, so the first
        ' click switches it to NoBorders and reports "de-activated".
        If docPane.Style = ac.Windows.PaneStyles.NoBorders Then
            docPane.Style = ac.Windows.PaneStyles.Command
            newTxt = "The document button is activated."
        Else
            docPane.Style = ac.Windows.PaneStyles.NoBorders
            newTxt = "The document button is de-activated."
        End If
        ' Update is needed for the style change to show on the status bar.
        acApp.DocumentManager.MdiActiveDocument.StatusBar.Update()

        acApp.ShowAlertDialog(newTxt)
    End Sub 'OnDocMouseDown

End Class 'ButtonOnStatusbar
