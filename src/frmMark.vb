Public Class frmMark
    Inherits Form
    Public Overloads Function ShowDialog(ByVal m As Mark_Info) As DialogResult
        Throw New NotImplementedException 'PLACEHOLDER
    End Function
    Public Function getResult() As Mark_Info
        Throw New NotImplementedException 'PLACEHOLDER
    End Function
End Class
