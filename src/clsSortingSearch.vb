''' <summary>
''' 値を追加順の番号とともに保持し、昇順に並べ替えて、並べ替え後の順位から追加順の番号を引く
''' </summary>
Public Class clsSortingSearch
    ''' <summary>
    ''' AddEnd compares these values with Comparer.Default, so every pair of values must be
    ''' comparable, for example all Integers.
    ''' </summary>
    Private Values As New ArrayList '追加された値（追加順）
    Private SortedPosition() As Integer '並べ替え後の順に並んだ追加順の番号

    Public Sub New(ByVal DataType As VariantType)
    End Sub

    ''' <summary>
    ''' 値を追加する。番号は追加順に0から振られる
    ''' </summary>
    Public Sub Add(ByVal Value As Object)
        Values.Add(Value)
    End Sub

    ''' <summary>
    ''' 追加の終了。値の昇順に並べ替える。同じ値は追加順のまま（安定ソート）
    ''' </summary>
    Public Sub AddEnd()
        ' With no values added, ReDim to -1 gives an empty array, and the sort then has nothing to
        ' do.
        ReDim SortedPosition(Values.Count - 1)
        For i As Integer = 0 To Values.Count - 1
            SortedPosition(i) = i
        Next
        Array.Sort(SortedPosition, Function(a As Integer, b As Integer)
                                       Dim c As Integer = Comparer.Default.Compare(Values(a), Values(b))
                                       ' Array.Sort is not stable, so equal values fall back to
                                       ' their add order: values 5, 3, 5 give 1, 0, 2.
                                       If c = 0 Then c = a.CompareTo(b)
                                       Return c
                                   End Function)
    End Sub

    ''' <summary>
    ''' 昇順でn番目（0から）の値の追加順の番号
    ''' </summary>
    Public Function DataPosition(ByVal n As Integer) As Integer
        ' AddEnd must run first; values added by later Add calls are not seen until AddEnd runs
        ' again.
        Return SortedPosition(n)
    End Function
End Class
