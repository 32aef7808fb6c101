' Shared helpers for an AutoCAD add-in, grouped in four kinds: thin wrappers that open a fresh
' ComTools in a Using block, make one call and dispose it; transaction-based reads of database
' objects; file lookup and text reading; and 2D/3D geometry helpers built on PolarPoint and
' unbounded Line3d objects. No wrapper keeps state between calls, so each property read or write
' is an independent round trip through ComTools. FindFile searches a fixed order of folders, and
' readTxtFile and CheckTextData depend on it to turn a bare file name into a path. Option Compare
' Text makes every string "=" and "<>" here case-insensitive, which decides how CheckTextData
' matches lines.
Option Compare Text

Imports System.IO
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports System.Math
Imports IxveNia

Partial Public Class Tools
    ''' <summary>
    ''' Each PltConfg_ property reads or writes one plot setting of the page setup named by
    ''' PageSetupName, and opens a new ComTools on every get and every set. What an unknown page
    ''' setup name does is decided inside ComTools.
    ''' </summary>
    Public Shared Property PltConfg_PlotViewportBorders(ByVal PageSetupName As String) As Boolean
        Get
            Using acomObj As New ComTools
                Return acomObj.PltConfg_PlotViewportBorders(PageSetupName)
            End Using
        End Get
        Set(ByVal value As Boolean)
            Using acomObj As New ComTools
                acomObj.PltConfg_PlotViewportBorders(PageSetupName) = value
            End Using
        End Set
    End Property
    Public Shared Property PltConfg_PlotViewportsFirst(ByVal PageSetupName As String) As Boolean
        Get
            Using acomObj As New ComTools
                Return acomObj.PltConfg_PlotViewportsFirst(PageSetupName)
            End Using
        End Get
        Set(ByVal value As Boolean)
            Using acomObj As New ComTools
                acomObj.PltConfg_PlotViewportsFirst(PageSetupName) = value
            End Using
        End Set
    End Property
    Public Shared Property PltConfg_PlotWithLineweights(ByVal PageSetupName As String) As Boolean
        Get
            Using acomObj As New ComTools
                Return acomObj.PltConfg_PlotWithLineweights(PageSetupName)
            End Using
        End Get
        Set(ByVal value As Boolean)
            Using acomObj As New ComTools
                acomObj.PltConfg_PlotWithLineweights(PageSetupName) = value
            End Using
        End Set
    End Property
    Public Shared Property PltConfg_ScaleLineweights(ByVal PageSetupName As String) As Boolean
        Get
            Using acomObj As New ComTools
                Return acomObj.PltConfg_ScaleLineweights(PageSetupName)
            End Using
        End Get
        Set(ByVal value As Boolean)
            Using acomObj As New ComTools
                acomObj.PltConfg_ScaleLineweights(PageSetupName) = value
            End Using
        End Set
    End Property
    Public Shared Property PltConfg_StandardScale(ByVal PageSetupName As String) As Double
        Get
            Using acomObj As New ComTools
                Return acomObj.PltConfg_StandardScale(PageSetupName)
            End Using
        End Get
        Set(ByVal value As Double)
            Using acomObj As New ComTools
                acomObj.PltConfg_StandardScale(PageSetupName) = value
            End Using
        End Set
    End Property
    ''' <summary>
    ''' The custom scale is passed as two numbers rather than one ratio, for example Numerator 1 and
    ''' Denominator 50 for a one-to-fifty plot.
    ''' </summary>
    Public Shared Sub PltConfg_SetCustomScale(ByVal PageSetupName As String, ByVal Numerator As Double, ByVal Denominator As Double)
        Using acomObj As New ComTools
            acomObj.PltConfg_SetCustomScale(PageSetupName, Numerator, Denominator)
        End Using
    End Sub

    ''' <summary>
    ''' Groups a flat array of doubles into XYZ triples. For {1,2,3,4,5,6} UBound is 5, the loop
    ''' runs i = 0 and 3, and two points are made. A trailing value that does not complete a triple,
    ''' as in {1,...,7}, is dropped. Any argument that is not an array returns Nothing.
    ''' </summary>
    Public Shared Function CreateP3Ds(ByVal Pnt As Object) As Point3dCollection
        CreateP3Ds = Nothing
        If TypeOf Pnt Is Array Then
            Dim intEndPtr As Integer = UBound(Pnt)
            Dim Point3ds As New Point3dCollection
            ' Late-bound conversion from Object, so at run time the array has to be a Double
            ' array; any other element type raises InvalidCastException, which this method does
            ' not catch.
            Dim Pts() As Double = Pnt
            Dim P3d As Point3d
            For i As Integer = 0 To intEndPtr - 2 Step 3
                P3d = New Point3d(Pts(i), Pts(i + 1), Pts(i + 2))
                Point3ds.Add(P3d)
            Next
            CreateP3Ds = Point3ds
        End If
    End Function

    ''' <summary>
    ''' Opens the object for read in the active document's database and commits the transaction
    ''' before returning. If GetObject raises an AutoCAD runtime exception, the transaction is
    ''' aborted and Nothing is returned.
    ''' </summary>
    Public Shared Function GetDbObject(ByVal Oid As ObjectId) As DBObject
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tr As TransactionManager = db.TransactionManager
        Dim myT As Transaction = tr.StartTransaction()
        GetDbObject = Nothing
        Using myT
            Try
                GetDbObject = myT.GetObject(Oid, OpenMode.ForRead)
                myT.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                myT.Abort()
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Works like GetDbObject, but the result is narrowed to Entity. An id of a non-entity object
    ''' raises InvalidCastException, which is not an AutoCAD exception, so this Catch lets it pass
    ''' to the caller.
    ''' </summary>
    Public Shared Function GetEntity(ByVal OId As ObjectId) As Entity
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tr As TransactionManager = db.TransactionManager
        Dim myT As Transaction = tr.StartTransaction()
        GetEntity = Nothing
        Using myT
            Try
                GetEntity = myT.GetObject(OId, OpenMode.ForRead)
                myT.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                myT.Abort()
            End Try
        End Using
    End Function
    Public Shared Function SendCommand(ByVal Cmd As String) As Boolean
        SendCommand = False
        Try
            ' The line feed acts as Enter so the command runs. SendStringToExecute only queues the
            ' text, so True means the string was queued, not that the command finished. The
            ' arguments ask for no document activation and no echo of the command.
            Application.DocumentManager.MdiActiveDocument.SendStringToExecute(Cmd & vbLf, False, True, False)
            SendCommand = True
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "")
        End Try
    End Function
    Public Shared Function SendCancel() As Boolean
        SendCancel = False
        Try
            ' ChrW(27) is the Escape character, queued the same way as a command string so it
            ' cancels whatever is active when it runs.
            Application.DocumentManager.MdiActiveDocument.SendStringToExecute(ChrW(27), False, True, False)
            SendCancel = True
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "")
        End Try
    End Function

    Public Shared Sub UpdateCommandPrompt()
        Using acomObj As New ComTools
            acomObj.UpdateCommandPrompt()
        End Using
    End Sub

    ''' <summary>
    ''' The three ZoomWindow overloads take corners as double arrays, Point3d or Point2d, and all
    ''' hand both corners to the matching ComTools overload.
    ''' </summary>
    Public Shared Sub ZoomWindow(ByVal LowerLeft() As Double, ByVal UpperRight() As Double)
        Using acomObj As New ComTools
            acomObj.ZoomWindow(LowerLeft, UpperRight)
        End Using
    End Sub
    Public Shared Sub ZoomWindow(ByVal LowerLeft As Point3d, ByVal UpperRight As Point3d)
        Using acomObj As New ComTools
            acomObj.ZoomWindow(LowerLeft, UpperRight)
        End Using
    End Sub
    Public Shared Sub ZoomWindow(ByVal LowerLeft As Point2d, ByVal UpperRight As Point2d)
        Using acomObj As New ComTools
            acomObj.ZoomWindow(LowerLeft, UpperRight)
        End Using
    End Sub
    Public Shared Sub ZoomAll()
        Using acomObj As New ComTools
            acomObj.ZoomAll()
        End Using
    End Sub

    Public Shared Sub ZoomExtents()
        Using acomObj As New ComTools
            acomObj.ZoomExtents()
        End Using
    End Sub

    Public Shared Sub ZoomPrevious()
        Using acomObj As New ComTools
            acomObj.ZoomPrevious()
        End Using
    End Sub

    Public Shared Sub ZoomScaled_Relative(ByVal ZoomScale As Double)
        Using acomObj As New ComTools
            acomObj.ZoomScaled_Relative(ZoomScale)
        End Using
    End Sub

    Public Shared Sub ZoomScaled_Absolute(ByVal ZoomScale As Double)
        Using acomObj As New ComTools
            acomObj.ZoomScaled_Absolute(ZoomScale)
        End Using
    End Sub
    Public Shared Sub ZoomScaled_PSpace(ByVal ZoomScale As Double)
        Using acomObj As New ComTools
            acomObj.ZoomScaled_PSpace(ZoomScale)
        End Using
    End Sub

    ''' <summary>
    ''' StartUndoMark and EndUndoMark are meant to be called as a pair around a group of edits,
    ''' start first, so the edits between them undo as one step.
    ''' </summary>
    Public Shared Sub StartUndoMark()
        Using acomObj As New ComTools
            acomObj.StartUndoMark()
        End Using
    End Sub
    Public Shared Sub EndUndoMark()
        Using acomObj As New ComTools
            acomObj.EndUndoMark()
        End Using
    End Sub
    Public Shared Sub PaperSpace()
        Dim actEd As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        actEd.SwitchToPaperSpace()
    End Sub
    Public Shared Sub ModelSpace()
        Dim actEd As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        actEd.SwitchToModelSpace()
    End Sub
    Public Shared Sub Regen()
        Dim actEd As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        actEd.Regen()
    End Sub

    Public Shared Function AcadMainHWND() As Integer
        Using acomObj As New ComTools
            Return acomObj.MainHWND
        End Using
    End Function
    Public Shared Function AcadCaption() As String
        Using acomObj As New ComTools
            Return acomObj.AcadCaption
        End Using
    End Function
    Public Shared Function AcadActiveProfileName() As String
        Using acomObj As New ComTools
            Return acomObj.AcadProfile()
        End Using
    End Function
    Public Shared Function AcadAppricationName() As String
        Using acomObj As New ComTools
            Return acomObj.AcadApplicationName
        End Using
    End Function
    Public Shared Function AcadVersion() As String
        Using acomObj As New ComTools
            ' Keeps only the first four characters of the version text; Mid returns the whole
            ' string when it is shorter than that.
            Return Mid(acomObj.AcadVersion, 1, 4)
        End Using
    End Function
    Public Shared Function AcadLocaleId() As Integer
        Using acomObj As New ComTools
            Return acomObj.AcadLocaleId
        End Using
    End Function
    Public Shared Function AcadPath() As String
        Using acomObj As New ComTools
            Return acomObj.AcadPath
        End Using
    End Function
    Public Shared Function AcadTemplateDwgPath() As String
        Using acomObj As New ComTools
            Return acomObj.AcadTemplateDwgPath
        End Using
    End Function
    Public Shared Function AcadSupportPath() As String
        Using acomObj As New ComTools
            Return acomObj.AcadSupportPath
        End Using
    End Function
    Public Shared Sub AcadSupportPathAdd(ByVal PathName As String)
        Using acomObj As New ComTools
            acomObj.AddAcadSupportPath(PathName)
        End Using
    End Sub
    Public Shared Function AcadPrinterStyleSheetPath() As String
        Using acomObj As New ComTools
            Return acomObj.AcadPrinterStyleSheetPath
        End Using
    End Function
    Public Shared Property AcadQNewTemplateFile() As String
        Get
            Using acomObj As New ComTools
                Return acomObj.AcadQNewTemplateFile
            End Using
        End Get
        Set(ByVal value As String)
            Using acomObj As New ComTools
                ' The setter goes through a method call on ComTools, while the getter reads a
                ' property.
                acomObj.SetAcadQNewTemplateFile(value)
            End Using
        End Set
    End Property
    Public Shared Sub AcadHelpFilePathSet(ByVal PathName As String)
        Using acomObj As New ComTools
            acomObj.SetAcadHelpFilePath(PathName)
        End Using
    End Sub
    Public Shared Property ModelBackgrndColor() As UInt32
        Get
            Using acomObj As New ComTools
                Return acomObj.ModelBackgrndColor
            End Using
        End Get
        Set(ByVal value As UInt32)
            Using acomObj As New ComTools
                acomObj.ModelBackgrndColor = value
            End Using
        End Set
    End Property
    Public Shared Property ModelCrosshairColor() As UInt32
        Get
            Using acomObj As New ComTools
                Return acomObj.ModelCrosshairColor
            End Using
        End Get
        Set(ByVal value As UInt32)
            Using acomObj As New ComTools
                acomObj.ModelCrosshairColor = value
            End Using
        End Set
    End Property
    Public Shared Property LayoutBackgrndColor() As UInt32
        Get
            Using acomObj As New ComTools
                Return acomObj.LayoutBackgrndColor
            End Using
        End Get
        Set(ByVal value As UInt32)
            Using acomObj As New ComTools
                acomObj.LayoutBackgrndColor = value
            End Using
        End Set
    End Property
    Public Shared Property LayoutCrosshairColor() As UInt32
        Get
            Using acomObj As New ComTools
                Return acomObj.LayoutCrosshairColor
            End Using
        End Get
        Set(ByVal value As UInt32)
            Using acomObj As New ComTools
                acomObj.LayoutCrosshairColor = value
            End Using
        End Set
    End Property

    ''' <summary>
    ''' Looks for the bare file name in this order: the process current directory, the folder of the
    ''' active drawing, each entry of the semicolon-separated support path, then the AutoCAD install
    ''' folder. It returns the first path that exists, or Nothing if none does.
    ''' </summary>
    Public Shared Function FindFile(ByVal FileName As String) As String
        Dim SupportPath As String = Nothing
        Dim cDir As String = Nothing
        Dim acadFolder As String = Nothing
        Dim DirAry() As String
        ' Both paths are read up front so that a single ComTools instance serves the whole search.
        Using acomObj As New ComTools
            SupportPath = acomObj.AcadSupportPath
            acadFolder = acomObj.AcadPath
        End Using
        ' Any folder part of the argument is discarded, so "C:\x\a.txt" is searched for as "a.txt"
        ' in every location.
        FileName = Path.GetFileName(FileName)
        Dim strpath As String = Nothing
        cDir = My.Computer.FileSystem.CurrentDirectory
        If cDir <> String.Empty Then
            strpath = Path.Combine(cDir, FileName)
            If File.Exists(strpath) Then
                FindFile = strpath
                Exit Function
            End If
        End If
        cDir = System.IO.Path.GetDirectoryName(Application.DocumentManager.MdiActiveDocument.Name)
        strpath = Path.Combine(cDir, FileName)
        If File.Exists(strpath) Then
            FindFile = strpath
        Else
            ' An empty entry from a doubled or trailing semicolon gives Path.Combine("", name),
            ' which is just the name and is resolved against the current directory.
            DirAry = Split(SupportPath, ";", , CompareMethod.Text)
            For Each cDir In DirAry
                strpath = Path.Combine(cDir, FileName)
                If File.Exists(strpath) Then
                    FindFile = strpath
                    Exit Function
                End If
            Next
            cDir = acadFolder
            strpath = Path.Combine(cDir, FileName)
            If File.Exists(strpath) Then
                FindFile = strpath
            Else
                FindFile = Nothing
            End If
        End If
    End Function
    ''' <summary>
    ''' Leaves the search to AutoCAD's own HostApplicationServices.FindFile for the active database.
    ''' Any exception it raises is turned into Nothing.
    ''' </summary>
    Public Shared Function FindFile2(ByVal FileName As String) As String
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim host As HostApplicationServices = HostApplicationServices.Current
        Try
            Dim str As String = host.FindFile(FileName, doc.Database, FindFileHint.Default)
            Return str
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Reads every line of the file that FindFile locates into a new ArrayList. StringList is
    ''' replaced only when at least one line was read, so an empty or unreadable file returns False
    ''' and leaves the caller's list untouched.
    ''' </summary>
    Public Shared Function readTxtFile(ByVal strFileName As String, ByRef StringList As ArrayList) As Boolean
        readTxtFile = False
        Dim input As StreamReader = Nothing
        Dim filepath As String = adds.Tools.FindFile(strFileName)
        ' FindFile returns Nothing when the file is not found, and VB compares Nothing as equal to
        ' String.Empty, so a missing file skips the read entirely.
        If filepath <> String.Empty Then
            Try
                ' Encoding.Default is the system ANSI code page, so files saved in another
                ' encoding may decode differently.
                input = New StreamReader(filepath, System.Text.Encoding.Default)
                Dim strArray As New ArrayList
                Dim tempstr As String = input.ReadLine()
                While tempstr IsNot Nothing
                    ' Every line is also echoed to console output.
                    Console.WriteLine(tempstr)
                    strArray.Add(tempstr)
                    tempstr = input.ReadLine()
                End While
                If strArray.Count > 0 Then
                    StringList = strArray
                    readTxtFile = True
                End If
            Catch ex As System.Exception
            Finally
                If input IsNot Nothing Then input.Close()
            End Try
        End If
    End Function
    'strText在strFileName文字檔內
    Public Shared Function CheckTextData(ByVal strFileName As String, ByVal strText As String) As Boolean
        ' When FindFile returns Nothing, the StreamReader constructor throws; the empty Catch
        ' swallows that and the function returns False.
        Dim input As StreamReader = Nothing
        Dim filepath As String = adds.Tools.FindFile(strFileName)
        CheckTextData = False

        Try
            input = New StreamReader(filepath, System.Text.Encoding.Default)
            Dim tempstr As String = input.ReadLine()
            While tempstr IsNot Nothing
                Console.WriteLine(tempstr)
                ' The match is whole-line equality, made case-insensitive by Option Compare Text;
                ' leading and trailing spaces still count.
                If tempstr = strText Then
                    CheckTextData = True
                    ' Exit Function inside the Try still runs the Finally block, so the reader is
                    ' closed on a match too.
                    Exit Function
                End If
                tempstr = input.ReadLine()
            End While
        Catch ex As System.Exception
        Finally
            If input IsNot Nothing Then input.Close()
        End Try

    End Function
    '將字串中的\轉成/
    Public Shared Function Bs2S(ByVal str As String) As String
        ' The Mid statement overwrites characters in place, 1-based, so "a\b\c" becomes "a/b/c". A
        ' Nothing argument has Len 0, the loop does not run, and Nothing is returned.
        Dim P As Integer
        For P = 1 To Len(str)
            If Mid(str, P, 1) = "\" Then
                Mid(str, P, 1) = "/"
            End If
        Next
        Bs2S = str
    End Function

    Public Shared Function Aci2Rgb(ByVal colIndex As Short) As System.Drawing.Color
        Try
            ' Index 7 is looked up as index 255 instead.
            If colIndex = 7 Then
                colIndex = 255
            End If
            Dim indx As Byte
            ' Convert.ToByte throws OverflowException for indexes outside 0 to 255, such as -1 or
            ' 256; the Catch then reports the error and returns white.
            indx = Convert.ToByte(colIndex)
            Dim clr As Integer
            clr = Autodesk.AutoCAD.Colors.EntityColor.LookUpRgb(indx)
            ' The looked-up integer holds blue in the low byte, green in the next byte and red
            ' above that. For &HFF8000 this gives blue 0, green 128 and red 255.
            Dim bluevalue As Long = clr And &HFF&
            Dim greenvalue As Long = (clr And &HFF00&) >> 8
            Dim redvalue As Long = clr >> 16

            Dim ccRed As Integer = Convert.ToInt32(redvalue)
            Dim ccGreen As Integer = Convert.ToInt32(greenvalue)
            Dim ccBlue As Integer = Convert.ToInt32(bluevalue)

            Return System.Drawing.Color.FromArgb(ccRed, ccGreen, ccBlue)
        Catch ex As Exception
            SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "")
            Return System.Drawing.Color.FromArgb(255, 255, 255)
        End Try
    End Function
    ' return 0 失敗
    ' Clock wise >0
    ' anti-clock <0
    Public Shared Function IsClockwise(ByVal PLine As Polyline) As Double
        ' Sums cos(angle of next segment minus angle of this segment plus PI/2), which equals
        ' minus the sine of the turn at each vertex. Left turns make the sum negative and right
        ' turns make it positive, so the sign gives the direction. Because cosine is periodic,
        ' Vector2d.Angle wrapping at 2 PI does not change the terms.
        Dim Area As Double
        Dim Dif As Double
        Dim Tan As Double
        Dim ptS As Point3d
        Dim ptE As Point3d
        Dim VecA, VecB As Vector2d
        Try
            If PLine.NumberOfVertices < 3 Or Not PLine.Closed Then Return 0

            Area = 0
            ' Pairs run from segment 0/1 up to the closing segment, but the pair closing
            ' segment/first segment is never added. A counter-clockwise unit square therefore gets
            ' three turns of +90 degrees and a result of -3, not -4.
            For N As Integer = 0 To PLine.NumberOfVertices - 2

                ptS = PLine.GetLineSegmentAt(N).StartPoint
                ptE = PLine.GetLineSegmentAt(N).EndPoint
                VecA = New Vector2d(ptE.X - ptS.X, ptE.Y - ptS.Y)

                ptS = PLine.GetLineSegmentAt(N + 1).StartPoint
                ptE = PLine.GetLineSegmentAt(N + 1).EndPoint
                VecB = New Vector2d(ptE.X - ptS.X, ptE.Y - ptS.Y)

                Dif = VecB.Angle - VecA.Angle + PI / 2
                Tan = Cos(Dif)
                Area = Area + Tan
            Next
            ' Format rounds to two decimals as text, and the implicit conversion on return turns
            ' the text back into a Double.
            Return Format(Area, "#.##")
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return 0
        Finally
        End Try

    End Function
    '計算偏移角度, 圓弧角度計算

    Public Shared Function PolarPoint(ByVal Point As Point2d, ByVal Angle As Double, ByVal Distance As Double) As Point2d
        ' Builds a point Distance along +X and rotates it about Point by Angle. This gives the
        ' same result as the cos/sin form of the 3D overload: Point (1,1), Angle PI/2, Distance 2
        ' gives (1,3).
        Dim nPt As Point2d = New Point2d(Point.X + Distance, Point.Y)
        Return nPt.RotateBy(Angle, Point)
    End Function
    ''' <summary>
    ''' Moves only in the XY plane and keeps Point.Z unchanged.
    ''' </summary>
    Public Shared Function PolarPoint(ByVal Point As Point3d, ByVal Angle As Double, ByVal Distance As Double) As Point3d
        Dim NX As Double = Point.X + Distance * Math.Cos(Angle)
        Dim NY As Double = Point.Y + Distance * Math.Sin(Angle)
        Dim NZ As Double = Point.Z
        Return New Point3d(NX, NY, NZ)
    End Function
    Public Shared Function GetDistance_3Point(ByVal Point As Point3d, ByVal Pnt1 As Point3d, ByVal Pnt2 As Point3d) As Double
        GetDistance_3Point = 0.0
        ' Line3d is unbounded, so this is the perpendicular distance to the whole line through
        ' Pnt1 and Pnt2, not to the segment. Point (0,5,0) against Pnt1 (10,0,0) and Pnt2 (20,0,0)
        ' gives 5. It stays 0.0 if an AutoCAD exception occurs.
        Dim LineA As New Line3d(Pnt1, Pnt2)
        Try
            Dim Dis As Double = LineA.GetDistanceTo(Point)
            GetDistance_3Point = Dis
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        Finally
            LineA = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Measures the distance from Pnt2 to the line through Pnt1 at angle Ang1, built from two
    ''' points Len1 either side of Pnt1 at Pnt1's Z. Since the line is unbounded, Len1 only has to
    ''' be non-zero. Pnt1 at the origin, Ang1 = 0 and Pnt2 = (3,4,0) gives 4.
    ''' </summary>
    Public Shared Function GetDistance_2PointAng(ByVal Pnt1 As Point3d, ByVal Ang1 As Double, ByVal Len1 As Double, ByVal Pnt2 As Point3d) As Double
        GetDistance_2PointAng = 0.0
        Dim nPt As Point2d = New Point2d(Pnt1.X, Pnt1.Y)
        Dim nPt2 As Point2d = PolarPoint(nPt, Ang1, Len1)
        nPt = New Point2d(Pnt1.X, Pnt1.Y)
        Dim nPt3 As Point2d = PolarPoint(nPt, Ang1 + PI, Len1)
        Dim P1d As Point3d = New Point3d(nPt2.X, nPt2.Y, Pnt1.Z)
        Dim P2d As Point3d = New Point3d(nPt3.X, nPt3.Y, Pnt1.Z)
        Dim LineA As New Line3d(P1d, P2d)
        Try
            Dim Dis As Double = LineA.GetDistanceTo(Pnt2)
            GetDistance_2PointAng = Dis
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        Finally
            LineA = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Intersects the line from Pnt1 toward angle Ang1 with the line from Pnt2 toward Ang2. Pnt1
    ''' (0,0,0), Ang1 0 and Pnt2 (5,5,0), Ang2 -PI/2 meet at (5,0,0).
    ''' </summary>
    Public Shared Function IntersectWith_2PointAng(ByVal Pnt1 As Point3d, ByVal Ang1 As Double, ByVal Len1 As Double, _
                                                   ByVal Pnt2 As Point3d, ByVal Ang2 As Double, ByVal Len2 As Double, _
                                                   Optional ByVal bnlExtend As Boolean = False) As Point3d
        ' Nothing for a Structure is its default value, so when no intersection is reported, for
        ' example with parallel lines or lines at different Z, the result is the origin (0,0,0),
        ' the same as a real hit at the origin.
        IntersectWith_2PointAng = Nothing
        Dim nPt As Point2d = New Point2d(Pnt1.X, Pnt1.Y)
        Dim nPt2 As Point2d = PolarPoint(nPt, Ang1, Len1)
        Dim P1d2 As Point3d = New Point3d(nPt2.X, nPt2.Y, Pnt1.Z)
        nPt = New Point2d(Pnt2.X, Pnt2.Y)
        nPt2 = PolarPoint(nPt, Ang2, Len2)
        Dim P2d2 As Point3d = New Point3d(nPt2.X, nPt2.Y, Pnt2.Z)
        ' With bnlExtend, each start point is moved back by its length against its direction, so
        ' each Line3d is built through points on both sides of the original start.
        If bnlExtend Then
            nPt = New Point2d(Pnt1.X, Pnt1.Y)
            nPt2 = PolarPoint(nPt, Ang1 - PI, Len1)
            Pnt1 = New Point3d(nPt2.X, nPt2.Y, Pnt1.Z)
            nPt = New Point2d(Pnt2.X, Pnt2.Y)
            nPt2 = PolarPoint(nPt, Ang2 - PI, Len2)
            Pnt2 = New Point3d(nPt2.X, nPt2.Y, Pnt2.Z)
        End If
        ' Both lines are unbounded, so the reported point can lie beyond Len1 or Len2.
        Dim LineA As New Line3d(Pnt1, P1d2)
        Dim LineB As New Line3d(Pnt2, P2d2)
        Try
            Dim Astr As Point3d()
            Astr = LineA.IntersectWith(LineB)
            If Astr.Length > 0 Then
                IntersectWith_2PointAng = Astr(0)
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        Finally
            LineA = Nothing
            LineB = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Intersects the line from Pnt toward angle Ang with the line through PntA and PntB. Pnt at
    ''' the origin, Ang PI/4, PntA (0,4,0) and PntB (4,4,0) give (4,4,0). A missing intersection
    ''' returns the origin in the same way as IntersectWith_2PointAng.
    ''' </summary>
    Public Shared Function IntersectWith_3PointAng(ByVal Pnt As Point3d, ByVal Ang As Double, ByVal Len As Double, _
                                                    ByVal PntA As Point3d, ByVal PntB As Point3d) As Point3d
        IntersectWith_3PointAng = Nothing
        Dim nPt As Point2d = New Point2d(Pnt.X, Pnt.Y)
        Dim nPt2 As Point2d = PolarPoint(nPt, Ang, Len)
        Dim P1d2 As Point3d = New Point3d(nPt2.X, nPt2.Y, Pnt.Z)
        Dim LineA As New Line3d(PntA, PntB)
        Dim LineB As New Line3d(Pnt, P1d2)
        Try
            Dim Astr As Point3d()
            Astr = LineA.IntersectWith(LineB)
            If Astr.Length > 0 Then
                IntersectWith_3PointAng = Astr(0)
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        Finally
            LineA = Nothing
            LineB = Nothing
        End Try
    End Function

    ''' <summary>
    ''' The two intersections of the circle about Pnt1 (radius R1) and the circle about Pnt2 (radius R2),
    ''' mirror images across the line Pnt1-Pnt2: Inter1 on its left, Inter2 on its right. The caller makes sure the circles meet.
    ''' </summary>
    Public Shared Sub GetTriangleC(ByVal Pnt1 As Point2d, ByVal Pnt2 As Point2d, ByVal R1 As Double, ByVal R2 As Double, ByRef Inter1 As Point2d, ByRef Inter2 As Point2d)
        Dim D As Double = Pnt1.GetDistanceTo(Pnt2), Ang As Double = Pnt1.GetVectorTo(Pnt2).Angle
        ' For Pnt1 (0,0), Pnt2 (4,0), R1 5 and R2 3: D is 4, A is (25-9+16)/8 = 4, H is 3, MidPnt
        ' is (4,0), Inter1 is (4,3) and Inter2 is (4,-3).
        Dim A As Double = (R1 * R1 - R2 * R2 + D * D) / (2 * D)         'Pnt1から弦の中点まで
        ' Max clamps a small negative value from rounding to zero so Sqrt does not return NaN;
        ' tangent circles give H = 0, and both results are then MidPnt.
        Dim MidPnt As Point2d = PolarPoint(Pnt1, Ang, A), H As Double = Sqrt(Max(R1 * R1 - A * A, 0))
        Inter1 = PolarPoint(MidPnt, Ang + PI / 2, H)
        Inter2 = PolarPoint(MidPnt, Ang - PI / 2, H)
    End Sub

End Class
