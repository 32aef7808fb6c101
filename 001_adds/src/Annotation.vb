' Manages annotation scales in two stores: the active drawing's ACDB_ANNOTATIONSCALES context
' collection, and a per-user registry list of scales; it also has helpers for annotative states
' and for inserting blocks. Each registry writer follows one pattern: build the full list, sort it
' ascending by Scale with CompareByScale, reverse it, delete and recreate the subkey, then write
' numbered triples of name, paper units and drawing units, stopping at 100 entries.
' GetRegistAnnoScaleS reads those triples back and seeds twelve defaults when the subkey is
' missing. Drawing-side methods fetch the collection from the database's ObjectContextManager and
' dispose of both when done. Option Compare Text makes every Like match on scale names
' case-insensitive.
Option Compare Text
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Microsoft.Win32
Public Class Annotation
    ''' <summary>
    ''' Per-user registry subkey that holds the saved scale list. Each writer deletes and recreates
    ''' it whole rather than editing single values, so every write replaces the previous list
    ''' entirely.
    ''' </summary>
    Const _AddRootKey = "SOFTWARE\TalvaTec\AddMenu21\ver10\Scale List"

    ''' <summary>
    ''' Gets or sets the active document's current annotation scale. InsertAnnoBlk uses the setter
    ''' to switch to 1:1 and back again.
    ''' </summary>
    Public Shared Property CannoScale() As Autodesk.AutoCAD.DatabaseServices.AnnotationScale
        Get
            Return Application.DocumentManager.MdiActiveDocument.Database.Cannoscale
        End Get
        Set(ScaleSetting As Autodesk.AutoCAD.DatabaseServices.AnnotationScale)
            Application.DocumentManager.MdiActiveDocument.Database.Cannoscale = ScaleSetting
        End Set
    End Property
    ''' <summary>
    ''' Ratio of the current scale as AnnotationScale.Scale, which is paper units over drawing
    ''' units, so 1:50 gives 0.02.
    ''' </summary>
    Public Shared ReadOnly Property CannoScaleValue() As Double
        Get
            Return Application.DocumentManager.MdiActiveDocument.Database.Cannoscale.Scale
        End Get
    End Property
    ''' <summary>
    ''' 寸法スタイルのアノテーション設定を返します
    ''' </summary>
    ''' <returns>アノテーションが設定にチェックされているかを返します</returns>
    Public Shared ReadOnly Property DimAnno() As Autodesk.AutoCAD.DatabaseServices.AnnotativeStates
        Get
            ' Reads the Annotative flag of the dimension style record whose id
            ' Tools.GetDimStyleOid returns. On an AutoCAD error the transaction is aborted, the
            ' error is reported and False is returned. On success the transaction, used only for
            ' reading, is disposed without Commit.
            Dim Db As Database = Application.DocumentManager.MdiActiveDocument.Database
            Dim Tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = Db.TransactionManager
            Dim myT As Transaction = Tm.StartTransaction()
            Dim DimS As AnnotativeStates = AnnotativeStates.False
            Try
                Dim DimStId As ObjectId = Tools.GetDimStyleOid()
                Dim dimStRec As DimStyleTableRecord = CType(myT.GetObject(DimStId, OpenMode.ForRead), DimStyleTableRecord)
                DimS = dimStRec.Annotative
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                myT.Abort()
                IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex)
            Finally
                myT.Dispose()
            End Try
            Return DimS
        End Get
    End Property

    Public Shared Property AnnoAutoScale() As Integer
        Get
            ' GetSystemVariable returns a boxed value. Only Integer or Short boxes are converted;
            ' any other type, or Nothing, reads as 0.
            Dim ValObj As Object = Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("ANNOAUTOSCALE")
            Dim intVarType = VarType(ValObj)
            If (intVarType = VariantType.Integer) Or (intVarType = VariantType.Short) Then
                Return CType(ValObj, Integer)
            Else
                Return 0
            End If
        End Get
        Set(value As Integer)
            ' The setter passes the value straight to the system variable. InsertAnnoBlk writes 4
            ' here and does not put the old value back.
            Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("ANNOAUTOSCALE", value)
        End Set
    End Property

    ''' <summary>
    ''' Parameterized shared property that forwards to the given Layout's AnnoAllVisible, so Layout
    ''' must not be Nothing.
    ''' </summary>
    Public Shared Property AnnoAllVisible(ByVal Layout As Layout) As Boolean
        Get
            Return Layout.AnnoAllVisible
        End Get
        Set(value As Boolean)
            Layout.AnnoAllVisible = value
        End Set
    End Property
    Public Shared ReadOnly Property ListAnnoScales() As System.Collections.Generic.List(Of Autodesk.AutoCAD.DatabaseServices.AnnotationScale)
        Get
            ' Copies every scale in the drawing's annotation scale collection into a new list
            ' sorted ascending by Scale, so 1:100 (0.01) comes before 1:1 (1.0). On an AutoCAD
            ' error it reports the error and returns Nothing, so callers have to check for
            ' Nothing.
            Dim annoScaleList As New System.Collections.Generic.List(Of Autodesk.AutoCAD.DatabaseServices.AnnotationScale)()
            Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database
            acCurDb = Application.DocumentManager.MdiActiveDocument.Database
            Dim objectContextManager As Autodesk.AutoCAD.DatabaseServices.ObjectContextManager
            objectContextManager = acCurDb.ObjectContextManager
            Try
                Dim contextColl As Autodesk.AutoCAD.DatabaseServices.ObjectContextCollection
                contextColl = objectContextManager.GetContextCollection("ACDB_ANNOTATIONSCALES")

                Dim iAnnoScale As Autodesk.AutoCAD.DatabaseServices.AnnotationScale
                For Each iAnnoScale In contextColl
                    annoScaleList.Add(iAnnoScale)
                Next
                contextColl.Dispose()

                annoScaleList.Sort(AddressOf CompareByScale)
                Return annoScaleList
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex)
                Return Nothing
            Finally
                ' The context manager is disposed on every path, including after the Return inside
                ' the Try.
                objectContextManager.Dispose()
            End Try

        End Get

    End Property
    ''' <summary>
    ''' Tries to remove each scale from the drawing by name. A scale whose removal throws is skipped
    ''' silently, so only a failure to get the collection itself is reported.
    ''' </summary>
    Public Shared Sub DeleteAnnoScales()

        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database
        acCurDb = Application.DocumentManager.MdiActiveDocument.Database
        Dim objectContextManager As Autodesk.AutoCAD.DatabaseServices.ObjectContextManager
        objectContextManager = acCurDb.ObjectContextManager
        Try

            Dim contextColl As Autodesk.AutoCAD.DatabaseServices.ObjectContextCollection
            contextColl = objectContextManager.GetContextCollection("ACDB_ANNOTATIONSCALES")

            Dim iAnnoScale As Autodesk.AutoCAD.DatabaseServices.AnnotationScale
            For Each iAnnoScale In contextColl
                Try
                    contextColl.RemoveContext(iAnnoScale.Name)
                Catch ex As System.Exception

                End Try

            Next
            contextColl.Dispose()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex)

        Finally
            objectContextManager.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' Removes one scale by its exact collection name. If RemoveContext throws, a critical message
    ''' naming the scale is shown, and the collection is still disposed afterwards.
    ''' </summary>
    Public Shared Sub DeleteAnnoScales(ByVal ScaleName As String)
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database
        acCurDb = Application.DocumentManager.MdiActiveDocument.Database
        Dim objectContextManager As Autodesk.AutoCAD.DatabaseServices.ObjectContextManager
        objectContextManager = acCurDb.ObjectContextManager
        Try

            Dim contextColl As Autodesk.AutoCAD.DatabaseServices.ObjectContextCollection
            contextColl = objectContextManager.GetContextCollection("ACDB_ANNOTATIONSCALES")

            Try
                contextColl.RemoveContext(ScaleName)
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                IxveNia.SolneviaEditorInput.SolneviaMessage.CriticalMessage(ScaleName + " は使用中などの理由で削除できません")
            End Try
            contextColl.Dispose()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex)

        Finally
            objectContextManager.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Empties the registry list by deleting and recreating the subkey. An empty key differs from a
    ''' missing one: GetRegistAnnoScaleS then reads zero values and returns an empty list instead of
    ''' seeding the twelve defaults.
    ''' </summary>
    Public Shared Sub DeleteRegScales()
        Try
            Try
                ' DeleteSubKey throws when the subkey does not exist; the empty Catch lets a first
                ' run go on to CreateSubKey.
                My.Computer.Registry.CurrentUser.DeleteSubKey(_AddRootKey)
            Catch

            End Try
            Dim RegKey As RegistryKey
            RegKey = My.Computer.Registry.CurrentUser.CreateSubKey(_AddRootKey)
            RegKey.Close()

            '削除完了
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex)
            '失敗
        End Try

    End Sub
    ''' <summary>
    ''' レジストリの中で指定された文字列を含むものを全て削除
    ''' </summary>
    ''' <param name="ScaleName">含まれているかを調べる文字列</param>
    ''' <remarks></remarks>
    Public Shared Sub DeleteRegScales(ByVal ScaleName As String)
        Try
            ' Rebuilds the registry list without the scales whose names match ScaleName as a Like
            ' pattern, case-insensitively. A plain name such as 1:10 removes only 1:10 and not
            ' 1:100, whereas the pattern 1:1* removes 1:1, 1:10 and 1:100.
            Dim ScaleList As System.Collections.Generic.List(Of Autodesk.AutoCAD.DatabaseServices.AnnotationScale)
            ScaleList = GetRegistAnnoScaleS()
            ScaleList.Sort(AddressOf CompareByScale)
            ' Reversing after the ascending sort puts the largest ratio first, so 1:1 is written
            ' as entry 00 and 1:500 last.
            ScaleList.Reverse()
            Try
                My.Computer.Registry.CurrentUser.DeleteSubKey(_AddRootKey)
            Catch

            End Try
            Dim RegKey As RegistryKey
            RegKey = My.Computer.Registry.CurrentUser.CreateSubKey(_AddRootKey)

            Dim iAccm As Long = 0
            Dim AddScale As Autodesk.AutoCAD.DatabaseServices.AnnotationScale
            For Each AddScale In ScaleList
                ' Parsed as (Name Like ScaleName) = False, so only entries that do not match are
                ' written back.
                If AddScale.Name Like ScaleName = False Then
                    ' Value names are the two-digit counter plus a suffix, for example
                    ' 00.ScaleName, 00.ScaleNumber (paper units) and 00.ScalePerUnits (drawing
                    ' units). Units are stored as strings with eight decimals, so 50 becomes
                    ' 50.00000000.
                    RegKey.SetValue(iAccm.ToString("00") & ".ScaleName", AddScale.Name, RegistryValueKind.String)
                    RegKey.SetValue(iAccm.ToString("00") & ".ScaleNumber", AddScale.PaperUnits.ToString("0.00000000"), RegistryValueKind.String)
                    RegKey.SetValue(iAccm.ToString("00") & ".ScalePerUnits", AddScale.DrawingUnits.ToString("0.00000000"), RegistryValueKind.String)
                    iAccm += 1
                    ' Caps the list at 100 triples, indices 00 to 99. Because the list is in
                    ' descending Scale order, the smallest ratios are the ones dropped.
                    If iAccm = 100 Then
                        IxveNia.SolneviaEditorInput.SolneviaMessage.AcadMessage("登録できる縮尺は 100 個までです")
                        Exit For
                    End If
                End If
            Next
            RegKey.Close()

            '削除完了
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex)
            '失敗
        End Try

    End Sub
    ''' <summary>
    ''' レジストリに追加
    ''' </summary>
    ''' <param name="ScaleName">追加する名称</param>
    ''' <param name="PaperUnits">追加する用紙単位</param>
    ''' <param name="DrawingUnits">追加する図面単位</param>
    ''' <returns>既にあらかじめ存在していればFalse</returns>
    ''' <remarks></remarks>
    Public Shared Function AddRegScale(ByVal ScaleName As String, ByVal PaperUnits As Double, ByVal DrawingUnits As Double) As Boolean
        ' The Exit Function in the loop below returns this False as soon as a stored name matches,
        ' leaving the registry untouched.
        AddRegScale = False
        Try
            Dim ScaleList As System.Collections.Generic.List(Of Autodesk.AutoCAD.DatabaseServices.AnnotationScale)
            ScaleList = GetRegistAnnoScaleS()
            ScaleList.Sort(AddressOf CompareByScale)
            Dim Scale As Autodesk.AutoCAD.DatabaseServices.AnnotationScale
            '一旦存在すれば何もせず戻る
            For Each Scale In ScaleList
                ' Here each stored name is the tested string and ScaleName is the pattern. For
                ' example, adding 1:1* counts as already present when 1:10 is stored.
                If Scale.Name Like ScaleName Then
                    Exit Function
                End If
            Next
            Dim oAnoScale As Autodesk.AutoCAD.DatabaseServices.AnnotationScale
            ' The new scale exists only in memory and is appended before re-sorting. For example,
            ' 1:25 (0.04) lands between 1:20 and 1:30 in the written order.
            oAnoScale = New Autodesk.AutoCAD.DatabaseServices.AnnotationScale
            oAnoScale.Name = ScaleName
            oAnoScale.PaperUnits = PaperUnits
            oAnoScale.DrawingUnits = DrawingUnits
            ScaleList.Add(oAnoScale)
            ScaleList.Sort(AddressOf CompareByScale)
            ScaleList.Reverse()
            Try
                My.Computer.Registry.CurrentUser.DeleteSubKey(_AddRootKey)
            Catch

            End Try
            Dim RegKey As RegistryKey
            RegKey = My.Computer.Registry.CurrentUser.CreateSubKey(_AddRootKey)

            Dim iAccm As Long = 0
            Dim AddScale As Autodesk.AutoCAD.DatabaseServices.AnnotationScale
            For Each AddScale In ScaleList
                RegKey.SetValue(iAccm.ToString("00") & ".ScaleName", AddScale.Name, RegistryValueKind.String)
                RegKey.SetValue(iAccm.ToString("00") & ".ScaleNumber", AddScale.PaperUnits.ToString("0.00000000"), RegistryValueKind.String)
                RegKey.SetValue(iAccm.ToString("00") & ".ScalePerUnits", AddScale.DrawingUnits.ToString("0.00000000"), RegistryValueKind.String)
                iAccm += 1
                ' Same 100-entry cap as above. A list already holding 100 entries loses its
                ' smallest-ratio entry, which may be the one just added, such as 1:1000.
                If iAccm = 100 Then
                    IxveNia.SolneviaEditorInput.SolneviaMessage.AcadMessage("登録できる縮尺は 100 個までです")
                    Exit For
                End If
            Next
            RegKey.Close()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex)
            '失敗
        End Try
    End Function

    ''' <summary>
    ''' If HasContext finds a drawing scale with this name, that scale is returned and PaperUnits
    ''' and DrawingUnits are ignored; otherwise a new scale is built and added. With SetCurrent
    ''' True, the default, the returned scale also becomes current.
    ''' </summary>
    Public Shared Function AddAnnoScale(ByVal Name As String, ByVal PaperUnits As Double, ByVal DrawingUnits As Double, Optional ByVal SetCurrent As Boolean = True) As Autodesk.AutoCAD.DatabaseServices.AnnotationScale
        AddAnnoScale = Nothing
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database
        acCurDb = Application.DocumentManager.MdiActiveDocument.Database
        Dim objectContextManager As Autodesk.AutoCAD.DatabaseServices.ObjectContextManager
        objectContextManager = acCurDb.ObjectContextManager
        Try
            Dim contextColl As Autodesk.AutoCAD.DatabaseServices.ObjectContextCollection
            contextColl = objectContextManager.GetContextCollection("ACDB_ANNOTATIONSCALES")
            If contextColl.HasContext(Name) Then
                AddAnnoScale = CType(contextColl.GetContext(Name), Autodesk.AutoCAD.DatabaseServices.AnnotationScale)
                If SetCurrent = True Then CannoScale = CType(contextColl.GetContext(Name), Autodesk.AutoCAD.DatabaseServices.AnnotationScale)
            Else

                Dim oAnoScale As Autodesk.AutoCAD.DatabaseServices.AnnotationScale
                oAnoScale = New Autodesk.AutoCAD.DatabaseServices.AnnotationScale
                oAnoScale.Name = Name
                oAnoScale.PaperUnits = PaperUnits
                oAnoScale.DrawingUnits = DrawingUnits
                Try
                    ' A failing AddContext is not reported, and the new object is returned either
                    ' way.
                    contextColl.AddContext(oAnoScale)
                Catch

                End Try
                AddAnnoScale = oAnoScale
                If SetCurrent = True Then CannoScale = oAnoScale
            End If
            contextColl.Dispose()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex)

        Finally
            objectContextManager.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Adds each listed scale whose name the drawing lacks; scales whose names are already present
    ''' keep their existing units. The collection is fetched and disposed once per item, and an
    ''' AddContext failure for one scale does not stop the rest.
    ''' </summary>
    Public Shared Sub AddAnnoScaleS(ByVal ScaleList As System.Collections.Generic.List(Of Autodesk.AutoCAD.DatabaseServices.AnnotationScale))
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database
        acCurDb = Application.DocumentManager.MdiActiveDocument.Database
        Dim objectContextManager As Autodesk.AutoCAD.DatabaseServices.ObjectContextManager
        objectContextManager = acCurDb.ObjectContextManager
        Try
            For Each TempScaleDef As Autodesk.AutoCAD.DatabaseServices.AnnotationScale In ScaleList
                Dim contextColl As Autodesk.AutoCAD.DatabaseServices.ObjectContextCollection
                contextColl = objectContextManager.GetContextCollection("ACDB_ANNOTATIONSCALES")
                If contextColl.HasContext(TempScaleDef.Name) = False Then
                    Try
                        contextColl.AddContext(TempScaleDef)
                    Catch
                    End Try
                End If
                contextColl.Dispose()
            Next

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex)

        Finally
            objectContextManager.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Linear search returning the first scale in ScaleList whose stored name, used as the Like
    ''' pattern, matches Name, or Nothing if none does. Matching is case-insensitive, and a stored
    ''' name containing wildcard characters, such as 1:#, would match 1:5.
    ''' </summary>
    Public Shared Function GetAnnoScale(ByVal Name As String, ByVal ScaleList As System.Collections.Generic.List(Of Autodesk.AutoCAD.DatabaseServices.AnnotationScale)) As Autodesk.AutoCAD.DatabaseServices.AnnotationScale
        GetAnnoScale = Nothing

        Try
            Dim TempScale As Autodesk.AutoCAD.DatabaseServices.AnnotationScale
            For Each TempScale In ScaleList
                '名称が同じならそれを返し
                If Name Like TempScale.Name Then
                    GetAnnoScale = TempScale
                    Exit Function

                End If
            Next
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex)
        End Try
    End Function


    ''' <summary>
    ''' 縮尺をレジストリに登録する
    ''' </summary>
    ''' <param name="ScaleList">登録する縮尺群</param>
    ''' <remarks>レジストリに事前に存在していれば名前が一致するもののみ上書き（結局同じことだが）</remarks>
    Public Shared Sub RegistAnnoScaleS(ByVal ScaleList As System.Collections.Generic.List(Of Autodesk.AutoCAD.DatabaseServices.AnnotationScale))
        Try
            ScaleList.Sort(AddressOf CompareByScale)
            ScaleList.Reverse()
            Try
                My.Computer.Registry.CurrentUser.DeleteSubKey(_AddRootKey)
            Catch
            End Try
            Dim RegKey As RegistryKey
            RegKey = My.Computer.Registry.CurrentUser.CreateSubKey(_AddRootKey)
            Dim iAccm As Long = 0
            Dim AddScale As Autodesk.AutoCAD.DatabaseServices.AnnotationScale
            For Each AddScale In ScaleList
                RegKey.SetValue(iAccm.ToString("00") & ".ScaleName", AddScale.Name, RegistryValueKind.String)
                RegKey.SetValue(iAccm.ToString("00") & ".ScaleNumber", AddScale.PaperUnits.ToString("0.00000000"), RegistryValueKind.String)
                RegKey.SetValue(iAccm.ToString("00") & ".ScalePerUnits", AddScale.DrawingUnits.ToString("0.00000000"), RegistryValueKind.String)
                iAccm += 1
                If iAccm = 100 Then
                    IxveNia.SolneviaEditorInput.SolneviaMessage.AcadMessage("登録できる縮尺は 100 個までです")
                    Exit For
                End If

            Next
            RegKey.Close()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the stored scales sorted ascending by Scale, or twelve defaults when the subkey is
    ''' absent. If an AutoCAD error escapes the outer Try, the result is Nothing.
    ''' </summary>
    Public Shared Function GetRegistAnnoScaleS() As System.Collections.Generic.List(Of Autodesk.AutoCAD.DatabaseServices.AnnotationScale)
        Dim RegKey As RegistryKey = Nothing
        GetRegistAnnoScaleS = Nothing
        Try
            Dim ScaleList As New System.Collections.Generic.List(Of Autodesk.AutoCAD.DatabaseServices.AnnotationScale)

            RegKey = My.Computer.Registry.CurrentUser.OpenSubKey(_AddRootKey)
            If IsNothing(RegKey) = False Then
                ' Each scale occupies three values, so the value count is divided by three and the
                ' Double result is rounded on assignment; for example, 36 values give 12 scales.
                Dim MaxCount As Integer = RegKey.ValueCount / 3
                For iAccm As Integer = 0 To MaxCount - 1
                    Try
                        If IsNothing(RegKey) = False Then

                            Dim AddScale As New Autodesk.AutoCAD.DatabaseServices.AnnotationScale

                            ' Entries are fetched by index from 00 upward, matching the numbering
                            ' the writers produce. The stored strings become Doubles through
                            ' assignment to PaperUnits and DrawingUnits.
                            AddScale.Name = RegKey.GetValue(iAccm.ToString("00") & ".ScaleName").ToString
                            AddScale.PaperUnits = RegKey.GetValue(iAccm.ToString("00") & ".ScaleNumber")
                            AddScale.DrawingUnits = RegKey.GetValue(iAccm.ToString("00") & ".ScalePerUnits")
                            ScaleList.Add(AddScale)
                        End If
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        ' An AutoCAD error on one entry is reported and that entry is skipped; the
                        ' loop then continues with the next index.
                        IxveNia.SolneviaEditorInput.SolneviaMessage.AcadMessage("レジストリに正しくない縮尺が登録されています")
                    End Try
                Next
                ScaleList.Sort(AddressOf CompareByScale)
                RegKey.Close()

            Else

                '情報がない場合はデフォルトを登録
                Dim ScaleStrS() As String
                ' Default drawing-unit values for 1:1 through 1:500, each with one paper unit, so
                ' 1:200 has a Scale of 1/200 = 0.005.
                ScaleStrS = {"1", "2", "3", "5", "10", "20", "30", "50", "100", "200", "300", "500"}
                For iAccm As Integer = 0 To 11
                    Dim AddScale As New Autodesk.AutoCAD.DatabaseServices.AnnotationScale
                    AddScale.Name = "1:" & ScaleStrS(iAccm)
                    AddScale.PaperUnits = 1
                    AddScale.DrawingUnits = ScaleStrS(iAccm)
                    ScaleList.Add(AddScale)
                Next
                ' Persists the defaults so later reads find the subkey. RegistAnnoScaleS reorders
                ' this same list, so this branch returns it largest ratio first, whereas the read
                ' branch returns it in ascending order.
                RegistAnnoScaleS(ScaleList)
            End If

            GetRegistAnnoScaleS = ScaleList

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex)
        End Try

    End Function

    ''' <summary>
    ''' Comparison for List.Sort that orders scales ascending by Scale; equal ratios keep the
    ''' Nothing start value, which is 0 for an Integer. For example, A = 1:10 (0.1) and B = 1:100
    ''' (0.01) gives 1, which places 1:100 first. List.Sort is not stable, so scales with equal
    ''' ratios may come out in any order.
    ''' </summary>
    Public Shared Function CompareByScale(ByVal A As Autodesk.AutoCAD.DatabaseServices.AnnotationScale, ByVal B As Autodesk.AutoCAD.DatabaseServices.AnnotationScale) As Integer
        CompareByScale = Nothing
        Try
            Dim ScaleA As Double = A.Scale
            Dim ScaleB As Double = B.Scale
            If ScaleA.CompareTo(ScaleB) = 0 Then
            Else
                CompareByScale = ScaleA.CompareTo(ScaleB)
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        Finally

        End Try
    End Function
    ''' <summary>
    ''' Orders scales by Name using String.CompareTo, which is culture-sensitive and not governed by
    ''' Option Compare Text. Equal names give 0 from the Nothing start value.
    ''' </summary>
    Public Shared Function CompareByScaleName(ByVal A As Autodesk.AutoCAD.DatabaseServices.AnnotationScale, ByVal B As Autodesk.AutoCAD.DatabaseServices.AnnotationScale) As Integer
        CompareByScaleName = Nothing
        Try
            Dim ScaleA As String = A.Name
            Dim ScaleB As String = B.Name
            If ScaleA.CompareTo(ScaleB) = 0 Then
            Else
                CompareByScaleName = ScaleA.CompareTo(ScaleB)
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Opens any object, erased ones included (the third GetObject argument is True), and returns
    ''' its Annotative state. On an AutoCAD error the state is NotApplicable, which InsertAnnoBlk
    ''' treats like an annotative block.
    ''' </summary>
    Public Shared ReadOnly Property Annotative(ByVal Oid As ObjectId) As Autodesk.AutoCAD.DatabaseServices.AnnotativeStates
        Get
            Dim Db As Database = Application.DocumentManager.MdiActiveDocument.Database
            Dim Tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = Db.TransactionManager
            Dim myT As Transaction = Tm.StartTransaction()
            Dim AnnoState As AnnotativeStates
            Try
                Dim Obj As DBObject = myT.GetObject(Oid, OpenMode.ForRead, True)
                AnnoState = Obj.Annotative
                myT.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                myT.Abort()
                IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex)
                AnnoState = AnnotativeStates.NotApplicable
            Finally
                myT.Dispose()
            End Try
            Return AnnoState
        End Get
    End Property

    ''' <summary>
    ''' Inserts a block into model or paper space and returns the new reference's id, or a null id
    ''' when the block is neither in the drawing nor found as a file. Annotative blocks go to
    ''' Tools.InsertBlk with the current scale as their size; other blocks are built here at 1:1,
    ''' with attribute references copied from the definition.
    ''' </summary>
    Public Shared Function InsertAnnoBlk(ByVal Name As String, ByVal Pnt As Point3d, Optional ByVal IsPspace As Boolean = False, Optional ByVal BlkLayer As String = "", Optional ByVal BlkRotation As Double = 0) As ObjectId
        InsertAnnoBlk = Nothing

        Dim acCurDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = acCurDb.TransactionManager
        Dim myT As Transaction = tm.StartTransaction()
        Dim EntID As ObjectId = Nothing
        Try
            ' Open block table for read
            Dim acBlkTbl As BlockTable
            acBlkTbl = myT.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord

            If IsPspace = True Then
                acBlkTblRec = myT.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.PaperSpace), OpenMode.ForWrite)
            Else
                acBlkTblRec = myT.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            End If
            ' Name may include a folder: for parts\Door, the file searched for is parts\Door.dwg
            ' and the block record name is Door.
            Dim FullBlkFile As String = Name & ".dwg"
            Dim justBlkrecName As String = System.IO.Path.GetFileNameWithoutExtension(Name)
            Dim BlkID As ObjectId = Nothing
            If acBlkTbl.Has(justBlkrecName) = True Then
                BlkID = CType(myT.GetObject(acBlkTbl.Item(justBlkrecName), OpenMode.ForRead), BlockTableRecord).Id
            Else
                ' This Return still passes through Finally, which sets the result to EntID (still
                ' a null id) and disposes the uncommitted transaction.
                If Len(Tools.FindFile(FullBlkFile)) <= 0 Then Return Nothing

                Using BlkSrcDb As Autodesk.AutoCAD.DatabaseServices.Database = New Autodesk.AutoCAD.DatabaseServices.Database
                    BlkSrcDb.ReadDwgFile(Tools.FindFile(FullBlkFile), System.IO.FileShare.ReadWrite, True, "")
                    ' Insert copies the source drawing in as a block definition named
                    ' justBlkrecName and returns its record id. The Using block then disposes the
                    ' source database.
                    BlkID = acCurDb.Insert(justBlkrecName, BlkSrcDb, False)
                End Using
            End If
            If Not BlkID.IsNull Then
                '切り替え先が注釈尺度なら
                If Annotative(BlkID) <> Autodesk.AutoCAD.DatabaseServices.AnnotativeStates.False Then

                    ' The block scale is drawing units over paper units of the current scale; for
                    ' example, 1:50 gives 50 / 1 = 50.
                    Dim DrawScale As Double = CannoScale.DrawingUnits / CannoScale.PaperUnits
                    EntID = Tools.InsertBlk(Name, Pnt, IsPspace, BlkLayer, DrawScale, BlkRotation)
                Else
                    AnnoAutoScale = 4

                    ' The current scale is saved, 1:1 is made current (and added to the drawing if
                    ' missing), and the saved scale is restored once the attributes are built. An
                    ' exception before the restore leaves 1:1 current.
                    Dim OldAnnoScale As Autodesk.AutoCAD.DatabaseServices.AnnotationScale = CannoScale

                    AddAnnoScale("1:1", 1, 1)

                    Dim acEnt As Entity
                    Dim BlkRef As BlockReference = New BlockReference(Pnt, BlkID)
                    ' For a Double, BlkRotation <> Nothing compares against 0, so a zero rotation
                    ' leaves the reference at its default angle.
                    If BlkRotation <> Nothing Then BlkRef.Rotation = BlkRotation
                    ' Taken after Rotation is set, so the attributes below stand where the turned
                    ' block puts them.
                    Dim BlkXform As Matrix3d = BlkRef.BlockTransform

                    ' The reference is appended to the space and registered with the transaction
                    ' first, because attributes are appended to a reference that is already in the
                    ' database.
                    EntID = acBlkTblRec.AppendEntity(BlkRef)
                    myT.AddNewlyCreatedDBObject(BlkRef, True)

                    Dim acBlkTblR As BlockTableRecord = CType(myT.GetObject(BlkID, OpenMode.ForRead), BlockTableRecord)

                    ' Add block attribute reference(s)
                    Dim AttOID As ObjectId
                    ' Walks every entity in the block definition. Only AttributeDefinition items
                    ' produce an AttributeReference; the rest of the geometry is shown through the
                    ' reference itself.
                    For Each AttOID In acBlkTblR
                        acEnt = CType(myT.GetObject(AttOID, OpenMode.ForRead), Entity)
                        If TypeOf (acEnt) Is AttributeDefinition Then
                            Dim attDef As AttributeDefinition = CType(acEnt, AttributeDefinition)
                            Dim attRef As New AttributeReference()
                            ' SetAttributeFromBlock applies the block transform, and then Position
                            ' is set again from the definition's position through BlkXform.
                            attRef.SetAttributeFromBlock(attDef, BlkRef.BlockTransform)
                            attRef.Position = attDef.Position.TransformBy(BlkXform)

                            ' Displays/returns its tag
                            attRef.Tag = attDef.Tag

                            ' Assigns/returns the string it contains
                            attRef.TextString = attDef.TextString
                            If Len(BlkLayer) > 0 Then attRef.Layer = BlkLayer
                            ' A nonzero BlkRotation replaces the attribute's rotation outright
                            ' rather than adding to the definition's own angle; a nonempty
                            ' BlkLayer likewise overrides the layer.
                            If BlkRotation <> Nothing Then attRef.Rotation = BlkRotation

                            ' Add to the block reference
                            Dim ArefId As ObjectId = BlkRef.AttributeCollection.AppendAttribute(attRef)
                            myT.AddNewlyCreatedDBObject(attRef, True)
                        End If
                    Next
                    If BlkLayer <> String.Empty Then BlkRef.Layer = BlkLayer
                    CannoScale = OldAnnoScale
                    Application.UpdateScreen()
                End If
            Else
                EntID = Nothing
            End If
            myT.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            myT.Abort()
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex)
        Catch ex As System.Exception
            myT.Abort()
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage()
        Finally
            ' Assigned in Finally, so every exit, including the early Return and both Catch
            ' branches, returns whatever EntID held at that point.
            InsertAnnoBlk = EntID
            myT.Dispose()
        End Try
    End Function
End Class
