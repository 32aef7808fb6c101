' Stand-in for AutoCAD's managed API: Autodesk.AutoCAD.Windows status bar panes.
Namespace Autodesk.AutoCAD.Windows

    <Flags>
    Public Enum PaneStyles
        Normal = 1
        NoBorders = 2
        PopOut = 4
        Pushed = 8
        Stretch = 16
        Command = 32
        PopUp = 64
        Borderless = 128
    End Enum

    Public Enum StatusBarMouseButton
        Left = 0
        Right = 1
        Middle = 2
    End Enum

    Public Class StatusBarMouseDownEventArgs
        Inherits EventArgs
        Public ReadOnly Property Button As StatusBarMouseButton
        Public ReadOnly Property X As Integer
        Public ReadOnly Property Y As Integer
        Public ReadOnly Property DoubleClick As Boolean
        Public Sub New(button As StatusBarMouseButton, x As Integer, y As Integer, doubleClick As Boolean)
            Me.Button = button : Me.X = x : Me.Y = y : Me.DoubleClick = doubleClick
        End Sub
    End Class
    Public Delegate Sub StatusBarMouseDownEventHandler(sender As Object, e As StatusBarMouseDownEventArgs)

    Public Class StatusBarItem
        Public Property Text As String = ""
        Public Property ToolTipText As String = ""
        Public Property Visible As Boolean = True
        Public Property Enabled As Boolean = True
        Public Property Icon As Icon
        Public Event MouseDown As StatusBarMouseDownEventHandler
        ''' <summary>Clicks the item, as a user would on the status bar.</summary>
        Public Sub Click(Optional button As StatusBarMouseButton = StatusBarMouseButton.Left)
            RaiseEvent MouseDown(Me, New StatusBarMouseDownEventArgs(button, 0, 0, False))
        End Sub
    End Class

    Public Class Pane
        Inherits StatusBarItem
        Public Property Style As PaneStyles = PaneStyles.Normal
        Public Property MinimumWidth As Integer
        Public Property MaximumWidth As Integer
    End Class

    Public Class TrayItem
        Inherits StatusBarItem
    End Class

    Public Class PaneCollection
        Inherits List(Of Pane)
        Public Shadows Function Add(p As Pane) As Integer
            MyBase.Add(p)
            Return Count - 1
        End Function
    End Class

    Public Class TrayItemCollection
        Inherits List(Of TrayItem)
    End Class

    Public Class StatusBar
        Public ReadOnly Property Panes As New PaneCollection()
        Public ReadOnly Property TrayItems As New TrayItemCollection()
        ''' <summary>
        ''' Update and CloseBubbleWindows do nothing in this stub. In AutoCAD, Update refreshes the
        ''' status bar and CloseBubbleWindows closes its bubble windows.
        ''' </summary>
        Public Sub Update()
        End Sub
        Public Sub CloseBubbleWindows()
        End Sub
    End Class

End Namespace
