Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports IxveNia.SolneviaEditorInput
Imports IxveNia.SolneviaEditorInput.SolneviaMessage
Imports IxveNia.SolneviaRuntime.SolneviaDefine

Namespace SolneviaDatabasServicesNonGraphical
''' <summary>
''' SolneviaWallStyleTable class
''' </summary>
''' <remarks>The script class keeps a collection of wall style records.</remarks>
Public Class SolneviaWallStyleTable

    Private Const _CLASS_NAME As String = "SolneviaWallStyleTable"      'Class Name

#Region "ArrayList Object Elements"
    ''' <summary>
    ''' Holds the WallStyle items in the order added; Count reads this list.
    ''' </summary>
    Private _arryList As Collections.ArrayList = Nothing
#End Region

#Region "ERROR VARIABLE"
    Private _count As Integer = 0                           'Count Array element
    Private _errorCode As Integer = 0                       'Private error variable
#End Region


    Sub New()
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'DATE      : 7december2012
        'FUNCTION  : Create new _arryList object
        'RETURN    : 
        '
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'Construc
        _arryList = New Collections.ArrayList
        '
        'init
        '
        _count = 0
        _errorCode = 0
    End Sub

    ReadOnly Property ErrorCode() As Integer
        Get
            ErrorCode = _errorCode
        End Get
    End Property

    ''' <summary>
    ''' Appends the item as given. Duplicates and Nothing are accepted.
    ''' </summary>
    Sub Add(ByVal WallStyleRecord As WallStyle)
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'DATE      : 7december2012
        'FUNCTION  : get each wallstyle record from "SolneviaWallstyleCollection" then add collection
        'RETURN    : 
        '
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'Ver 008
        '
        'Update loop variable
        '
        Dim _i As Integer = 0
        '
        'Add wallstyle record
        '
        _arryList.Add(WallStyleRecord)
    End Sub


    ''' <summary>
    ''' Returns Nothing when the table is empty, so callers must check the result. Otherwise the new
    ''' table lists the same items in the same order.
    ''' </summary>
    Public Function Copy(Optional ByRef Err As Integer = 1) As SolneviaWallStyleTable
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'DATE      : 7december2012
        'FUNCTION  : create new collection and copy public member from current collection
        'RETURN    : new copy collection
        '
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim _out As SolneviaWallStyleTable = Nothing            'Return New collection
        If _arryList.Count > 0 Then
            '
            'Initialize return new collection and variable init
            '
            _out = New SolneviaWallStyleTable
            Dim _err As Integer = 0
            '
            'Copy array list
            '
            For Each n As WallStyle In _arryList
                _out.Add(n)
                If _err <> 0 Then Exit For
            Next
            '
            'When found err, then it set to err
            '
            If _err <> 0 Then
                _errorCode = 1
                '           
                '   DEBUG
                '
                ErrMessage("SolneviaWallStyleTable: Copy.err001")
                '
                '   END DEBUG
                '
            Else
                ' Copying resets this table's own ErrorCode to 0 as well as setting the copy's.
                _errorCode = 0
            End If
            ' The copy also takes over this table's counter and error code.
            _out._count = _count
            _out._errorCode = _errorCode
        End If
        '
        'End 
        '
        Copy = _out
    End Function


    ''' <summary>
    ''' Scripture : get number of collection
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Count() As Integer
        Get
            Count = _arryList.Count
        End Get
    End Property


End Class
End Namespace
