' Lets the user place an AutoCAD multileader with MText content point by point through an
' EntityJig. The constructor builds the MLeader, applies the optional style, layer, color,
' linetype, weight and annotative settings, and adds one leader cluster. Sampler reads the next
' cursor point into TempPoint, with a prompt chosen by how many points Points already holds.
' Update then drags the last vertex and the text to follow that point. Update only changes the
' entity once AddVertex has stored a point, because the first AddVertex call creates the leader
' line that Update edits.
Option Compare Text

Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices

Public Class MLeaderJig : Inherits EntityJig
    ''' <summary>
    ''' Confirmed points in the order they were added; its Count picks the prompt in Sampler and
    ''' gates Update.
    ''' </summary>
    Public Points As Point3dCollection
    ''' <summary>
    ''' Latest sampled cursor point, shared by Sampler, Update and AddVertex; it starts as the
    ''' default Point3d, the origin.
    ''' </summary>
    Private TempPoint As Point3d
    Private LText As String
    Private LeaderIndex As Integer
    ''' <summary>
    ''' Stays -1 until the first AddVertex creates the leader line.
    ''' </summary>
    Private LeaderLineIndex As Integer

    Public Sub New(LText As String, Optional dStyle As String = "", Optional dRotate As Double = 0.0F, _
                   Optional LyrName As String = "", Optional Color As Autodesk.AutoCAD.Colors.Color = Nothing, Optional TxtColor As Autodesk.AutoCAD.Colors.Color = Nothing, _
                           Optional LineTypeName As String = "", Optional LinetypeScale As Double = 1.0F, Optional LineWeight As LineWeight = LineWeight.ByLayer, Optional Annotation As Boolean = False)


        MyBase.New(New MLeader)
        Me.LText = LText
        Points = New Point3dCollection()

        ' Entityに初期設定値を代入
        With TryCast(MyBase.Entity, MLeader)
            .SetDatabaseDefaults()

            ' 引き出し線モードを設定
            Dim MText As New MText
            ' The MText serves only as a template: it is assigned to the leader, its default
            ' TextHeight is copied, and then it is disposed.
            MText.Contents = LText
            MText.SetDatabaseDefaults()
            MText.Rotation = 0.0F
            If IsNothing(TxtColor) = False Then MText.Color = TxtColor
            .ContentType = ContentType.MTextContent
            .MText = MText
            .SetDatabaseDefaults()
            .TextHeight = MText.TextHeight
            MText.Dispose()

            Dim NewStyleId As ObjectId, LayerId As ObjectId, LineTypeId As ObjectId, Number As ObjectId
            '文字スタイル設定
            If dStyle <> String.Empty Then
                NewStyleId = New ObjectId
                Using tools As New ComTools : NewStyleId = tools.GetMLeaderStyleoId(dStyle) : End Using
                ' Number is never assigned, so it holds the null ObjectId; the style is applied
                ' only when the lookup returned a non-null id.
                If NewStyleId <> Number Then .MLeaderStyle = NewStyleId    '文字スタイルの設定
            End If


            If LyrName <> String.Empty Then LayerId = Tools.GetLayer(LyrName, 7) : If IsNothing(LayerId) = False Then .LayerId = LayerId
            If IsNothing(Color) = False Then .Color = Color
            If LineTypeName <> String.Empty Then LineTypeId = Tools.GetLineType(LineTypeName) : If IsNothing(LineTypeId) = False Then .LinetypeId = LineTypeId
            .LinetypeScale = LinetypeScale
            .LineWeight = LineWeight


            'アノテーション設定
            If Annotation = True Then .Annotative = AnnotativeStates.True


            'LeaderIndexを取得
            LeaderIndex = .AddLeader()
            LeaderLineIndex = -1

        End With

    End Sub

    Protected Overrides Function Sampler(ByVal prompts As JigPrompts) As SamplerStatus
        Dim opts As New JigPromptPointOptions()
        '矢印の位置を指定し始めるまでは、長さ(ラバーバンド) は表示しません。
        opts.UserInputControls = (UserInputControls.Accept3dCoordinates Or _
        UserInputControls.NoNegativeResponseAccepted)
        ' For the first point, Enter is accepted and no rubber band is shown. For the second
        ' point, Enter is not accepted, so the leader gets at least two points. From the third
        ' point on, Enter or the End keyword is accepted.
        If Points.Count = 0 Then
            opts.UserInputControls = opts.UserInputControls Or _
                UserInputControls.NullResponseAccepted
            opts.Message = vbLf & "引出線の矢印の位置を指定: "
            opts.UseBasePoint = False  '最初の基準点は、不要。
        ElseIf Points.Count = 1 Then
            opts.BasePoint = Points.Item(Points.Count - 1)
            opts.UseBasePoint = True   '2番目の基準点は、設定します。
            opts.Message = vbLf & "次の点を指定: "
        ElseIf (Points.Count > 1) Then
            opts.UserInputControls = opts.UserInputControls Or _
                UserInputControls.NullResponseAccepted
            opts.BasePoint = Points.Item(Points.Count - 1)
            opts.UseBasePoint = True   '3番目の基準点以降は、設定します。
            opts.SetMessageAndKeywords( _
            vbLf & "次の点を指定 または [終了(E)]: ", "End")   'Endキー追加
        Else
            Return SamplerStatus.Cancel
        End If
        Dim res As PromptPointResult = prompts.AcquirePoint(opts)
        ' Option Compare Text makes this comparison case-insensitive, so "end" also matches.
        If res.Status = PromptStatus.Keyword AndAlso res.StringResult = "End" Then   '終了キーならば、結果を返す。
            Return SamplerStatus.Cancel
        End If
        ' An unchanged point returns NoChange, so Update is skipped. Only an OK result is stored.
        ' Anything else that reaches the end returns Cancel.
        If (TempPoint = res.Value) Then
            Return SamplerStatus.NoChange
        ElseIf (res.Status = PromptStatus.OK) Then
            TempPoint = res.Value
            Return SamplerStatus.OK
        End If
        Return SamplerStatus.Cancel
    End Function


    Protected Overrides Function Update() As Boolean
        Try
            If Points.Count > 0 Then
                With TryCast(MyBase.Entity, MLeader)
                    'ラバーバンド
                    .SetLastVertex(LeaderLineIndex, TempPoint)

                    'テキスト位置の算定
                    Dim dLine As Vector3d = .GetDogleg(LeaderIndex)
                    Dim DoglegL As Double = .DoglegLength
                    Dim LandingG As Double = .LandingGap()
                    ' Puts the text past the cursor, along the dogleg, by the dogleg length plus
                    ' the landing gap. For example, direction (1,0,0), length 8, gap 2 and cursor
                    ' (100,50,0) give (110,50,0).
                    .TextLocation = TempPoint + (DoglegL + LandingG) * dLine

                End With
            End If
        Catch ex As System.Exception
            ' The error is shown on the active document's command line, and False tells the jig
            ' the update failed.
            With Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
                .Editor.WriteMessage(vbLf & "エラー: " & ex.Message)
            End With
            Return False
        End Try
        Return True
    End Function


    '指定点を追加
    Public Sub AddVertex()
        With TryCast(MyBase.Entity, MLeader)
            If Points.Count = 0 Then
                ' On the first point the arrow goes at TempPoint, and a placeholder last vertex at
                ' the origin is added. Update's SetLastVertex then moves that placeholder to the
                ' cursor.
                LeaderLineIndex = .AddLeaderLine(LeaderIndex)
                .AddFirstVertex(LeaderLineIndex, TempPoint)
                .AddLastVertex(LeaderLineIndex, New Point3d(0.0F, 0.0F, 0.0F))
            Else
                .AddLastVertex(LeaderLineIndex, TempPoint)
            End If

            .TextAttachmentType = TextAttachmentType.AttachmentBottomOfTop
            .TextAlignmentType = TextAlignmentType.LeftAlignment
            ' Points is added to after the vertex, so Count equals the number of confirmed points.
            Points.Add(TempPoint)
        End With

    End Sub

    '指定点を削除
    Public Sub RemoveLastVertex()
        With TryCast(MyBase.Entity, MLeader)
            If Points.Count > 0 Then
                If Points.Count >= 1 Then

                    'テキスト位置の算定
                    Dim dLine As Vector3d = .GetDogleg(LeaderIndex)
                    Dim DoglegL As Double = .DoglegLength
                    Dim LandingG As Double = .LandingGap()
                    ' Uses the same offset as Update, measured from the last confirmed point
                    ' instead of the cursor. Points and the leader vertices are left unchanged.
                    .TextLocation = Points.Item(Points.Count - 1) + (DoglegL + LandingG) * dLine
                End If
            End If
        End With

    End Sub

    ''' <summary>
    ''' Returns the MLeader that the jig built and edited.
    ''' </summary>
    Public Function GetEntity() As Entity
        Return MyBase.Entity
    End Function

End Class
