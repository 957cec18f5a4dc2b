''' <summary>
''' Event data that holds one Boolean check flag per item: the constructor sizes the array to n
''' entries, setValue writes a flag by index, and the default property reads it back.
''' </summary>
Public Class CheckedListBoxExChangeEventArgs
    Inherits EventArgs
    Private m_ItemCheck() As Boolean
    Dim NewValue As CheckState
    Default Public ReadOnly Property ItemCheck(ByVal n As Integer) As Boolean
        Get
            Return m_ItemCheck(n)
        End Get

    End Property


    Sub New(n As Integer)
        ReDim m_ItemCheck(0 To n - 1)
    End Sub

    Public Sub setValue(ByVal n As Integer, ByVal value As Boolean)
        m_ItemCheck(n) = value
    End Sub
End Class
