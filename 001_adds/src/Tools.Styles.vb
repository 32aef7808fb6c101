' Helpers for the active drawing's annotation styles: they switch dimensions, leaders,
' multileaders and multileader styles between annotative and non-annotative, set a multileader
' style's scale, and list or look up multileader, text and dimension style names and ids. Each
' function reads the database of the active document at call time. Every function except
' GetDimStyleOid does its work in one transaction of its own, commits it, and on an AutoCAD
' runtime exception aborts it and returns False, Nothing or a null ObjectId; other exception types
' are not caught. Option Compare Text makes every = comparison of style names below
' case-insensitive, so "standard" matches a style named "Standard". No state is shared between the
' functions, and none depends on another having run first.
Option Compare Text

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports IxveNia.SolneviaEditorInput

Imports adsApp = Autodesk.AutoCAD.ApplicationServices.Application

Partial Public Class Tools

    ''' <summary>
    ''' Finds dimensions and leaders in the drawing through a type filter and sets the annotative
    ''' state on those whose style name, up to the first "$", equals DimStyleName. It returns True
    ''' when the selection yielded an array, even if no entity matched the style. It returns False
    ''' when the selection yielded Nothing or an AutoCAD exception occurred.
    ''' </summary>
    Public Shared Function setDimAnno(ByVal DimStyleName As String, ByVal Annotation As Boolean) As Boolean
        Dim acCurDb As Database = adsApp.DocumentManager.MdiActiveDocument.Database
        Dim acTransactionManager As Autodesk.AutoCAD.DatabaseServices.TransactionManager = acCurDb.TransactionManager

        Using acTrans As Transaction = acTransactionManager.StartTransaction()
            Dim Success As Boolean = False

            Try
                Dim Id As ObjectId

                Dim resultArray As ObjectId()

                Dim acDims As Dimension
                Dim acArc As ArcDimension
                Dim acMLeader As Leader
                Dim DB As DBObject
                Dim DimStyleParts As String()
                Dim ArcStyleParts As String()
                Dim MLeaderStyleParts As String()
                Dim resbuff As TypedValue()
                ' Six filter entries: the "<or" and "or>" operator codes bracket four entity type
                ' names, so an entity passes if its type is any one of them.
                resbuff = New TypedValue(5) {}
                resbuff(0) = New TypedValue(CInt(DxfCode.Operator), "<or")
                resbuff(1) = New TypedValue(CInt(DxfCode.Start), "DIMENSION")
                resbuff(2) = New TypedValue(CInt(DxfCode.Start), "LARGE_RADIAL_DIMENSION")
                resbuff(3) = New TypedValue(CInt(DxfCode.Start), "ARC_DIMENSION")
                resbuff(4) = New TypedValue(CInt(DxfCode.Start), "Leader")
                resbuff(5) = New TypedValue(CInt(DxfCode.Operator), "or>")

                ' The filtered ids come from the selection helper. A Nothing result skips the loop
                ' and leaves Success False, though the transaction is still committed with no
                ' changes.
                resultArray = tools.SelectAll(resbuff)
                If resultArray IsNot Nothing Then
                    For Each Id In resultArray
                        ' The third argument also opens erased objects. Every selected object is
                        ' opened for write, including those whose style does not match.
                        DB = acTrans.GetObject(Id, OpenMode.ForWrite, True)
                        If TypeOf DB Is Dimension Then
                            acDims = DirectCast(DB, Dimension)
                            Dim SDimStyleName As String = acDims.DimensionStyleName
                            ' Child styles carry a "$" suffix, so element 0 of the split makes
                            ' "ISO-25$2" compare as "ISO-25". A name without "$" yields a
                            ' one-element array holding the whole name, so index 0 always exists.
                            DimStyleParts = SDimStyleName.Split("$"c)
                            ' Under Option Compare Text this test ignores case, so the
                            ' DimStyleName argument need not match the stored name's case.
                            If DimStyleParts(0) = DimStyleName Then
                                If Annotation Then
                                    acDims.Annotative = AnnotativeStates.True
                                Else
                                    acDims.Annotative = AnnotativeStates.False
                                End If
                            End If
                        ElseIf TypeOf DB Is ArcDimension Then
                            acArc = DirectCast(DB, ArcDimension)
                            Dim SDimStyleName As String = acArc.DimensionStyleName
                            ArcStyleParts = SDimStyleName.Split("$"c)
                            If ArcStyleParts(0) = DimStyleName Then
                                If Annotation Then
                                    acArc.Annotative = AnnotativeStates.True
                                Else
                                    acArc.Annotative = AnnotativeStates.False
                                End If
                            End If
                        ElseIf TypeOf DB Is Leader Then
                            ' Leaders carry a dimension style name too, so they go through the
                            ' same prefix match as dimensions.
                            acMLeader = DirectCast(DB, Leader)
                            Dim SDimStyleName As String = acMLeader.DimensionStyleName
                            MLeaderStyleParts = SDimStyleName.Split("$"c)
                            If MLeaderStyleParts(0) = DimStyleName Then
                                If Annotation Then
                                    acMLeader.Annotative = AnnotativeStates.True
                                Else
                                    acMLeader.Annotative = AnnotativeStates.False
                                End If
                            End If
                        End If
                    Next
                    Success = True
                End If
                ' The commit runs whether or not anything was selected, so changes made in the
                ' loop are saved even though the result may be False only when nothing was
                ' selected.
                acTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                acTrans.Abort()
                Success = False
            End Try
            ' Returning inside Using still disposes the transaction after its Commit or Abort.
            Return Success
        End Using
    End Function

    ''' <summary>
    ''' Reports whether the named multileader style is annotative. Only AnnotativeStates.True gives
    ''' True, so False or NotApplicable both give False, as does an AutoCAD exception while the
    ''' style is looked up or opened.
    ''' </summary>
    Public Shared Function getMLeaderStyleAnno(ByVal MLeaderStyleName As String) As Boolean
        Dim acCurDb As Database = adsApp.DocumentManager.MdiActiveDocument.Database
        Dim acTransactionManager As Autodesk.AutoCAD.DatabaseServices.TransactionManager = acCurDb.TransactionManager

        Using acTrans As Transaction = acTransactionManager.StartTransaction()
            Dim Success As Boolean = False
            Try
                Dim acMLeaderDimstyle As MLeaderStyle

                Dim MLStyleId As ObjectId = New ObjectId()
                ' The style id comes from a ComTools helper that is disposed right after the
                ' lookup. The id is then opened in this method's own transaction.
                Using acComTools As New adds.ComTools
                    MLStyleId = acComTools.GetMLeaderStyleoId(MLeaderStyleName)
                End Using
                acMLeaderDimstyle = acTrans.GetObject(MLStyleId, OpenMode.ForWrite)

                If acMLeaderDimstyle.Annotative = AnnotativeStates.True Then
                    Success = True
                Else
                    Success = False
                End If
                acTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                acTrans.Abort()
                Success = False
            End Try
            Return Success
        End Using
    End Function
    ''' <summary>
    ''' Sets the named multileader style's annotative state from Annotation and returns True once
    ''' the change is committed. Multileaders already in the drawing are not changed here;
    ''' setMLeaderAnno does that.
    ''' </summary>
    Public Shared Function SetMLeaderStyleAnno(ByVal MLeaderStyleName As String, ByVal Annotation As Boolean) As Boolean
        Dim acCurDb As Database = adsApp.DocumentManager.MdiActiveDocument.Database
        Dim acTransactionManager As Autodesk.AutoCAD.DatabaseServices.TransactionManager = acCurDb.TransactionManager

        Using acTrans As Transaction = acTransactionManager.StartTransaction()
            Dim Success As Boolean = False
            Try
                Dim acMLeaderDimstyle As MLeaderStyle

                Dim MLStyleId As ObjectId = New ObjectId()
                Using acComTools As New adds.ComTools
                    MLStyleId = acComTools.GetMLeaderStyleoId(MLeaderStyleName)
                End Using
                acMLeaderDimstyle = acTrans.GetObject(MLStyleId, OpenMode.ForWrite)

                If Annotation Then
                    acMLeaderDimstyle.Annotative = AnnotativeStates.True
                Else
                    acMLeaderDimstyle.Annotative = AnnotativeStates.False
                End If

                Success = True
                acTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                acTrans.Abort()
                Success = False
            End Try
            Return Success
        End Using
    End Function

    ''' <summary>
    ''' Applies one annotative state to every style in the multileader style dictionary, whatever
    ''' its name. All styles share one transaction, so an exception on any style aborts the changes
    ''' to all of them.
    ''' </summary>
    Public Shared Function setMLeaderStylesAnno(ByVal Annotation As Boolean) As Boolean
        Dim acCurDb As Database = adsApp.DocumentManager.MdiActiveDocument.Database
        Dim acTransactionManager As Autodesk.AutoCAD.DatabaseServices.TransactionManager = acCurDb.TransactionManager

        Using acTrans As Transaction = acTransactionManager.StartTransaction()
            Dim Success As Boolean = False

            Try
                ' The dictionary maps style names to ids. Each entry's Value is the id of a
                ' MLeaderStyle that is opened for write below.
                Dim acMLDimstyleDict As DBDictionary = acTrans.GetObject(acCurDb.MLeaderStyleDictionaryId, OpenMode.ForWrite, True)
                Dim acMLeaderDimstyle As DictionaryEntry
                For Each acMLeaderDimstyle In acMLDimstyleDict
                    Dim acMLeaderDimstyleId As ObjectId = acMLeaderDimstyle.Value
                    Dim acMLeaderDimstyleObj As MLeaderStyle = acTrans.GetObject(acMLeaderDimstyleId, OpenMode.ForWrite)
                    If Annotation Then
                        acMLeaderDimstyleObj.Annotative = AnnotativeStates.True
                    Else
                        acMLeaderDimstyleObj.Annotative = AnnotativeStates.False
                    End If
                Next

                Success = True
                acTrans.Commit()

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                acTrans.Abort()
                Success = False
            End Try
            Return Success
        End Using
    End Function
    ''' <summary>
    ''' Switches every multileader in the drawing to the given annotative state while keeping its
    ''' arrow size, text height, landing gap and dogleg length.
    ''' </summary>
    Public Shared Function setMLeaderAnno(ByVal Annotation As Boolean) As Boolean
        Dim acCurDb As Database = adsApp.DocumentManager.MdiActiveDocument.Database
        Dim acTransactionManager As Autodesk.AutoCAD.DatabaseServices.TransactionManager = acCurDb.TransactionManager

        Using acTrans As Transaction = acTransactionManager.StartTransaction()
            Dim Success As Boolean = False

            Try
                Dim resultArray As ObjectId()
                Dim acMleader As MLeader
                Dim acMLeaderID As ObjectId
                Dim arrowSize As Double
                Dim landingGap As Double
                Dim doglegLen As Double
                Dim txtSize As Double
                Dim resbuff As TypedValue()
                ' Three entries: a single type name between the operator brackets, so the filter
                ' passes MULTILEADER entities only.
                resbuff = New TypedValue(2) {}
                resbuff(0) = New TypedValue(CInt(DxfCode.Operator), "<or")
                resbuff(1) = New TypedValue(CInt(DxfCode.Start), "MULTILEADER")
                resbuff(2) = New TypedValue(CInt(DxfCode.Operator), "or>")

                resultArray = tools.SelectAll(resbuff)
                If resultArray IsNot Nothing Then
                    For Each acMLeaderID In resultArray
                        ' The filter makes each id a multileader, which is what allows the opened
                        ' object to be assigned to an MLeader variable.
                        acMleader = acTrans.GetObject(acMLeaderID, OpenMode.ForWrite, True)
                        ' The four sizes are read before the annotative switch and written back
                        ' after it, so the leader ends with the values it had. For example, a text
                        ' height of 2.5 read here is set to 2.5 again below.
                        arrowSize = acMleader.ArrowSize
                        txtSize = acMleader.TextHeight
                        landingGap = acMleader.LandingGap
                        doglegLen = acMleader.DoglegLength
                        If Annotation Then
                            acMleader.Annotative = AnnotativeStates.True
                        Else
                            acMleader.Annotative = AnnotativeStates.False
                        End If
                        acMleader.ArrowSize = arrowSize
                        acMleader.TextHeight = txtSize
                        acMleader.LandingGap = landingGap
                        acMleader.DoglegLength = doglegLen
                    Next
                    ' As in setDimAnno, True only means the selection returned an array. A drawing
                    ' with no multileaders gives False.
                    Success = True
                End If
                acTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                acTrans.Abort()
                Success = False
            End Try
            Return Success
        End Using
    End Function
    ''' <summary>
    ''' Collects the names of all multileader styles. The caller's list is replaced by a new one
    ''' only when at least one name was found; otherwise it keeps whatever it held and False is
    ''' returned.
    ''' </summary>
    Public Shared Function getMLeaderStyleNames(ByRef MLeaderStyleNames As System.Collections.ArrayList) As Boolean
        Dim acCurDb As Database = adsApp.DocumentManager.MdiActiveDocument.Database
        Dim acTransactionManager As Autodesk.AutoCAD.DatabaseServices.TransactionManager = acCurDb.TransactionManager

        Using acTrans As Transaction = acTransactionManager.StartTransaction()
            Dim Success As Boolean = False

            Try
                Dim tempArrayList As New ArrayList
                Dim acMLDimstyleDict As DBDictionary = acTrans.GetObject(acCurDb.MLeaderStyleDictionaryId, OpenMode.ForRead, True)
                Dim acMLeaderDimstyle As DictionaryEntry
                For Each acMLeaderDimstyle In acMLDimstyleDict
                    Dim acMLeaderDimstyleId As ObjectId = acMLeaderDimstyle.Value
                    Dim acMLeaderDimstyleObj As MLeaderStyle = acTrans.GetObject(acMLeaderDimstyleId, OpenMode.ForRead)
                    tempArrayList.Add(acMLeaderDimstyleObj.Name)
                Next
                If tempArrayList.Count > 0 Then
                    MLeaderStyleNames = tempArrayList
                    Success = True
                End If
                acTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                acTrans.Abort()
            End Try
            Return Success
        End Using
    End Function

    ''' <summary>
    ''' Sets the Scale of the named multileader style, for example to 50.0. dblScale is not
    ''' range-checked here, so a value the property rejects with an AutoCAD exception ends in False.
    ''' </summary>
    Public Shared Function SetMLeaderStyleScale(ByVal MLeaderStyleName As String, ByVal dblScale As Double) As Boolean
        Dim acCurDb As Database = adsApp.DocumentManager.MdiActiveDocument.Database
        Dim acTransactionManager As Autodesk.AutoCAD.DatabaseServices.TransactionManager = acCurDb.TransactionManager

        Using acTrans As Transaction = acTransactionManager.StartTransaction()
            Dim Success As Boolean = False

            Try
                Dim acMLeaderDimstyle As MLeaderStyle

                Dim MLStyleId As ObjectId = New ObjectId()
                Using acComTools As New adds.ComTools
                    MLStyleId = acComTools.GetMLeaderStyleoId(MLeaderStyleName)
                End Using
                acMLeaderDimstyle = acTrans.GetObject(MLStyleId, OpenMode.ForWrite)
                acMLeaderDimstyle.Scale = dblScale

                Success = True
                acTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                acTrans.Abort()
                Success = False
            End Try
            Return Success
        End Using
    End Function
    ''' <summary>
    ''' Scans the multileader style dictionary for the first style whose name matches without regard
    ''' to case and stops there. Returns Nothing when no style matches or an AutoCAD exception
    ''' occurs.
    ''' </summary>
    Public Shared Function getMLeaderStyle2(ByVal MLeaderStyleName As String) As MLeaderStyle
        Dim acCurDb As Database = adsApp.DocumentManager.MdiActiveDocument.Database
        Dim acTransactionManager As Autodesk.AutoCAD.DatabaseServices.TransactionManager = acCurDb.TransactionManager

        Using acTrans As Transaction = acTransactionManager.StartTransaction()
            Dim result As MLeaderStyle = Nothing
            Try
                Dim acMLDimstyleDict As DBDictionary = acTrans.GetObject(acCurDb.MLeaderStyleDictionaryId, OpenMode.ForRead, True)
                Dim acMLeaderDimstyle As DictionaryEntry
                For Each acMLeaderDimstyle In acMLDimstyleDict
                    Dim acMLeaderDimstyleId As ObjectId = acMLeaderDimstyle.Value
                    Dim acMLeaderDimstyleObj As MLeaderStyle = acTrans.GetObject(acMLeaderDimstyleId, OpenMode.ForRead)
                    If MLeaderStyleName = acMLeaderDimstyleObj.Name Then
                        ' A copy is returned: the style itself closes with this transaction.
                        result = acMLeaderDimstyleObj.Clone()
                        Exit For
                    End If
                Next
                acTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                acTrans.Abort()
            End Try
            Return result
        End Using
    End Function
    ''' <summary>
    ''' Uses the same case-insensitive scan as getMLeaderStyle2 but returns the id of the first
    ''' match instead of the style.
    ''' </summary>
    Public Shared Function getMLeaderStyle(ByVal MLeaderStyleName As String) As ObjectId
        Dim acCurDb As Database = adsApp.DocumentManager.MdiActiveDocument.Database
        Dim acTransactionManager As Autodesk.AutoCAD.DatabaseServices.TransactionManager = acCurDb.TransactionManager

        Using acTrans As Transaction = acTransactionManager.StartTransaction()
            ' New ObjectId is the null id. It is what comes back when nothing matches or an
            ' exception occurs, so callers can test the result with IsNull.
            Dim result As New ObjectId
            Try
                Dim acMLDimstyleDict As DBDictionary = acTrans.GetObject(acCurDb.MLeaderStyleDictionaryId, OpenMode.ForRead, True)
                Dim acMLeaderDimstyle As DictionaryEntry
                For Each acMLeaderDimstyle In acMLDimstyleDict
                    Dim acMLeaderDimstyleId As ObjectId = acMLeaderDimstyle.Value
                    Dim acMLeaderDimstyleObj As MLeaderStyle = acTrans.GetObject(acMLeaderDimstyleId, OpenMode.ForRead)
                    If MLeaderStyleName = acMLeaderDimstyleObj.Name Then
                        result = acMLeaderDimstyleId
                        Exit For
                    End If
                Next
                acTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                acTrans.Abort()
            End Try
            Return result
        End Using
    End Function

    '****************************************************************************************************************
    'getTextStyleNames
    'This procedure fills an arraylist with all available Text Style Names in a document.
    '   Inputs:  arraylist of empty containing strings
    '            passed by reference
    '   Outputs: True or False
    '****************************************************************************************************************
    Public Shared Function getTextStyleNames(ByRef TextStyleNames As System.Collections.ArrayList) As Boolean
        Dim acCurDb As Database = adsApp.DocumentManager.MdiActiveDocument.Database
        Dim acTransactionManager As Autodesk.AutoCAD.DatabaseServices.TransactionManager = acCurDb.TransactionManager

        Using acTrans As Transaction = acTransactionManager.StartTransaction()
            Dim Success As Boolean = False

            Try
                Dim tempArrayList As New ArrayList
                Dim acTT As ObjectId
                ' Enumerating the table yields record ids. Each record is opened read-only just to
                ' take its Name.
                Dim acTextstyleTable As TextStyleTable = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
                For Each acTT In acTextstyleTable
                    Dim acTextstyleTableRecord As TextStyleTableRecord
                    acTextstyleTableRecord = acTrans.GetObject(acTT, OpenMode.ForRead)
                    tempArrayList.Add(acTextstyleTableRecord.Name)
                Next
                ' The ByRef list is replaced only when the table yielded names; otherwise it is
                ' left as passed in.
                If tempArrayList.Count > 0 Then
                    TextStyleNames = tempArrayList
                    Success = True
                End If
                acTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                acTrans.Abort()
                Success = False
            End Try
            Return Success
        End Using
    End Function
    '****************************************************************************************************************
    'getDimStyleNames
    'This procedure fills an arraylist with all Dimension Style Names in a document (child styles "name$n" included).
    '   Outputs: True or False
    '****************************************************************************************************************
    Public Shared Function getDimStyleNames(ByRef DimStyleNames As System.Collections.ArrayList) As Boolean
        ' Unlike the other list functions, this one returns False directly from the Catch.
        ' Otherwise it returns True exactly when at least one name was collected.
        Dim acCurDb As Database = adsApp.DocumentManager.MdiActiveDocument.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim tempArrayList As New ArrayList
            Try
                Dim acDimStyleTable As DimStyleTable = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)
                For Each acDS As ObjectId In acDimStyleTable
                    tempArrayList.Add(CType(acTrans.GetObject(acDS, OpenMode.ForRead), DimStyleTableRecord).Name)
                Next
                ' With an empty table the caller's list is left unchanged.
                If tempArrayList.Count > 0 Then DimStyleNames = tempArrayList
                acTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                acTrans.Abort()
                Return False
            End Try
            Return tempArrayList.Count > 0
        End Using
    End Function
    ''' <summary>
    ''' 現在の寸法スタイルのID (DIMSTYLE)
    ''' </summary>
    Public Shared Function GetDimStyleOid() As ObjectId
        ' No transaction is needed, because only the id stored on the database is returned and no
        ' style record is opened.
        Return adsApp.DocumentManager.MdiActiveDocument.Database.Dimstyle
    End Function
    ''' <summary>
    ''' Looks up a text style id by name through the table's Has and Item. The result is returned by
    ''' assigning to the function name, not with Return.
    ''' </summary>
    Public Shared Function GetTextStyle(ByVal TxtStyle As String) As ObjectId
        Dim acCurDb As Database = adsApp.DocumentManager.MdiActiveDocument.Database
        Dim acTransactionManager As Autodesk.AutoCAD.DatabaseServices.TransactionManager = acCurDb.TransactionManager

        Using acTrans As Transaction = acTransactionManager.StartTransaction()
            Dim result As New ObjectId

            Try
                Dim acTextstyleTable As TextStyleTable = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
                If acTextstyleTable.Has(TxtStyle) = True Then
                    result = acTextstyleTable.Item(TxtStyle)
                    ' When Has is False this assignment is skipped, and the function returns the
                    ' default ObjectId, which is the null id.
                    GetTextStyle = result
                End If
                acTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                acTrans.Abort()
                ' On an AutoCAD exception the null id is returned and the exception is passed to
                ' SolneviaMessage.ErrMessage. This is the only function here that hands the error
                ' to a message routine instead of returning quietly.
                GetTextStyle = New ObjectId
                Call SolneviaMessage.ErrMessage(ex, "")
            End Try
        End Using
    End Function
End Class
