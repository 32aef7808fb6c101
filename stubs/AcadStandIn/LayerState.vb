' Stand-in for AutoCAD's managed API: the layer states of a drawing (Database.LayerStateManager).
' A layer state is kept as AutoCAD keeps it: an Xrecord named after the state in the dictionary ACAD_LAYERSTATES of the
' layer table's extension dictionary. Its data, and the stand-in's layer state file (.las), are pairs of group code and
' value; in the file each is a line, the code line first:
'    1  state name (the file's first pair; without it the file's name without extension is taken)
'   91  mask: the LayerStateMasks saved with the state (sum of flags; without it: On, Frozen, Lock, Color, LineType)
'    8  layer name: begins the pairs of one layer, which follow it in this order (a reader takes them in any order):
'   62  colour index (1-255); negative when the layer is off
'   70  flags: 1 frozen, 4 locked
'    6  linetype name
'    2  plot style name
' A blank line where a code is due is skipped, and so are pairs of other codes. Example:
'   1 / Plan / 91 / 103 / 8 / WALL / 62 / 1 / 70 / 0 / 6 / DASHED / 2 / Normal / 8 / HATCH / 62 / -8 / 70 / 1 / ...
' (one item a line). The restore flags: 1 turns off the layers the state does not hold; the viewport id is not used.
Imports System.IO
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices

    <Flags>
    Public Enum LayerStateMasks
        None = 0
        [On] = 1
        Frozen = 2
        Lock = 4
        Plot = 8
        NewViewport = 16
        Color = 32
        LineType = 64
        LineWeight = 128
        PlotStyle = 256
        CurrentViewport = 512
        Transparency = 1024
        All = 2047
    End Enum

    Public Class LayerStateManager
        Private ReadOnly _db As Database
        Private Const DictName As String = "ACAD_LAYERSTATES"
        Private Const DefaultMask As LayerStateMasks = LayerStateMasks.On Or LayerStateMasks.Frozen Or LayerStateMasks.Lock Or LayerStateMasks.Color Or LayerStateMasks.LineType

        Friend Sub New(db As Database)
            _db = db
        End Sub

        ''' <summary>The dictionary of the drawing's layer states (Null when it has none and createIfNotPresent is False).</summary>
        Public Function LayerStatesDictionaryId(createIfNotPresent As Boolean) As ObjectId
            Dim lt = _db.LayerTableId.Obj
            If lt.ExtensionDictionary.IsNull Then
                If Not createIfNotPresent Then Return ObjectId.Null
                Transaction.NoteWrite(lt) : lt.CreateExtensionDictionary()
            End If
            Dim ext = DirectCast(lt.ExtensionDictionary.Obj, DBDictionary)
            If ext.Contains(DictName) Then Return ext.GetAt(DictName)
            If Not createIfNotPresent Then Return ObjectId.Null
            Dim d As New DBDictionary()
            Transaction.NoteWrite(ext) : ext.SetAt(DictName, d) : Transaction.NoteNew(d)
            Return d.ObjectId
        End Function

        Public Function HasLayerState(layerStateName As String) As Boolean
            Return StateRecord(layerStateName) IsNot Nothing
        End Function

        Private Function StateRecord(name As String) As Xrecord
            Dim id = LayerStatesDictionaryId(False)
            If id.IsNull OrElse String.IsNullOrEmpty(name) Then Return Nothing
            Dim d = DirectCast(id.Obj, DBDictionary)
            Return If(d.Contains(name), DirectCast(d.GetAt(name).Obj, Xrecord), Nothing)
        End Function

        ''' <summary>Keeps the current properties of every layer under the name (replacing a state of that name).</summary>
        Public Sub SaveLayerState(layerStateName As String, layerStateMask As LayerStateMasks, viewportId As ObjectId)
            If String.IsNullOrEmpty(layerStateName) Then Throw New Runtime.Exception(ErrorStatus.InvalidInput)
            Dim data As New List(Of TypedValue) From {New TypedValue(91, CInt(layerStateMask))}
            For Each id As ObjectId In DirectCast(_db.LayerTableId.Obj, LayerTable)
                Dim l = DirectCast(id.Obj, LayerTableRecord)
                Dim ci = CInt(l.Color.ColorIndex)
                data.Add(New TypedValue(8, l.Name))
                data.Add(New TypedValue(62, CShort(If(l.IsOff, -ci, ci))))
                data.Add(New TypedValue(70, CShort(If(l.IsFrozen, 1, 0) Or If(l.IsLocked, 4, 0))))
                data.Add(New TypedValue(6, DirectCast(l.LinetypeObjectId.Obj, LinetypeTableRecord).Name))
                data.Add(New TypedValue(2, l.PlotStyleName))
            Next
            Using tr = _db.TransactionManager.StartTransaction()
                PutState(layerStateName, data)
                tr.Commit()
            End Using
        End Sub

        Private Sub PutState(name As String, data As List(Of TypedValue))
            Dim d = DirectCast(LayerStatesDictionaryId(True).Obj, DBDictionary)
            Dim x As New Xrecord() With {.Data = New ResultBuffer(data.ToArray())}
            Transaction.NoteWrite(d) : d.SetAt(name, x) : Transaction.NoteNew(x)
        End Sub

        ''' <summary>Sets the layers the state holds to its kept properties (those of the mask; None: the mask saved with it).</summary>
        Public Sub RestoreLayerState(layerStateName As String, viewportId As ObjectId, restoreFlags As Integer, layerStateMask As LayerStateMasks)
            Dim x = StateRecord(layerStateName)
            If x Is Nothing Then Throw New Runtime.Exception(ErrorStatus.KeyNotFound, layerStateName)
            Dim layers = ReadLayers(x.Data.AsArray(), layerStateMask)
            Dim lt = DirectCast(_db.LayerTableId.Obj, LayerTable)
            Dim ltt = DirectCast(_db.LinetypeTableId.Obj, LinetypeTable)
            Using tr = _db.TransactionManager.StartTransaction()
                For Each id As ObjectId In lt
                    Dim l = DirectCast(id.Obj, LayerTableRecord)
                    Dim s As LayerData = Nothing
                    If Not layers.TryGetValue(l.Name, s) Then
                        If (restoreFlags And 1) <> 0 Then Transaction.NoteWrite(l) : l.IsOff = True
                        Continue For
                    End If
                    Transaction.NoteWrite(l)
                    Dim m = s.Mask
                    If (m And LayerStateMasks.On) <> 0 Then l.IsOff = s.IsOff
                    If (m And LayerStateMasks.Frozen) <> 0 AndAlso Not (s.Frozen AndAlso IsCurrent(l)) Then l.IsFrozen = s.Frozen
                    If (m And LayerStateMasks.Lock) <> 0 Then l.IsLocked = s.Locked
                    If (m And LayerStateMasks.Color) <> 0 AndAlso s.ColorIndex > 0 Then l.Color = Colors.Color.FromColorIndex(Colors.ColorMethod.ByAci, s.ColorIndex)
                    If (m And LayerStateMasks.LineType) <> 0 AndAlso s.Linetype <> "" AndAlso ltt.Has(s.Linetype) Then l.LinetypeObjectId = ltt(s.Linetype)
                    If (m And LayerStateMasks.PlotStyle) <> 0 AndAlso s.PlotStyle <> "" Then l.PlotStyleName = s.PlotStyle
                Next
                tr.Commit()
            End Using
        End Sub

        Private Function IsCurrent(l As LayerTableRecord) As Boolean
            Return String.Equals(_db.VarStr("CLAYER"), l.Name, StringComparison.OrdinalIgnoreCase)
        End Function

        Public Sub DeleteLayerState(layerStateName As String)
            If Not HasLayerState(layerStateName) Then Throw New Runtime.Exception(ErrorStatus.KeyNotFound, layerStateName)
            Dim d = DirectCast(LayerStatesDictionaryId(False).Obj, DBDictionary)
            Using tr = _db.TransactionManager.StartTransaction()
                tr.GetObject(d.GetAt(layerStateName), OpenMode.ForWrite).Erase()
                tr.GetObject(d.ObjectId, OpenMode.ForWrite) : d.Remove(layerStateName)
                tr.Commit()
            End Using
        End Sub

        Public Sub RenameLayerState(oldName As String, newName As String)
            If Not HasLayerState(oldName) OrElse HasLayerState(newName) Then Throw New Runtime.Exception(ErrorStatus.InvalidInput)
            Dim d = DirectCast(LayerStatesDictionaryId(False).Obj, DBDictionary)
            Using tr = _db.TransactionManager.StartTransaction()
                tr.GetObject(d.ObjectId, OpenMode.ForWrite) : d.SetName(oldName, newName)
                tr.Commit()
            End Using
        End Sub

        ''' <summary>Writes the state to a layer state file (the form at the top of this file).</summary>
        Public Sub ExportLayerState(layerStateName As String, fileName As String)
            Dim x = StateRecord(layerStateName)
            If x Is Nothing Then Throw New Runtime.Exception(ErrorStatus.KeyNotFound, layerStateName)
            Using w As New StreamWriter(fileName, False, Text.Encoding.UTF8)
                w.WriteLine("1") : w.WriteLine(layerStateName)
                For Each tv In x.Data.AsArray()
                    w.WriteLine(tv.TypeCode.ToString()) : w.WriteLine(Convert.ToString(tv.Value, Globalization.CultureInfo.InvariantCulture))
                Next
            End Using
        End Sub

        ''' <summary>Reads a layer state file into a new state; layers it holds that the drawing lacks are made
        ''' (with its linetype when the drawing has it). A state of the same name is an error.</summary>
        Public Sub ImportLayerState(fileName As String)
            If Not File.Exists(fileName) Then Throw New Runtime.Exception(ErrorStatus.FileNotFound, fileName)
            Dim lines = File.ReadAllLines(fileName, Text.Encoding.Default).Select(Function(s) s.Trim()).ToList()
            Dim name = Path.GetFileNameWithoutExtension(fileName)
            Dim data As New List(Of TypedValue)
            Dim hasMask = False
            Dim i = 0
            While i < lines.Count - 1
                Dim code As Integer
                If lines(i) = "" Then i += 1 : Continue While
                If Not Integer.TryParse(lines(i), code) Then Throw New Runtime.Exception(ErrorStatus.InvalidInput, fileName & ": line " & (i + 1))
                Dim v = lines(i + 1)
                Select Case code
                    Case 1 : name = v
                    Case 91 : data.Insert(0, New TypedValue(91, CInt(v))) : hasMask = True
                    Case 8, 6, 2 : data.Add(New TypedValue(code, v))
                    Case 70, 62 : data.Add(New TypedValue(code, CShort(v)))
                End Select
                i += 2
            End While
            If Not hasMask Then data.Insert(0, New TypedValue(91, CInt(DefaultMask)))
            If HasLayerState(name) Then Throw New Runtime.Exception(ErrorStatus.DuplicateKey, name)
            Dim lt = DirectCast(_db.LayerTableId.Obj, LayerTable)
            Dim ltt = DirectCast(_db.LinetypeTableId.Obj, LinetypeTable)
            Using tr = _db.TransactionManager.StartTransaction()
                For Each kv In ReadLayers(data.ToArray(), LayerStateMasks.None)
                    If lt.Has(kv.Key) Then Continue For
                    Dim l As New LayerTableRecord() With {.Name = kv.Key}
                    If kv.Value.ColorIndex > 0 Then l.Color = Colors.Color.FromColorIndex(Colors.ColorMethod.ByAci, kv.Value.ColorIndex)
                    If kv.Value.Linetype <> "" AndAlso ltt.Has(kv.Value.Linetype) Then l.LinetypeObjectId = ltt(kv.Value.Linetype)
                    tr.GetObject(lt.ObjectId, OpenMode.ForWrite) : lt.Add(l) : tr.AddNewlyCreatedDBObject(l, True)
                Next
                PutState(name, data)
                tr.Commit()
            End Using
        End Sub

        Private Class LayerData
            Public Mask As LayerStateMasks
            Public IsOff, Frozen, Locked As Boolean
            Public ColorIndex As Short
            Public Linetype As String = ""
            Public PlotStyle As String = ""
        End Class

        ''' <summary>The layers of a state's data by name; mask None takes the state's own.</summary>
        Private Function ReadLayers(data As TypedValue(), mask As LayerStateMasks) As Dictionary(Of String, LayerData)
            Dim r As New Dictionary(Of String, LayerData)(StringComparer.OrdinalIgnoreCase)
            Dim cur As LayerData = Nothing
            Dim useSaved = (mask = LayerStateMasks.None)
            If useSaved Then mask = DefaultMask
            For Each tv In data
                Select Case tv.TypeCode
                    Case 91 : If useSaved Then mask = CType(CInt(tv.Value), LayerStateMasks)
                    Case 8 : cur = New LayerData() With {.Mask = mask} : r(CStr(tv.Value)) = cur
                    Case 70 : If cur IsNot Nothing Then cur.Frozen = (CInt(tv.Value) And 1) <> 0 : cur.Locked = (CInt(tv.Value) And 4) <> 0
                    Case 62 : If cur IsNot Nothing Then cur.IsOff = CInt(tv.Value) < 0 : cur.ColorIndex = CShort(Math.Abs(CInt(tv.Value)))
                    Case 6 : If cur IsNot Nothing Then cur.Linetype = CStr(tv.Value)
                    Case 2 : If cur IsNot Nothing Then cur.PlotStyle = CStr(tv.Value)
                End Select
            Next
            Return r
        End Function
    End Class

End Namespace
