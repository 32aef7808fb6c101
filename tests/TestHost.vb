Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.IO
Imports AcadStandIn

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Starts the stand-in host for a test: a new drawing, the given input lines, the output captured.</summary>
Public Module TestHost
    ''' <summary>
    ''' Resolved four folders above the test output folder, so it depends on the repository's folder
    ''' layout.
    ''' </summary>
    Public ReadOnly SupportFolder As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "002_valdaria", "Support"))

    ''' <summary>
    ''' Output and input are set before StartHost, so anything written while starting is captured.
    ''' Each input element becomes one line, joined with LF, and is read as one reply.
    ''' </summary>
    Public Function Start(profile As String, ParamArray input As String()) As StringWriter
        Dim output As New StringWriter()
        HostIO.Output = output
        HostIO.Scripted = True
        HostIO.Input = New StringReader(String.Join(vbLf, input))
        Application.StartHost(profile, SupportFolder, Nothing)
        Return output
    End Function

    Public Function Start() As StringWriter
        Return Start("アドメニュー")
    End Function

    ''' <summary>
    ''' Read from the active document on each access, so after a new Start it refers to the new
    ''' drawing.
    ''' </summary>
    Public ReadOnly Property Db As Database
        Get
            Return Application.DocumentManager.MdiActiveDocument.Database
        End Get
    End Property

    ''' <summary>The entities of model space.</summary>
    Public Function ModelEntities() As List(Of Entity)
        ' Opens model space and each entity for read in a private transaction and commits before
        ' returning the list.
        Using tr = Db.TransactionManager.StartTransaction()
            Dim bt = DirectCast(tr.GetObject(Db.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim ms = DirectCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
            Dim r = ms.Cast(Of ObjectId)().Select(Function(id) DirectCast(tr.GetObject(id, OpenMode.ForRead), Entity)).ToList()
            tr.Commit()
            Return r
        End Using
    End Function
End Module
