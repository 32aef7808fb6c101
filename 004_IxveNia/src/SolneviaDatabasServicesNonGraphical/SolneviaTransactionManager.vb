' Finds the ObjectId of the viewport the user is working in and reports which kind it is through
' ByRef codes: ViewType 0 means none or failure, 1 a tiled model-space viewport and 2 a floating
' viewport on a layout. The check on Database.TileMode picks one of two paths. Both paths read
' inside one transaction that is committed at the end, and any exception is caught and turned into
' Err = 1 with a debug message. Callers should read Err before using the returned id.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports IxveNia.SolneviaEditorInput
Imports IxveNia.SolneviaEditorInput.SolneviaMessage

Namespace SolneviaDatabasServicesNonGraphical
''' <summary>
''' SolneviaTransactionManager class
''' </summary>
''' <remarks>The script class gives helper functions around AutoCAD transactions.</remarks>
Public Class SolneviaTransactionManager

    '-----------------------------------------------------------------------------
    '   CLASS NAME
    '-----------------------------------------------------------------------------
    Private Const _CLASS_NAME As String = "SolneviaTransactionManager"      'Class Name

    '-----------------------------------------------------------------------------
    '   CUSTOMIZE FUNCTION
    '-----------------------------------------------------------------------------
    ''' <summary>
    ''' Gets the Id of the current viewport
    ''' </summary>
    ''' <returns>ObjectId</returns>
    Shared Function GetCurrentViewportId(ByRef ViewType As Integer, Optional ByRef Err As Integer = 1) As ObjectId
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '   DATE        : 2dec2011
        '   FUNCTION    : Get ObjectId current viewporttable
        '   RETURN      : Object ID
        '
        '   UPDATE  :
        ViewType = 0        'Default
        Dim baseDb As Database = HostApplicationServices.WorkingDatabase()
        Dim docEd As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim baseVp As ObjectId = ObjectId.Null
        ' The Using block disposes the transaction on every path, and the Commit below runs
        ' whether or not a branch failed.
        Dim tr As Transaction = baseDb.TransactionManager.StartTransaction()
        Using (tr)
            ' TileMode is False while a layout tab is active, so the editor's current viewport is
            ' a Viewport entity rather than a viewport table record.
            If Not baseDb.TileMode Then
                '
                'Get current viewport active document (model or paperspace)
                '
                baseVp = docEd.CurrentViewportObjectId
                '
                'Ver 22.4.3 Rule : I decide get data from All document (DwgApp) except Model space
                'so we get viewporttable of each paperspace
                '
                Dim baseVprv As Viewport = Nothing
                Try
                    baseVprv = tr.GetObject(baseVp, OpenMode.ForRead, False)
                    ' Viewport number 1 is the layout's own paper-space viewport. That means no
                    ' floating viewport is active, so it counts as an error even though the id has
                    ' been found.
                    If baseVprv.Number = 1 Then
                        ViewType = 0
                        '           
                        '   DEBUG
                        '
                        ErrMessage("SolneviaTransactionManager: GetCurrentViewportId.err001")
                        '
                        '   END DEBUG
                        '
                        Err = 1
                    Else
                        ViewType = 2        'Dwg paperspace
                        Err = 0
                    End If
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    ' When a step in this Try throws, baseVp still holds the editor's id, so that
                    ' id is returned alongside Err = 1.
                    ViewType = 0
                    '           
                    '   DEBUG
                    '
                    ErrMessage(ex, "SolneviaTransactionManager: GetCurrentViewportId.err002")
                    '
                    '   END DEBUG
                    '
                    Err = 1
                Catch exception As System.Exception
                    ViewType = 0
                    '           
                    '   DEBUG
                    '
                    ErrMessage("SolneviaTransactionManager: GetCurrentViewportId.err003")
                    '
                    '   END DEBUG
                    '
                    Err = 1
                End Try
            Else
                '
                'Get current viewport active document Model space tab
                '
                Try
                    ' Writes the editor's current tiled viewport settings into the viewport table
                    ' records, so the comparison below reads current data.
                    docEd.UpdateTiledViewportsInDatabase()
                    Dim baseVt As ViewportTable = tr.GetObject(baseDb.ViewportTableId(), OpenMode.ForWrite)
                    Dim blnFound As Boolean = False
                    ' Scans every record instead of opening CurrentViewportTableRecordId directly,
                    ' and keeps the record whose id matches it.
                    For Each vId As ObjectId In baseVt
                        Dim vrect As ViewportTableRecord = tr.GetObject(vId, OpenMode.ForRead)
                        If baseDb.CurrentViewportTableRecordId() = vrect.ObjectId Then
                            baseVp = vrect.ObjectId
                            blnFound = True
                        End If
                    Next
                    If blnFound Then
                        ViewType = 1
                        Err = 0
                    Else
                        ' When no record matches, baseVp stays ObjectId.Null.
                        ViewType = 0
                        '           
                        '   DEBUG
                        '
                        ErrMessage("SolneviaTransactionManager: GetCurrentViewportId.err004")
                        '
                        '   END DEBUG
                        '
                        Err = 1
                    End If
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    ViewType = 0
                    '           
                    '   DEBUG
                    '
                    ErrMessage(ex, "SolneviaTransactionManager: GetCurrentViewportId.err005")
                    '
                    '   END DEBUG
                    '
                    Err = 1
                Catch exception As System.Exception
                    ViewType = 0
                    '           
                    '   DEBUG
                    '
                    ErrMessage("SolneviaTransactionManager: GetCurrentViewportId.err006")
                    '
                    '   END DEBUG
                    '
                    Err = 1
                End Try
            End If
            ' Committed even after a caught error, since the only change made is the viewport
            ' table update above.
            tr.Commit()
        End Using
        ' The id can be non-null while Err is 1 (paper-space viewport or failed open on a layout),
        ' so Err, not the id, tells success.
        GetCurrentViewportId = baseVp
    End Function


End Class
End Namespace
