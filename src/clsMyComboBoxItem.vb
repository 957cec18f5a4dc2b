''' <summary>
''' Immutable id/name pair for a combo box entry; ToString returns the name, so a list control
''' showing the object displays its name while Id stays readable.
''' </summary>
Public Class clsMyComboBoxItem
    Private m_id As String = ""
    Private m_name As String = ""

    Public Sub New(id As String, name As String)
        m_id = id
        m_name = name
    End Sub

    Public ReadOnly Property Id As String
        Get
            Return m_id
        End Get
    End Property

    Public ReadOnly Property Name As String
        Get
            Return m_name
        End Get
    End Property

    Public Overrides Function toString() As String
        Return m_name
    End Function
End Class
