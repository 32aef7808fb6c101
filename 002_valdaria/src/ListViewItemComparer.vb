''' <summary>
''' Orders ListViewItems by the text of one sub-item column, compared as a string, an integer or a
''' date. The comparison kind comes from ColumnModes when that array reaches the current column,
''' otherwise from Mode, and Order then keeps, reverses or cancels the result. Assigning Column its
''' current value flips between ascending and descending, so a header click handler can set Column
''' and re-sort to toggle the direction.
''' </summary>
Public Class ListViewItemComparer
    Implements System.Collections.IComparer
    Private _column As Integer
    Private _order As SortOrder
    Private _mode As ComparerMode
    ''' <summary>
    ''' Indexed by column number; columns past its end fall back to _mode.
    ''' </summary>
    Private _columnModes() As ComparerMode


    '並べ替えの基準とする列のインデックス
    '重複して指定された場合は、並 びの順序を反対にする
    Public Property Column() As Integer
        Get
            Return _column
        End Get
        Set(ByVal Value As Integer)
            ' For example, ascending on column 2, setting 2 again gives descending, and then
            ' setting 3 keeps descending; None is never flipped.
            If _column = Value Then
                If _order = SortOrder.Ascending Then
                    _order = SortOrder.Descending
                ElseIf _order = SortOrder.Descending Then
                    _order = SortOrder.Ascending
                End If
            End If
            _column = Value
        End Set
    End Property

    ''' <summary>
    ''' ソート順序
    ''' </summary>
    Public Property Order() As SortOrder
        Get
            Return _order
        End Get
        Set(ByVal Value As SortOrder)
            _order = Value
        End Set
    End Property

    Public Property Mode() As ComparerMode
        Get
            Return _mode
        End Get
        Set(ByVal Value As ComparerMode)
            _mode = Value
        End Set
    End Property

    '列ごとの比較を行う方法
    Public WriteOnly Property ColumnModes() As ComparerMode()
        Set(ByVal Value As ComparerMode())
            ' Passing Nothing makes Mode apply to every column again.
            _columnModes = Value
        End Set
    End Property

    '列ごがの比較を行うメソッド
    Public Enum ComparerMode
        [String]
        [Integer]
        DateTime
    End Enum

    '並べ替えの基準とする列のインデックスを指定する
    Public Sub New(ByVal col As Integer, ByVal ord As SortOrder, ByVal cmod As ComparerMode)
        _column = col
        _order = ord
        _mode = cmod
    End Sub

    '初期設定用のコンストラクタ
    Public Sub New()
        _column = 0
        _order = System.Windows.Forms.SortOrder.Ascending
        _mode = ComparerMode.String
    End Sub

    '2つのオブジェクトを比較して、ソート順を返す
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
Implements System.Collections.IComparer.Compare
        Dim result As Integer = 0
        ' A non-ListViewItem or a missing sub-item throws, and result stays 0, so the pair counts
        ' as equal. Text that will not parse sorts before text that does.
        Try
            Dim itemx As ListViewItem = CType(x, ListViewItem)
            Dim itemy As ListViewItem = CType(y, ListViewItem)

            ' A per-column mode is used for that column only; Mode keeps the value that was set.
            Dim colMode As ComparerMode = _mode
            ' With ColumnModes {String, Integer}, column 1 compares as Integer and column 2 uses
            ' Mode.
            If _columnModes IsNot Nothing AndAlso _columnModes.Length > _column Then
                colMode = _columnModes(_column)
            End If

            Select Case colMode
                Case ComparerMode.String
                    '文字列として並び替え
                    result = String.Compare(itemx.SubItems(_column).Text, _
                                            itemy.SubItems(_column).Text)
                Case ComparerMode.Integer
                    '数値にして大小を比較する
                    Dim ix As Integer
                    Dim iy As Integer
                    Dim okx As Boolean = Int32.TryParse(itemx.SubItems(_column).Text, ix)
                    Dim oky As Boolean = Int32.TryParse(itemy.SubItems(_column).Text, iy)
                    If okx AndAlso oky Then
                        ' CompareTo yields the sign without subtracting, so values near
                        ' Int32.MinValue and Int32.MaxValue still order correctly.
                        result = ix.CompareTo(iy)
                    Else
                        ' When neither side parses, False.CompareTo(False) gives 0 and the pair
                        ' counts as equal.
                        result = okx.CompareTo(oky)
                    End If
                Case ComparerMode.DateTime
                    '日付にして大小を比較する 
                    Dim dx As DateTime
                    Dim dy As DateTime
                    ' Parsing follows the current culture, so the text must be in a date format it
                    ' accepts.
                    Dim dokx As Boolean = DateTime.TryParse(itemx.SubItems(_column).Text, dx)
                    Dim doky As Boolean = DateTime.TryParse(itemy.SubItems(_column).Text, dy)
                    If dokx AndAlso doky Then
                        result = DateTime.Compare(dx, dy)
                    Else
                        result = dokx.CompareTo(doky)
                    End If
            End Select
            If _order = SortOrder.Descending Then
                result = -result   'マイナスをかけるとソート順が逆になる
            ElseIf _order = SortOrder.None Then
                ' None makes every pair equal, leaving the final order to the sort routine.
                result = 0 'ソートしない
            End If
        Catch ex As Exception

        Finally

        End Try
        Return result
    End Function
End Class
