Option Explicit On
Imports System
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime

Imports IxveNia.SolneviaEditorInput

''' <summary>
''' Wraps each read and write in its own transaction or COM helper, so every call stands alone;
''' failures are reported through AeckMessage and come back as False.
''' </summary>
Public Class Xdata

    ''' <summary>
    ''' Function for writing X-Data
    ''' </summary>
    ''' <param name="_ObjectId">Object reference soon x drawing editor entry</param>
    ''' <param name="AppName">X-data name</param>
    ''' <param name="vntData">There aren't strings in XData. Date HAVE to be exported and imported in arrays if they are type string(".Net Srings not accepted").</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SetXData(ByVal _ObjectId As ObjectId, ByVal AppName As String, ByVal vntData As Object) As Boolean
        ' Only AutoCAD runtime exceptions are caught and turned into False; other exception types
        ' reach the caller.
        Dim blnret As Boolean = False
        Using objTools As New ComTools
            Try
                blnret = objTools.SetXdata(_ObjectId, AppName, vntData)
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(ex, "")
            End Try
        End Using
        Return blnret
    End Function

    Public Shared Function SetXData(ByVal _ObjectId As ObjectId, ByRef xDataType As Object, ByRef xDataValue As Object) As Boolean
        Dim blnret As Boolean = False
        Using objTools As New ComTools
            Try
                blnret = objTools.SetXdata(_ObjectId, xDataType, xDataValue)
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(ex, "")
            End Try
        End Using
        Return blnret
    End Function

    Public Shared Function GetXdata(_ObjectId As ObjectId, AppName As String, ByRef strData() As String) As Boolean
        Dim blnret As Boolean = False
        Using objTools As New ComTools
            Try
                strData = objTools.GetXdata(_ObjectId, AppName)
                ' True only when ComTools returns an array, which then becomes strData; otherwise
                ' strData holds whatever the call left in it.
                If Not IsNothing(strData) Then blnret = True
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(ex, "")
            End Try
        End Using
        Return blnret
    End Function
    Public Shared Function GetXdata(_ObjectId As ObjectId, AppName As String, ByRef xDataType As Object, ByRef xDataValue As Object) As Boolean
        Dim blnret As Boolean = False
        Using objTools As New ComTools
            Try
                blnret = objTools.GetXdata(_ObjectId, AppName, xDataType, xDataValue)
                If Not (IsNothing(xDataValue)) Then blnret = True
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(ex, "")
            End Try
        End Using
        Return blnret
    End Function

    Public Shared Function SetXData_NET(ByRef _ObjectId As ObjectId, AppName As String, ByRef strData() As String) As Boolean
        ' Always works on the active document's database, whatever drawing the caller has in mind.
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim ed As Editor
        Dim myT As Transaction = db.TransactionManager.StartTransaction()
        ed = Application.DocumentManager.MdiActiveDocument.Editor
        Dim blnret As Boolean = False
        Try
            Dim ent As Entity = myT.GetObject(_ObjectId, OpenMode.ForWrite)
            Dim rAppTab As RegAppTable = myT.GetObject(db.RegAppTableId, OpenMode.ForWrite)
            ' Now we can add the AppName if required.
            Dim rAppRec As New RegAppTableRecord
            rAppRec.Name = AppName
            ' The RegApp table doesn't use a string as the key, but the
            ' record name itself
            If Not rAppTab.Has(AppName) Then
                ' If we need to add the record, we need to opening the
                ' table for write.
                rAppTab.Add(rAppRec)
                ' Let the Transaction manager know about this new object.
                myT.AddNewlyCreatedDBObject(rAppRec, True)
            End If
            ' Now to add a simple string - the first value should always be an
            ' App name and code 1001
            Dim xDataStart(0) As TypedValue
            ' Everything after this 1001 entry belongs to AppName, and assigning the buffer
            ' replaces what the entity held under that name.
            xDataStart(0) = New TypedValue(1001, AppName)
            ' Then we add our text
            Dim xD As New ResultBuffer(xDataStart)
            ' An empty array gives UBound -1, so only the app name entry is written.
            For i As Integer = 0 To UBound(strData)
                xD.Add(New TypedValue(1, strData(i)))
            Next
            ' And add the XData to the Entity
            ent.XData = xD
            myT.Commit()
            blnret = True
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' Aborting also undoes a RegApp record added above, so a failed write leaves no new
            ' name behind.
            myT.Abort()
            SolneviaMessage.ErrMessage(ex, "")
        Finally
            myT.Dispose()
        End Try
        Return blnret
    End Function

    Public Shared Function GetXdata_NET(_ObjectId As ObjectId, AppName As String, ByRef strData() As String) As Boolean
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim ed As Editor
        Dim myT As Transaction = db.TransactionManager.StartTransaction()
        ed = Application.DocumentManager.MdiActiveDocument.Editor
        Dim blnret As Boolean = False
        Try
            ' Use this for resizing of the array(it uses arraylist)
            Dim _ary As New ArrayList
            Dim ent As Entity = myT.GetObject(_ObjectId, OpenMode.ForRead)
            Dim xD As ResultBuffer = ent.XData
            ' With no XData the result is False and strData is left as it was.
            If Not IsNothing(xD) Then
                ' If we have data, then loop through it
                Dim tVs As TypedValue
                ' Output alternates type code and value, both as text. Example: app "APP" with one
                ' string "abc" gives {"1001", "APP", "1", "abc"}.
                For Each tV As TypedValue In xD
                    tVs = CType(tV, TypedValue)
                    ' For the string we are handling, we have already used an
                    ' application name and a string. This meant that
                    ' application name is a string, at index 0, and XData
                    ' is a string, at index 1.
                    _ary.Add(tVs.TypeCode.ToString)
                    _ary.Add(tVs.Value.ToString)
                Next
                ' We can easily covert them from an ArrayList to
                ' a string array
                strData = CType(_ary.ToArray(GetType(String)), String())
                blnret = True
            End If
            ' Committing a read-only transaction ends it without rolling anything back.
            myT.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            myT.Abort()
            SolneviaMessage.ErrMessage(ex, "")
        Finally
            myT.Dispose()
        End Try
        Return blnret
    End Function

