' Editing commands for dimension entities in the working drawing. Each command takes dimensions
' from the pickfirst set through SolneviaGetSelectedSSet, or else from an on-screen selection
' filtered to DIMENSION, and opens them inside one transaction. It then either edits them in place
' or erases them and rebuilds them with SolneviaAddRotateDimension. Commands that merge or split
' linear dimensions gather extension-line origins and order them with CompareByX or CompareByY.
' Each non-empty command aborts on an exception and disposes its transaction in Finally, so
' leaving before Commit discards the edits.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors

Imports IxveNia
Imports IxveNia.SolneviaLibrary
Imports IxveNia.SolneviaEditorInput

Imports adds
Imports adds.Tools

Module AeckDimension

	'*************************************************************************
	'DESCRIPTION
	' [寸法] [同一線上寸法の連続]
	' Ver 4.2.21 2006/5/31
	'*************************************************************************
	Friend Sub AECK_Dim_Sum()
		Dim LO_DB As Database = HostApplicationServices.WorkingDatabase
		Dim LO_TM As TransactionManager = LO_DB.TransactionManager
		' The <or ... or> pair wraps a single type test, so any entity of type DIMENSION passes,
		' whatever its subtype; this is why the loops below still check for RotatedDimension.
		Dim LO_SS_FType() As TypedValue = {New TypedValue(CInt(DxfCode.Operator), "<or"),
		 New TypedValue(CInt(DxfCode.Start), "DIMENSION"),
		 New TypedValue(CInt(DxfCode.Operator), "or>")}
		Dim LO_TR As Transaction = LO_TM.StartTransaction	'トランザクションスタート
		Try
			Dim SS_Select As ObjectId() = Nothing
			Dim LO_List As New System.Collections.Generic.List(Of Point3d)

			Dim IsGuramu As Boolean = False
			Dim i_CountSelect As Integer
			i_CountSelect = 1
			' A positive return means a preselected set was taken and counted; otherwise the user
			' is asked to pick dimensions.
			If SolneviaGetSelectedSSet(SS_Select, i_CountSelect) > 0 Then
				SolneviaMessage.AcadMessage("認識された数: " & SS_Select.Count & vbCr)

			Else
				' 選択
				SS_Select = SelectOnScreen(LO_SS_FType, "寸法を選択")
			End If

			If Not IsNothing(SS_Select) Then
				' 選択した寸法がある場合、
				For Each id As ObjectId In SS_Select
					Dim LO_Enti As Entity = LO_TR.GetObject(id, OpenMode.ForRead)
					If TypeOf LO_Enti Is RotatedDimension Then
						Dim LO_Dim As RotatedDimension = LO_Enti
						' IsGuramu becomes True if any selected linear dimension has rotation
						' exactly 0. In that case all points are sorted by X, even when other
						' selected dimensions are rotated; otherwise they are sorted by Y.
						If LO_Dim.Rotation = 0 Then
							IsGuramu = True
						End If
						' Both extension-line origins of each linear dimension are added, so N
						' dimensions give 2N points. The combined span later runs from the first
						' sorted entry to the last.
						LO_List.Add(LO_Dim.XLine1Point)
						LO_List.Add(LO_Dim.XLine2Point)
					Else
						SolneviaMessage.AcadMessage("[長さ寸法] ではない図形があります")
					End If
				Next
				' Commit sits inside the selection branch. Objects were only read here, and the
				' point list built from them is used after the commit.
				LO_TR.Commit()	'トランザクションを終了
			End If

			If LO_List.Count > 1 Then
				If IsGuramu = True Then
					' Example: dimensions spanning X 0–100 and 100–250 give the points 0, 100,
					' 100, 250 after sorting, and the command below then runs from X 0 to X 250.
					LO_List.Sort(AddressOf CompareByX)
				Else
					LO_List.Sort(AddressOf CompareByY)
				End If
				Dim LO_List_View As New System.Collections.Generic.List(Of Point3d)
				For Each Pnt As Point3d In LO_List
					' Points are converted from WCS to UCS because the command line reads typed
					' coordinates in the current UCS.
					LO_List_View.Add(WcsToUcs(Pnt))
				Next
				Dim LO_Cmd As String = ""
				LO_Cmd &= "DIMLINEAR "
				' An _NOD object-snap override precedes each typed point. Only X and Y are
				' written, and the string stops after the second point, so the dimension-line
				' location is left to the DIMLINEAR command itself.
				LO_Cmd &= "_NOD " & LO_List_View(0).X & "," & LO_List_View(0).Y & " "
				LO_Cmd &= "_NOD " & LO_List_View.Last.X & "," & LO_List_View.Last.Y

				' Two cancels are sent ahead of the command string so that any command still
				' running is ended first.
				SendCancel()
				SendCancel()
				SendCommand(LO_Cmd)

			Else
				SolneviaMessage.AcadMessage("対象になる２つ以上の [長さ寸法] がありません")
			End If
		Catch ex As System.Exception
			LO_TR.Abort()	'トランザクションを中止
			SolneviaMessage.ErrMessage(ex, "")
		Finally
			If Not LO_TR Is Nothing Then
				LO_TR.Dispose()
			End If
		End Try
	End Sub	'AECK_Dim_Sum

	'*************************************************************************
	'DESCRIPTION
	' [寸法] [寸法線分割]
	' Ver 4.2.01 2006/5/27
	'*************************************************************************
	Friend Sub AECK_Dim_Break()
		Dim LO_DB As Database = HostApplicationServices.WorkingDatabase
		Dim LO_TM As TransactionManager = LO_DB.TransactionManager
		Dim LO_SS_FType() As TypedValue = {New TypedValue(CInt(DxfCode.Operator), "<or"),
		New TypedValue(CInt(DxfCode.Start), "DIMENSION"),
		New TypedValue(CInt(DxfCode.Operator), "or>")}
		Dim LO_TR As Transaction = LO_TM.StartTransaction	'トランザクションスタート
		Try
			' Only one dimension is taken here, and the pickfirst set is not checked.
			Dim SS_Select As ObjectId = SelectOnScreenSingle(LO_SS_FType, "寸法を選択")
			' 選択する
			If Not SS_Select.IsNull Then
				' 選択した寸法がある場合、
				Dim LO_Enti As Entity = LO_TR.GetObject(SS_Select, OpenMode.ForWrite)
				If TypeOf LO_Enti Is RotatedDimension Then
					' 長さ寸法がある場合
					Dim LO_Dim As RotatedDimension = LO_Enti

					' All display properties are copied before the dimension is erased, because
					' both new dimensions are built from these copies.
					Dim LO_XLine1Point As Point3d = LO_Dim.XLine1Point
					Dim LO_XLine2Point As Point3d = LO_Dim.XLine2Point
					Dim LO_DimLinePoint As Point3d = LO_Dim.DimLinePoint	' 寸法線位置
					Dim LD_DimScale As Double = LO_Dim.Dimscale	' 寸法尺度
					Dim LO_DimStyleName As String = LO_Dim.DimensionStyleName	' 寸法スタイル
					Dim LO_Rotation As Double = LO_Dim.Rotation	' 回転角
					Dim LO_Layer As String = LO_Dim.Layer	' レイヤ
					Dim LO_Color As Color = LO_Dim.Color	' 色
					Dim LO_Linetype As String = LO_Dim.Linetype	'線種
					Dim LD_LinetypeScale As Double = LO_Dim.LinetypeScale	'線種縮尺
					Dim LO_LineWeight As LineWeight = LO_Dim.LineWeight	'線の太さ

					' Arrow blocks, extension-line suppression, the separate-arrow flag and the
					' arrow size are not arguments of SolneviaAddRotateDimension. They are
					' therefore written to each new dimension after it is created.
					Dim DimBlk As ObjectId = LO_Dim.Dimblk
					Dim DimBlk1 As ObjectId = LO_Dim.Dimblk1
					Dim DimBlk2 As ObjectId = LO_Dim.Dimblk2
					Dim Dimsd1 As Boolean = LO_Dim.Dimsd1
					Dim Dimsd2 As Boolean = LO_Dim.Dimsd2
					Dim Dimsah As Boolean = LO_Dim.Dimsah
					Dim Dimasz As Double = LO_Dim.Dimasz

					Dim LO_Pnt As Point3d = Nothing
					Dim RetState As Boolean = False
					If RetState = False Then
						' The split point is picked with a rubber band from the first extension
						' origin, given in UCS; the result is converted back to WCS further down.
						RetState = SolneviaPrompt.GetPointRubberBandArea("追加する起点を指定", WcsToUcs(LO_XLine1Point), LO_Pnt)
					End If
					If RetState = True Then
						' 既存の寸法を削除
						EntDel(SS_Select)

						LO_Pnt = UcsToWcs(LO_Pnt)

						' The annotative state follows the dimension style: a False result from
						' getDimStyleAnno gives AnnotativeStates.False.
						Dim AnnoType As AnnotativeStates = AnnotativeStates.True
						If Not getDimStyleAnno(LO_DimStyleName) Then
							AnnoType = AnnotativeStates.False
						End If

						' First half, from the first origin to the picked point, on the original
						' dimension-line point and rotation. Example: origins at X 0 and X 300
						' split at X 120 give 0–120 here and 120–300 below.
						Dim id As ObjectId = SolneviaAddRotateDimension(LO_XLine1Point, LO_Pnt, LO_DimLinePoint, _
						 LD_DimScale, LO_DimStyleName, "", LO_Rotation, LO_Layer, LO_Color, _
						 LO_Linetype, LD_LinetypeScale, LO_LineWeight, AnnoType, _
						 False, False, 1)

						' The new dimension is opened in this same transaction, so the copied
						' overrides are saved with the Commit below.
						Dim LO_Entity As RotatedDimension = LO_TR.GetObject(id, OpenMode.ForWrite)
						LO_Entity.Dimblk = DimBlk
						LO_Entity.Dimblk1 = DimBlk1
						LO_Entity.Dimblk2 = DimBlk2
						LO_Entity.Dimsd1 = Dimsd1
						LO_Entity.Dimsd2 = Dimsd2
						LO_Entity.Dimsah = Dimsah
						LO_Entity.Dimasz = Dimasz

						id = SolneviaAddRotateDimension(LO_Pnt, LO_XLine2Point, LO_DimLinePoint, _
						 LD_DimScale, LO_DimStyleName, "", LO_Rotation, LO_Layer, LO_Color, _
						 LO_Linetype, LD_LinetypeScale, LO_LineWeight, AnnoType, False, False, 1)

						LO_Entity = LO_TR.GetObject(id, OpenMode.ForWrite)
						LO_Entity.Dimblk = DimBlk
						LO_Entity.Dimblk1 = DimBlk1
						LO_Entity.Dimblk2 = DimBlk2
						LO_Entity.Dimsd1 = Dimsd1
						LO_Entity.Dimsd2 = Dimsd2
						LO_Entity.Dimsah = Dimsah
						LO_Entity.Dimasz = Dimasz
					End If
				Else
					SolneviaMessage.AcadMessage("[長さ寸法] ではありません")
				End If
				' Commit also runs when the pick was cancelled or the entity was not linear;
				' nothing was changed in those cases.
				LO_TR.Commit()	'トランザクションを終了
			Else
				SolneviaMessage.AcadMessage("対象になる [長さ寸法] がありません")
			End If
		Catch ex As System.Exception
			LO_TR.Abort()	'トランザクションを中止
			SolneviaMessage.ErrMessage(ex, "")
		Finally
			If Not LO_TR Is Nothing Then
				LO_TR.Dispose()
			End If
		End Try
	End Sub


	'*************************************************************************
	'DESCRIPTION
	' [寸法] [寸法線統合]
	' Ver 4.2.01 2006/5/27
	'*************************************************************************

	Friend Sub AECK_Dim_Compo()
		Dim LO_DB As Database = HostApplicationServices.WorkingDatabase
		Dim LO_TM As TransactionManager = LO_DB.TransactionManager
		Dim LO_SS_FType() As TypedValue = {New TypedValue(CInt(DxfCode.Operator), "<or"),
		 New TypedValue(CInt(DxfCode.Start), "DIMENSION"),
		 New TypedValue(CInt(DxfCode.Operator), "or>")}
		Dim LO_TR As Transaction = LO_TM.StartTransaction	'トランザクションスタート

		' These are declared outside Try and overwritten by each linear dimension in the loop. The
		' merged dimension therefore takes its style, layer, color and overrides from the last
		' linear dimension processed.
		Dim LO_Color As Color
		Dim LD_Dimasz As Double

		Dim DimBlk As ObjectId
		Dim DimBlk1 As ObjectId
		Dim DimBlk2 As ObjectId
		Dim Dimsd1 As Boolean
		Dim Dimsd2 As Boolean
		Dim Dimsah As Boolean

		Try
			Dim SS_Select As ObjectId() = Nothing
			Dim LO_List As New System.Collections.Generic.List(Of Point3d)
			Dim LO_List_dim As New System.Collections.Generic.List(Of Point3d)
			Dim IsGuramu As Boolean = False
			Dim LD_DimScale As Double = -1.0#
			Dim LO_DimStyleName As String = ""
			Dim LO_Rotation As Double = 0.0#
			Dim LO_Layer As String = ""
			Dim LO_Linetype As String = ""
			Dim LD_LinetypeScale As Double = 1.0#
			Dim LO_LineWeight As LineWeight = LineWeight.ByLayer

			Dim i_CountSelect As Integer
			i_CountSelect = 1
			If SolneviaGetSelectedSSet(SS_Select, i_CountSelect) > 0 Then
				SolneviaMessage.AcadMessage("認識された数: " & SS_Select.Count & vbCr)

			Else
				' 選択
				SS_Select = SelectOnScreen(LO_SS_FType, "寸法を選択")
			End If

			If Not IsNothing(SS_Select) Then
				' 選択した寸法がある場合、
				For Each id As ObjectId In SS_Select
					Dim LO_Enti As Entity = LO_TR.GetObject(id, OpenMode.ForRead)
					If TypeOf LO_Enti Is RotatedDimension Then
						Dim LO_Dim As RotatedDimension = LO_Enti
						If LO_Dim.Rotation = 0 Then
							IsGuramu = True
						End If
						LD_DimScale = LO_Dim.Dimscale
						LO_DimStyleName = LO_Dim.DimensionStyleName
						LO_Rotation = LO_Dim.Rotation
						LO_Layer = LO_Dim.Layer
						LO_Color = LO_Dim.Color
						LO_Linetype = LO_Dim.Linetype
						LD_LinetypeScale = LO_Dim.LinetypeScale
						LO_LineWeight = LO_Dim.LineWeight

						DimBlk = LO_Dim.Dimblk
						DimBlk1 = LO_Dim.Dimblk1
						DimBlk2 = LO_Dim.Dimblk2
						Dimsd1 = LO_Dim.Dimsd1
						Dimsd2 = LO_Dim.Dimsd2
						Dimsah = LO_Dim.Dimsah
						LD_Dimasz = LO_Dim.Dimasz

						LO_List.Add(LO_Dim.XLine1Point)
						LO_List.Add(LO_Dim.XLine2Point)
						' Only the dimension-line point is kept from each dimension; after
						' sorting, the first of these positions the merged dimension.
						LO_List_dim.Add(LO_Dim.DimLinePoint)
						' Each source dimension is erased as soon as its values have been read.
						EntDel(id)
					Else
						SolneviaMessage.AcadMessage("[長さ寸法] ではない図形があります")
					End If
				Next
			End If

			' A single linear dimension already yields two points, so it passes this test and is
			' rebuilt from its own origins. Commit happens only in this branch.
			If LO_List.Count > 1 Then
				If IsGuramu = True Then
					LO_List.Sort(AddressOf CompareByX)
					LO_List_dim.Sort(AddressOf CompareByX)
				Else
					LO_List.Sort(AddressOf CompareByY)
					LO_List_dim.Sort(AddressOf CompareByY)
				End If

				Dim AnnoType As AnnotativeStates = AnnotativeStates.True
				If Not getDimStyleAnno(LO_DimStyleName) Then
					AnnoType = AnnotativeStates.False
				End If

				' The merged dimension spans from the first to the last sorted origin. The empty
				' text and the trailing False, False, 1 are the same in every call in this module.
				Dim id As ObjectId = SolneviaAddRotateDimension(LO_List(0), LO_List.Last, LO_List_dim(0), LD_DimScale, LO_DimStyleName, "", LO_Rotation, LO_Layer, LO_Color, LO_Linetype, LD_LinetypeScale, LO_LineWeight, AnnoType, False, False, 1)

				Dim LO_Entity As RotatedDimension = LO_TR.GetObject(id, OpenMode.ForWrite)
				LO_Entity.Dimblk = DimBlk
				LO_Entity.Dimblk1 = DimBlk1
				LO_Entity.Dimblk2 = DimBlk2
				LO_Entity.Dimsd1 = Dimsd1
				LO_Entity.Dimsd2 = Dimsd2
				LO_Entity.Dimsah = Dimsah
				LO_Entity.Dimasz = LD_Dimasz
				LO_TR.Commit()	'トランザクションを終了

			Else
				SolneviaMessage.AcadMessage("対象になる２つ以上の [長さ寸法] がありません")
			End If
		Catch ex As System.Exception
			LO_TR.Abort()	'トランザクションを中止
			SolneviaMessage.ErrMessage(ex, "")
		Finally
			If Not LO_TR Is Nothing Then
				LO_TR.Dispose()
			End If
		End Try
	End Sub	'AECK_Dim_Compo

	'*************************************************************************
	'DESCRIPTION
	' [寸法] [寸法文字前後に追加]
	' Ver 4.3.x.28 2008
	'*************************************************************************
	Friend Sub AECK_Dim_AddText(ByVal IsPrefix As Boolean)
		Dim LO_DB As Database = HostApplicationServices.WorkingDatabase
		Dim LO_TM As TransactionManager = LO_DB.TransactionManager
		Dim LO_SS_FType() As TypedValue = {New TypedValue(CInt(DxfCode.Operator), "<or"),
		 New TypedValue(CInt(DxfCode.Start), "DIMENSION"),
		 New TypedValue(CInt(DxfCode.Operator), "or>")}
		Dim LO_TR As Transaction = LO_TM.StartTransaction	'トランザクションスタート
		Try
			Dim SS_Select As ObjectId() = Nothing
			Dim i_CountSelect As Integer
			i_CountSelect = 1
			If SolneviaGetSelectedSSet(SS_Select, i_CountSelect) > 0 Then
				SolneviaMessage.AcadMessage("認識された数: " & SS_Select.Count & vbCr)
			Else
				' 選択
				SS_Select = SelectOnScreen(LO_SS_FType, "寸法を選択")
			End If

			If Not IsNothing(SS_Select) Then
				Dim StrAdd As String = Nothing
				' The string is asked for once and applied to every selected dimension.
				If SolneviaPrompt.GetString("追加する文字列", StrAdd, "") Then
					' 選択した寸法がある場合、
					Dim id As ObjectId
					For Each id In SS_Select
						Dim LO_Enti As Entity = LO_TR.GetObject(id, OpenMode.ForRead)
						' Any Dimension qualifies here, not only linear ones; other entities are
						' skipped without a message.
						If TypeOf LO_Enti Is Dimension Then
							Dim LO_Dim As Dimension = LO_Enti
							LO_Dim.UpgradeOpen()
							' An empty override shows the measured value. Setting it to <> keeps
							' that value visible once text is added around it.
							If Len(LO_Dim.DimensionText) = 0 Then LO_Dim.DimensionText = "<>"
							If IsPrefix Then
								' Prefix example: entering abc on an empty override gives abc<>,
								' which places abc before the measured value.
								LO_Dim.DimensionText = StrAdd & LO_Dim.DimensionText
							Else
								' In dimension text, \X starts the part below the dimension line,
								' so the suffix abc turns <> into <>\Xabc.
								LO_Dim.DimensionText = LO_Dim.DimensionText & "\X" & StrAdd
							End If
						End If
					Next
				End If
				' Commit also runs when the string prompt was cancelled; no dimension was changed
				' then.
				LO_TR.Commit()
				Application.UpdateScreen()
			End If
		Catch ex As System.Exception
			LO_TR.Abort()
			SolneviaMessage.ErrMessage(ex, "")
		Finally
			If Not LO_TR Is Nothing Then
				LO_TR.Dispose()
			End If
		End Try
	End Sub

	''' <summary>
	''' Switches the linear unit format of each selected dimension of any type. IsAdd True sets
	''' DIMLUNIT 6, the Windows desktop format, after FrmChgDim.SetThousandSep is given a comma;
	''' False sets DIMLUNIT 2, decimal.
	''' </summary>
	Friend Sub AECK_Dim_Comma(ByVal IsAdd As Boolean)
		Dim LO_DB As Database = HostApplicationServices.WorkingDatabase
		Dim LO_TM As TransactionManager = LO_DB.TransactionManager
		Dim LO_SS_FType() As TypedValue = {New TypedValue(CInt(DxfCode.Operator), "<or"),
		 New TypedValue(CInt(DxfCode.Start), "DIMENSION"),
		 New TypedValue(CInt(DxfCode.Operator), "or>")}
		Dim LO_TR As Transaction = LO_TM.StartTransaction	'トランザクションスタート
		Try
			Dim SS_Select As ObjectId() = Nothing
			Dim i_CountSelect As Integer
			i_CountSelect = 1
			If SolneviaGetSelectedSSet(SS_Select, i_CountSelect) > 0 Then
				SolneviaMessage.AcadMessage("認識された数: " & SS_Select.Count & vbCr)
			Else
				' 選択
				SS_Select = SelectOnScreen(LO_SS_FType, "寸法を選択")
			End If

			If Not IsNothing(SS_Select) Then
				' 選択した寸法がある場合、
				Dim id As ObjectId
				For Each id In SS_Select
					Dim LO_Enti As Entity = LO_TR.GetObject(id, OpenMode.ForRead)
					If TypeOf LO_Enti Is Dimension Then
						Dim LO_Dim As Dimension = LO_Enti
						LO_Dim.UpgradeOpen()
						If IsAdd Then
							'桁区切りをカンマ
							FrmChgDim.SetThousandSep(",")
							' SetThousandSep is called again for every dimension in the loop,
							' always with the same comma.
							LO_Dim.Dimlunit = 6
						Else
							LO_Dim.Dimlunit = 2
						End If
					End If
				Next
				LO_TR.Commit()	'トランザクションを終了
				Application.UpdateScreen()
			End If
		Catch ex As System.Exception
			LO_TR.Abort()	'トランザクションを中止
			SolneviaMessage.ErrMessage(ex, "")
		Finally
			If Not LO_TR Is Nothing Then
				LO_TR.Dispose()
			End If
		End Try
	End Sub	'AECK_Dim_Comma

	'*************************************************************************
	'DESCRIPTION
	' [寸法] [寸法補助線一括長さ変更]
	' Ver 4.2.01 2006/5/27
	'*************************************************************************
	Friend Sub AECK_DimExt_Chg()
		Dim LO_DB As Database = HostApplicationServices.WorkingDatabase
		Dim LO_TM As TransactionManager = LO_DB.TransactionManager
		Dim LO_SS_FType() As TypedValue = {New TypedValue(CInt(DxfCode.Operator), "<or"),
		 New TypedValue(CInt(DxfCode.Start), "DIMENSION"),
		 New TypedValue(CInt(DxfCode.Operator), "or>")}
		Dim LO_TR As Transaction = LO_TM.StartTransaction	'トランザクションスタート
		Try
			Dim SS_Select As ObjectId() = Nothing
			' Holds the linear dimensions to change, so that the length is fixed before any
			' dimension is written.
			Dim LO_List As New System.Collections.Generic.List(Of ObjectId)
			Dim i_CountSelect As Integer
			i_CountSelect = 1
			If SolneviaGetSelectedSSet(SS_Select, i_CountSelect) > 0 Then
				SolneviaMessage.AcadMessage("認識された数: " & SS_Select.Count & vbCr)

			Else
				' 選択
				SS_Select = SelectOnScreen(LO_SS_FType, "寸法を選択")
			End If

			If Not IsNothing(SS_Select) Then
				' 選択した寸法がある場合、
				Dim LO_Pnt As Point3d = Nothing
				Dim LO_Pnt2d As Point2d = Nothing
				Dim LO_Pnt_1 As Point3d = Nothing
				Dim LD_Dist As Double = 0.0#
				Dim IsDimExt As Boolean = False
				For Each id As ObjectId In SS_Select
					Dim LO_Enti As Entity = LO_TR.GetObject(id, OpenMode.ForRead)
					If TypeOf LO_Enti Is RotatedDimension Then
						Dim LO_Dim As RotatedDimension = LO_Enti
						LO_Dim.UpgradeOpen()
						' Only the first linear dimension drives the prompt. IsDimExt stops later
						' ones from asking again, so one length applies to all of them.
						If IsDimExt = False Then
							If SolneviaPrompt.GetPointRubberBandArea("寸法補助線長さを指示 ", WcsToUcs(LO_Dim.DimLinePoint), LO_Pnt) Then
								' A second point is built 100 units from DimLinePoint along the
								' rotation, with Z 0. GetDistance_3Point thus receives the picked
								' point, converted to WCS, plus two points along the dimension
								' line's direction.
								LO_Pnt2d = PolarPoint(New Point2d(LO_Dim.DimLinePoint.X, LO_Dim.DimLinePoint.Y), LO_Dim.Rotation, 100)
								LO_Pnt_1 = New Point3d(LO_Pnt2d.X, LO_Pnt2d.Y, 0)
								LD_Dist = GetDistance_3Point(UcsToWcs(LO_Pnt), LO_Dim.DimLinePoint, LO_Pnt_1)

								IsDimExt = True

							Else
								SolneviaMessage.AcadMessage("コマンドを中止しました")
								' Exit Sub inside Try still runs Finally, which disposes the
								' uncommitted transaction, so no dimension is changed.
								Exit Sub

							End If
						End If

						LO_List.Add(id)
					Else
						SolneviaMessage.AcadMessage("[長さ寸法] ではない図形があります")
					End If
				Next

				For Each id As ObjectId In LO_List
					Dim LO_Dim As RotatedDimension = LO_TR.GetObject(id, OpenMode.ForWrite)
					Dim LD_DimScale As Double = LO_Dim.Dimscale
					' CANNOSCALEVALUE is the current annotation scale and DIMANNO reports whether
					' the current dimension style is annotative. Both are system variables, so
					' every dimension takes the same branch.
					Dim LD_CANNOSCALEVALUE As Double = SysVar.SysVarDouble("CANNOSCALEVALUE")
					' DimfxlenOn turns on fixed-length extension lines, so the Dimfxlen value set
					' next takes effect.
					LO_Dim.DimfxlenOn = True

					If SysVar.SysVarInteger("DIMANNO") = 1 Then	'注釈寸法の場合
						' Example: a picked distance of 500 with annotation scale 1:100 (0.01)
						' gives 5 here; in the other branch, 500 with Dimscale 100 also gives 5.
						LO_Dim.Dimfxlen = LD_Dist * LD_CANNOSCALEVALUE
					Else	'尺度対象の場合
						LO_Dim.Dimfxlen = LD_Dist / LD_DimScale
					End If
				Next
				LO_TR.Commit()
			End If
		Catch ex As System.Exception
			LO_TR.Abort()
			SolneviaMessage.ErrMessage(ex, "")
		Finally
			If Not LO_TR Is Nothing Then
				LO_TR.Dispose()
			End If
		End Try
	End Sub	'AECK_DimExt_Chg

	'*************************************************************************
	'DESCRIPTION
	' [寸法] [寸法線芯合わせ]
	' Ver 4.2.01 2006/5/27
	'*************************************************************************
	Friend Sub AECK_Dim_Align()
		Dim LO_DB As Database = HostApplicationServices.WorkingDatabase
		Dim LO_TM As TransactionManager = LO_DB.TransactionManager
		Dim LO_SS_FType() As TypedValue = {New TypedValue(CInt(DxfCode.Operator), "<or"),
		 New TypedValue(CInt(DxfCode.Start), "DIMENSION"),
		 New TypedValue(CInt(DxfCode.Operator), "or>")}
		Dim LO_TR As Transaction = LO_TM.StartTransaction	'トランザクションスタート
		Try
			Dim SS_Select As ObjectId() = Nothing
			Dim i_CountSelect As Integer
			i_CountSelect = 1
			If SolneviaGetSelectedSSet(SS_Select, i_CountSelect) > 0 Then
				SolneviaMessage.AcadMessage("認識された数: " & SS_Select.Count & vbCr)

			Else
				' 選択
				SS_Select = SelectOnScreen(LO_SS_FType, "寸法を選択")
			End If

			If Not IsNothing(SS_Select) Then
				' 選択した寸法がある場合、SSを開放する
				i_CountSelect = 1
				SolneviaClearSelectionSet(i_CountSelect)
				' 選択する
				Dim Id_Dim_Move As ObjectId = SelectOnScreenSingle(LO_SS_FType, "基準となる寸法を選択")
				If Id_Dim_Move.IsNull Then
					SolneviaMessage.AcadMessage("コマンドを中止しました")
					' Leaving here disposes the uncommitted transaction, and the selected
					' dimensions keep their positions.
					Exit Sub
				End If
				Dim LO_Enti_Move As Entity = LO_TR.GetObject(Id_Dim_Move, OpenMode.ForWrite)	' 基準となる寸法を取得
				If Not TypeOf LO_Enti_Move Is RotatedDimension Then
					SolneviaMessage.AcadMessage("この図形は [長さ寸法] ではありません")
					Exit Sub
				End If
				Dim LO_Dim_Move As RotatedDimension = LO_Enti_Move

				For Each id_Dim_Chg As ObjectId In SS_Select
					Dim LO_Enti_Chg As Entity = LO_TR.GetObject(id_Dim_Chg, OpenMode.ForWrite)	' 移動する寸法を取得
					If TypeOf LO_Enti_Chg Is RotatedDimension Then
						Dim LO_Dim_Chg As RotatedDimension = LO_Enti_Chg
						' Only DimLinePoint is copied, so each dimension keeps its own origins and
						' rotation while its dimension line moves through the reference point. The
						' reference dimension may itself be in the selection and is then set to
						' its own point.
						LO_Dim_Chg.DimLinePoint = LO_Dim_Move.DimLinePoint
					Else
						SolneviaMessage.AcadMessage("[長さ寸法] ではない図形があります")
					End If
				Next
				LO_TR.Commit()	'トランザクションを終了
			End If
		Catch ex As System.Exception
			LO_TR.Abort()	'トランザクションを中止
			SolneviaMessage.ErrMessage(ex, "")
		Finally
			If Not LO_TR Is Nothing Then
				LO_TR.Dispose()
			End If
		End Try
	End Sub	'AECK_Dim_Align

	Friend Sub AECK_Dim_ArrangeAuto()

	End Sub

	'*************************************************************************
	'DESCRIPTION
	' [寸法] [寸法文字の移動設定]
	' Ver 4.5.01 2009/05/18
	'*************************************************************************
	Friend Sub AECK_Dim_Arrange()
		Dim LO_DB As Database = HostApplicationServices.WorkingDatabase
		Dim LO_TM As TransactionManager = LO_DB.TransactionManager
		Dim LO_SS_FType() As TypedValue = {New TypedValue(CInt(DxfCode.Operator), "<or"),
		 New TypedValue(CInt(DxfCode.Start), "DIMENSION"),
		 New TypedValue(CInt(DxfCode.Operator), "or>")}
		Dim LO_TR As Transaction = LO_TM.StartTransaction	'トランザクションスタート
		Try
			Dim SS_Select As ObjectId() = Nothing
			Dim i_CountSelect As Integer
			i_CountSelect = 1
			If SolneviaGetSelectedSSet(SS_Select, i_CountSelect) > 0 Then
				SolneviaMessage.AcadMessage("認識された数: " & SS_Select.Count & vbCr)

			Else
				' 選択
				SS_Select = SelectOnScreen(LO_SS_FType, "寸法を選択")
			End If

			If Not IsNothing(SS_Select) Then
				i_CountSelect = 1
				SolneviaClearSelectionSet(i_CountSelect)

				' キーワードオプション
				Dim Keyword_Move As String = Nothing
				Dim KeywordOpts As New PromptKeywordOptions("移動位置 :")
				KeywordOpts.Keywords.Add("U", "Up", "上(U)")
				KeywordOpts.Keywords.Add("D", "Dn", "下(D)")
				KeywordOpts.Keywords.Add("L", "Left", "左(L)")
				KeywordOpts.Keywords.Add("C", "Center", "中央(C)")
				KeywordOpts.Keywords.Add("R", "Right", "右(R)")
				KeywordOpts.Keywords.Add("LU", "LeftUp", "左上(LU)")
				KeywordOpts.Keywords.Add("RU", "RightUp", "右上(RU)")
				KeywordOpts.Keywords.Add("LD", "LeftDn", "左下(LD)")
				KeywordOpts.Keywords.Add("RD", "RightDn", "右下(RD)")
				' If no keyword is returned, Keyword_Move stays Nothing and no Case matches, but
				' every linear dimension still gets Dimtmove 2.
				If GetKeywords(KeywordOpts, Keyword_Move, "") Then
					SolneviaMessage.AcadMessage(Keyword_Move)
				End If

				For Each id As ObjectId In SS_Select
					Dim LO_Enti As Entity = LO_TR.GetObject(id, OpenMode.ForRead)
					If TypeOf LO_Enti Is RotatedDimension Then
						Dim LO_Dim As RotatedDimension = LO_Enti
						LO_Dim.UpgradeOpen()
						' Dimtmove 2 lets the text move freely, without a leader and without
						' moving the dimension line.
						LO_Dim.Dimtmove = 2

						' The text position is shifted by half the measured length to each side.
						' Example: measurement 1000, text at (500,200) and rotation 0 give a right
						' target of (1000,200) and a left target of (0,200).
						Dim LD_Leader As Double = LO_Dim.Measurement / 2
						Dim LO_Pnt_1 As Point2d = PolarPoint(New Point2d(LO_Dim.TextPosition.X, LO_Dim.TextPosition.Y), LO_Dim.Rotation, LD_Leader)
						Dim LO_TextPos_R As Point3d = New Point3d(LO_Pnt_1.X, LO_Pnt_1.Y, LO_Dim.TextPosition.Z)

						Dim LO_Pnt_2 As Point2d = PolarPoint(New Point2d(LO_Dim.TextPosition.X, LO_Dim.TextPosition.Y), LO_Dim.Rotation + Math.PI, LD_Leader)
						Dim LO_TextPos_L As Point3d = New Point3d(LO_Pnt_2.X, LO_Pnt_2.Y, LO_Dim.TextPosition.Z)

						Select Case Keyword_Move
							Case "U"
								' Dimtad 0 centres the text vertically, and only then does Dimtvp
								' shift it, in text-height units: positive values go above the
								' line, negative below.
								LO_Dim.TextAttachment = AttachmentPoint.MiddleCenter
								LO_Dim.Dimtad = 0
								LO_Dim.Dimtvp = 1.9
							Case "D"
								LO_Dim.TextAttachment = AttachmentPoint.MiddleCenter
								LO_Dim.Dimtad = 0
								LO_Dim.Dimtvp = -0.8
							Case "L"
								' Left and right use Dimtad 1 with no vertical shift, and set the
								' attachment before moving the text to the shifted position.
								LO_Dim.Dimtad = 1
								LO_Dim.Dimtvp = 0
								LO_Dim.TextAttachment = AttachmentPoint.BottomRight
								LO_Dim.TextPosition = LO_TextPos_L
							Case "C"
								LO_Dim.TextAttachment = AttachmentPoint.MiddleCenter
								LO_Dim.Dimtad = 0
								LO_Dim.Dimtvp = 0
							Case "R"
								LO_Dim.Dimtad = 1
								LO_Dim.Dimtvp = 0
								LO_Dim.TextAttachment = AttachmentPoint.MiddleLeft
								LO_Dim.TextPosition = LO_TextPos_R
							' The corner keywords combine the Dimtvp shift of Up or Down with the
							' attachment and position of Left or Right.
							Case "LU"
								LO_Dim.Dimtad = 0
								LO_Dim.Dimtvp = 1.9
								LO_Dim.TextAttachment = AttachmentPoint.BottomRight
								LO_Dim.TextPosition = LO_TextPos_L
							Case "RU"
								LO_Dim.Dimtad = 0
								LO_Dim.Dimtvp = 1.9
								LO_Dim.TextAttachment = AttachmentPoint.MiddleLeft
								LO_Dim.TextPosition = LO_TextPos_R
							Case "LD"
								LO_Dim.Dimtad = 0
								LO_Dim.Dimtvp = -0.8
								LO_Dim.TextAttachment = AttachmentPoint.BottomRight
								LO_Dim.TextPosition = LO_TextPos_L
							Case "RD"
								LO_Dim.Dimtad = 0
								LO_Dim.Dimtvp = -0.8
								LO_Dim.TextAttachment = AttachmentPoint.MiddleLeft
								LO_Dim.TextPosition = LO_TextPos_R
						End Select
					Else
						SolneviaMessage.AcadMessage("[長さ寸法] ではない図形があります")
					End If
				Next
				LO_TR.Commit()
				Application.UpdateScreen()
			End If
		Catch ex As System.Exception
			LO_TR.Abort()
			SolneviaMessage.ErrMessage(ex, "")
		Finally
			If Not LO_TR Is Nothing Then
				LO_TR.Dispose()
			End If
		End Try
	End Sub	'AECK_Dim_Arrange

	' double型で扱う際に、NANや空白文字列を含むとエラーが出るため、その回避
	Private Function CompareByX(ByVal A As Point3d, ByVal B As Point3d) As Integer
		' Returns the CompareTo result of the X values. Equal X values, or a caught exception,
		' reach the end and return the Integer default 0, so points with equal X have no fixed
		' order under List.Sort.
		Try
			Dim a_X As Double = A.X
			Dim b_X As Double = B.X
			Dim C As Integer = a_X.CompareTo(b_X)
			If C <> 0 Then Return C
		Catch ex As Exception
		End Try
	End Function

	' double型で扱う際に、NANや空白文字列を含むとエラーが出るため、その回避
	Private Function CompareByY(ByVal A As Point3d, ByVal B As Point3d) As Integer
		' Same as CompareByX but on Y; used when no selected dimension has rotation 0.
		Try
			Dim a_Y As Double = A.Y
			Dim b_Y As Double = B.Y
			Dim C As Integer = a_Y.CompareTo(b_Y)
			If C <> 0 Then Return C
		Catch ex As Exception
		End Try
	End Function

End Module
