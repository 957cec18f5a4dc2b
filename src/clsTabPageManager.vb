''' <summary>
''' Two WinForms helpers. The TextBox subclass selects all its text on entering focus, and when
''' focus comes with a mouse button held down, a flag makes the next MouseDown select everything
''' again so the selection survives the click that gave focus. TabPageManager records a TabControl's
''' pages at construction, all marked visible, and keeps one visibility flag per page. On each
''' change it clears the control's pages and adds back the visible ones in their recorded order, so
''' pages added to the control later are not tracked.
''' </summary>
Public Class TextBoxFocusAllSelect
    Inherits TextBox

    Private m_bFlag As Boolean


    Public Sub New()
        MyBase.New()

        m_bFlag = False
    End Sub

    Private Sub TextBox1_Enter(sender As Object, e As EventArgs) Handles Me.Enter
        Me.SelectAll()
        If System.Windows.Forms.Control.MouseButtons <> Windows.Forms.MouseButtons.None Then m_bFlag = True
    End Sub

    Private Sub TextBox1_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown
        If m_bFlag Then
            Me.SelectAll()
            m_bFlag = False
        End If
    End Sub

End Class

Public Class TabPageManager
    Private _tabPageInfos() As TabPageInfo = Nothing
    Private _tabControl As TabControl = Nothing

    Private Class TabPageInfo
        Public TabPage As TabPage
        Public Visible As Boolean

        Public Sub New(page As TabPage, v As Boolean)
            TabPage = page
            Visible = v
        End Sub
    End Class

    Public Sub New(crl As TabControl)
        _tabControl = crl
        ReDim _tabPageInfos(0 To (_tabControl.TabPages.Count - 1))
        For i As Integer = 0 To _tabControl.TabPages.Count - 1
            _tabPageInfos(i) = New TabPageInfo(_tabControl.TabPages(i), True)
        Next
    End Sub

    Public Sub ChangeTabPageVisible(index As Integer, v As Boolean)
        If _tabPageInfos(index).Visible = v Then Exit Sub

        _tabPageInfos(index).Visible = v
        ' 表示するタブをタブコントロールに登録
        _tabControl.SuspendLayout()
        _tabControl.TabPages.Clear()
        For i As Integer = 0 To _tabPageInfos.Length - 1
            If _tabPageInfos(i).Visible Then
                _tabControl.TabPages.Add(_tabPageInfos(i).TabPage)
            End If
        Next
        _tabControl.ResumeLayout()
    End Sub

End Class
