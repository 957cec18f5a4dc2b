Public Class clsSortingSearch
    Public Sub New(ByVal DataType As VariantType)
    End Sub
    Public Sub Add(ByVal Value As Object)
        Throw New NotImplementedException 'PLACEHOLDER
    End Sub
    Public Sub AddEnd()
        Throw New NotImplementedException 'PLACEHOLDER
    End Sub
    Public Function DataPosition(ByVal n As Integer) As Integer
        Throw New NotImplementedException 'PLACEHOLDER
    End Function
End Class
