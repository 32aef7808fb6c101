' Routes text to one of five outputs chosen by a WriteMode value: the debug listener, the active
' AutoCAD document's command line, a critical or an information message box, or the Windows event
' log. Each instance carries only its mode, which the constructor sets to AcadCommandLine, and
' WriteMessage switches on it. The public shared helpers are the entry points. Each one builds a
' fresh instance, sets the mode, sometimes frames the text with line breaks and the Prompt
' setting, and writes once, so no state carries over between calls. ErrMessage is the error path
' used across the library: it writes a short tagged line and, when given an exception, also shows
' a detailed message box.
Option Compare Text

Imports System.Diagnostics

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput


Namespace SolneviaEditorInput

    ''' -----------------------------------------------------------------------------
    ''' Project	 : SolneviaRuntime
    ''' Class	 : SolneviaMessage
    ''' 
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' メッセージを出力する
    ''' 	アプリケーション
    '''     ダイナミックリンクライブラリー
    '''     ** フォームアプリケーションは以下の方法でOK
    ''' 	'ダイアログ表示
    ''' 	MsgBox("A test message box.")
    '''	　**コンソールアプリケーションは以下の方法でOK
    ''' 	Console.WriteLine("A Sample Message")
    '''　 ** AutoCADに介する場合は以下の方法でOK
    '''	　editor.WriteMessage("A sample message.")
    ''' </summary>
    Public Class SolneviaMessage
        Private Const _CLASS_NAME As String = "SolneviaMessage"

        'メッセージ出力モード
        Private _imode As SolneviaRuntime.SolneviaDefine.WriteMode

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        ''' -----------------------------------------------------------------------------
        Public Sub New()
            _imode = IxveNia.SolneviaRuntime.SolneviaDefine.WriteMode.AcadCommandLine
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' 出力モード
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        ''' -----------------------------------------------------------------------------
        Friend Property Mode() As IxveNia.SolneviaRuntime.SolneviaDefine.WriteMode
            Get
                Return _imode
            End Get
            Set(value As IxveNia.SolneviaRuntime.SolneviaDefine.WriteMode)
                _imode = value
            End Set
        End Property

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' メッセージ出力
        ''' </summary>
        ''' <param name="Msg">メッセージ</param>
        ''' <remarks>
        ''' </remarks>
        ''' -----------------------------------------------------------------------------
        Friend Sub WriteMessage(ByVal Msg As String)
            ' There is no Case Else, so a mode outside the five listed values writes nothing and
            ' raises no error. The values are matched by equality, so a combined value such as 3
            ' (AcadCommandLine Or MessageBoxCritical) produces no output.
            Select Case _imode
                Case _
                    IxveNia.SolneviaRuntime.SolneviaDefine.WriteMode.DebugWrite
                    Debug.WriteLine(Msg)
                Case _
                    IxveNia.SolneviaRuntime.SolneviaDefine.WriteMode.AcadCommandLine
                    ' Needs an open document, because the editor is taken from MdiActiveDocument
                    ' at call time and the text goes to whichever document is active.
                    ' Editor.WriteMessage adds no line break of its own, so callers supply any
                    ' breaks.
                    Dim editor As Editor = Application.DocumentManager.MdiActiveDocument.Editor
                    editor.WriteMessage(Msg)
                    editor = Nothing
                Case _
                    IxveNia.SolneviaRuntime.SolneviaDefine.WriteMode.MessageBoxCritical
                    ' The foreground flag makes the box the foreground window, and the title comes
                    ' from the AppName setting. MsgBox blocks until the user closes it.
                    MsgBox(Msg, MsgBoxStyle.Critical Or vbMsgBoxSetForeground, My.Settings.AppName)
                Case _
                    IxveNia.SolneviaRuntime.SolneviaDefine.WriteMode.MessageBoxInformation
                    MsgBox(Msg, MsgBoxStyle.Information Or vbMsgBoxSetForeground, My.Settings.AppName)
                Case _
                    IxveNia.SolneviaRuntime.SolneviaDefine.WriteMode.EventLog
                    ' The Using block disposes the EventLog object after the entry is written, and
                    ' also when writing throws.
                    Using evtLog As New EventLog()

                    'ソースが存在しないなら
                    If (Not EventLog.SourceExists("SolneviaLibrary")) Then
                        'ソースを作成
                        'ソースの作成には、管理者権限が必要
                        EventLog.CreateEventSource("SolneviaLibrary", "Message")
                        '連続してイベントログを設定する場合は、戻って再起動やり直しが必要
                    End If

                    evtLog.Source = "SolneviaLibrary" 'イベントログのソース設定
                    ' The source must be set before WriteEntry, which records the text under that
                    ' source as an information entry.
                    evtLog.WriteEntry(Msg) 'ソースに対してエントリ設定
                    End Using
            End Select
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' デバッグメッセージ
        ''' </summary>
        ''' <param name="Msg">メッセージ</param>
        ''' <remarks>
        ''' </remarks>
        ''' -----------------------------------------------------------------------------
        Public Shared Sub DebugMessage(ByVal Msg As String)
            ' Frames the text as CRLF, Prompt setting, text, CRLF. For example, a Prompt of ">"
            ' and a Msg of "abc" gives "\r\n>abc\r\n".
            Msg = vbCrLf & My.Settings.Prompt & Msg & vbCrLf
            Dim obj As New SolneviaMessage()
            obj.Mode = IxveNia.SolneviaRuntime.SolneviaDefine.WriteMode.DebugWrite
            obj.WriteMessage(Msg)
            obj.Mode = IxveNia.SolneviaRuntime.SolneviaDefine.WriteMode.AcadCommandLine
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' コマンドラインモード(製品出荷の際は使用禁止)
        ''' </summary>
        ''' <param name="Msg">メッセージ</param>
        ''' <remarks>
        ''' </remarks>
        ''' -----------------------------------------------------------------------------
        Public Shared Sub AcadMessage(ByVal Msg As String)
            ' Uses the same framing as DebugMessage but sends it to the command line. Unlike
            ' AcadDebugMessage, this call is never removed from builds.
            Msg = vbCrLf & My.Settings.Prompt & Msg & vbCrLf
            Dim obj As New SolneviaMessage()
            obj.Mode = IxveNia.SolneviaRuntime.SolneviaDefine.WriteMode.AcadCommandLine
            obj.WriteMessage(Msg)
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' (デバッグモードの場合)コマンドラインモード
        ''' </summary>
        ''' <param name="Msg">メッセージ</param>
        ''' <remarks>
        ''' </remarks>
        ''' -----------------------------------------------------------------------------
        <Conditional("Debug")>
        Public Shared Sub AcadDebugMessage(ByVal Msg As String)
            ' Because of the Conditional attribute, calls to this method are compiled only where
            ' the Debug symbol is defined. Without it the whole call disappears, including the
            ' evaluation of its argument.
            Msg = vbCrLf & My.Settings.Prompt & Msg & vbCrLf
            Dim obj As New SolneviaMessage()
            obj.Mode = IxveNia.SolneviaRuntime.SolneviaDefine.WriteMode.AcadCommandLine
            obj.WriteMessage(Msg)
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' クリティカルモード
        ''' </summary>
        ''' <param name="Msg">メッセージ</param>
        ''' <remarks>
        ''' </remarks>
        ''' -----------------------------------------------------------------------------
        Public Shared Sub CriticalMessage(ByVal Msg As String)
            ' No line-break framing is added: the text is shown exactly as given in a critical
            ' message box, which blocks until closed.
            Dim obj As New IxveNia.SolneviaEditorInput.SolneviaMessage()
            obj.Mode = IxveNia.SolneviaRuntime.SolneviaDefine.WriteMode.MessageBoxCritical
            obj.WriteMessage(Msg)
            obj.Mode = IxveNia.SolneviaRuntime.SolneviaDefine.WriteMode.AcadCommandLine
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' インフォメーションモード(製品出荷の際は使用禁止)
        ''' </summary>
        ''' <param name="Msg">メッセージ</param>
        ''' <remarks>
        ''' </remarks>
        ''' -----------------------------------------------------------------------------
        Public Shared Sub InformationMessage(ByVal Msg As String)
            ' Same as CriticalMessage but with the information icon; the text is not framed
            ' either.
            Dim obj As New IxveNia.SolneviaEditorInput.SolneviaMessage()
            obj.Mode = IxveNia.SolneviaRuntime.SolneviaDefine.WriteMode.MessageBoxInformation
            obj.WriteMessage(Msg)
            obj.Mode = IxveNia.SolneviaRuntime.SolneviaDefine.WriteMode.AcadCommandLine
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' エラーメッセージモード
        ''' </summary>
        ''' <param name="ex">例外オブジェクト</param>
        ''' <param name="Msg">　メッセージ</param>
        ''' <remarks>
        ''' </remarks>
        ''' -----------------------------------------------------------------------------
        Public Shared Sub ErrMessage(ByVal ex As Exception, Optional ByVal Msg As String = "")
            ' The tag is joined with no space. For example, "SolneviaSelectionSetX.err001" becomes
            ' "(Error)SolneviaSelectionSetX.err001".
            Dim strMsg As String = "(Error)"

            If (Len(Msg) > 0) Then
                ' With a tag, the line is "(Error)", the tag, CRLF and the exception message in
                ' full-width parentheses. For example, tag "X.err001" and message "boom" give
                ' "(Error)X.err001\r\n（boom）". With no tag, only "(Error)" and the message are
                ' written.
                strMsg = strMsg & Msg & vbCrLf & "（" & ex.Message & "）"
            Else
                strMsg = strMsg & ex.Message
            End If

            Dim obj As New IxveNia.SolneviaEditorInput.SolneviaMessage()
            obj.Mode = IxveNia.SolneviaRuntime.SolneviaDefine.WriteMode.AcadCommandLine
            ' The command-line text is written before the modal dialog opens, so it is already
            ' visible while the dialog blocks.
            obj.WriteMessage(strMsg)

            ' The dialog shows the exception's message, type name and stack trace, one per line.
            ' The caller's tag appears only on the command line.
            strMsg = ex.Message & vbCrLf & ex.GetType.Name & vbCrLf & ex.StackTrace

            obj.Mode = IxveNia.SolneviaRuntime.SolneviaDefine.WriteMode.MessageBoxCritical
            obj.WriteMessage(strMsg)
            obj.Mode = IxveNia.SolneviaRuntime.SolneviaDefine.WriteMode.AcadCommandLine
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' エラーメッセージモード(例外オブジェクトを引数に含まないメソッド)
        ''' </summary>
        ''' <param name="Msg">　メッセージ</param>
        ''' <remarks>
        ''' </remarks>
        ''' -----------------------------------------------------------------------------
        Public Shared Sub ErrMessage(Optional ByVal Msg As String = "")
            Dim strMsg As String = "(Error)"

            ' An empty Msg writes nothing at all. Otherwise "(Error)", Msg and CRLF go to the
            ' command line with no leading break, so "X.err002" gives "(Error)X.err002\r\n".
            If (Len(Msg) > 0) Then
                strMsg &= Msg & vbCrLf
                Dim obj As New IxveNia.SolneviaEditorInput.SolneviaMessage()
                obj.Mode = IxveNia.SolneviaRuntime.SolneviaDefine.WriteMode.AcadCommandLine
                obj.WriteMessage(strMsg)
            End If
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' イベントログ(トレース)
        ''' </summary>
        ''' <param name="Msg">　メッセージ</param>
        ''' <remarks>
        ''' </remarks>
        ''' -----------------------------------------------------------------------------
        Private Shared Sub EvnetLogMessage(ByVal Msg As String)
            ' Uses the same framing as DebugMessage but writes through the EventLog mode, so it
            ' relies on the source registration done in WriteMessage.
            Msg = vbCrLf & My.Settings.Prompt & Msg & vbCrLf
            Dim obj As New SolneviaMessage()
            obj.Mode = IxveNia.SolneviaRuntime.SolneviaDefine.WriteMode.EventLog
            obj.WriteMessage(Msg)
            obj.Mode = IxveNia.SolneviaRuntime.SolneviaDefine.WriteMode.AcadCommandLine
        End Sub
    End Class

End Namespace