#Region "Xrecord"

    ''' <summary>
    ''' Set X record of Entity
    ''' </summary>
    ''' <param name="_ObjectId"></param>
    ''' <param name="AppName"></param>
    ''' <param name="strData"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SetXrecord(ByRef _ObjectId As ObjectId, AppName As String, ByRef strData() As String) As Boolean
        Dim DB As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim MyT As Transaction = DB.TransactionManager.StartTransaction
        Dim recxd As Xrecord = New Xrecord
        Dim blnret = False
        Try

            ' Opened for write because creating the extension dictionary changes the entity.
            Dim ent As Entity = MyT.GetObject(_ObjectId, OpenMode.ForWrite)
            Dim rb As New ResultBuffer
            For i As Integer = 0 To UBound(strData)
                rb.Add(New TypedValue(1, strData(i)))
            Next
            ' Add the ResultBuffer data to the Xrecord (xr)
            recxd.Data = rb
            ' If the entity doesn't have an ExtensionDictionary yet,
            ' make it.
            If ent.ExtensionDictionary.IsNull Then
                ent.CreateExtensionDictionary()
            End If
            ' Open the Entity's ExtensionDictionary 
            Dim extensionDict As DBDictionary = MyT.GetObject(ent.ExtensionDictionary, OpenMode.ForWrite, False)
            ' Add the xr to the dictionary and the Transaction 
            extensionDict.SetAt(AppName, recxd)
            ' SetAt replaces any record already stored under AppName, so a second call overwrites
            ' instead of adding.
            MyT.AddNewlyCreatedDBObject(recxd, True)
            MyT.Commit()
            blnret = True
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MyT.Abort()
            SolneviaMessage.ErrMessage(ex, "")
        Finally
            recxd.Dispose()
            MyT.Dispose()
        End Try
        Return blnret
    End Function

    ''' <summary>
    ''' Function for reading the record in object
    ''' </summary>
    ''' <param name="_ObjectId">Object reference soon x drawing editor entry</param>
    ''' <param name="AppName">Record name</param>
    ''' <param name="strData">Output data representing object features, any datas ''' have to be exported in arrays both if they are type string(".Net Srings not accepted")</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetXrecord(_ObjectId As ObjectId, AppName As String, ByRef strData() As String) As Boolean
        Dim DB As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim MyT As Transaction = DB.TransactionManager.StartTransaction
        Dim blnret As Boolean = False
        Try
            ' Open the XRecord
            Dim recxd As Xrecord = Nothing
            Dim ent As Entity = MyT.GetObject(_ObjectId, OpenMode.ForRead)
            Dim SWReadExtDict As Boolean = True
            ' Any failure here, such as GetAt not finding AppName, only makes the function return
            ' False with strData unchanged.
            Try
                ' Open the Entity's ExtensionDictionary
                If Not ent.ExtensionDictionary.IsNull Then
                    Dim extensionDict As DBDictionary = MyT.GetObject(ent.ExtensionDictionary, OpenMode.ForRead, False)
                    ' Gets the XRecord from the Entity's ExtensionDictionary 
                    recxd = MyT.GetObject(extensionDict.GetAt(AppName), OpenMode.ForRead, False)
                    extensionDict.Dispose()
                    SWReadExtDict = True
                Else
                    SWReadExtDict = False
                End If
            Catch
                ' if AppName is missing, no exception  is already thrown
                SWReadExtDict = False
            End Try
            If SWReadExtDict Then
                ' Get the data from XrecordXr.Data.
                Dim _ary As New ArrayList
                Dim tVs As TypedValue
                ' After Data Retrieval
                For Each tV As TypedValue In recxd.Data
                    tVs = CType(tV, TypedValue)
                    ' Using previous example, string is at 1.
                    _ary.Add(tVs.Value.ToString)
                Next
                ' Unlike GetXdata_NET, type codes are dropped and only the values are kept: a
                ' record written from {"a", "b"} reads back as {"a", "b"}.
                strData = CType(_ary.ToArray(GetType(String)), String())
                blnret = True
            End If
            MyT.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MyT.Abort()
            SolneviaMessage.ErrMessage(ex, "")
        Finally
            MyT.Dispose()
        End Try
        Return blnret
    End Function


#End Region

End Class
