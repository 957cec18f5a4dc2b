' Stand-in for the outside control ELVEVIKUserControl.ElvevikFileSelector, which cannot be had:
' a caption, a path box and a button that opens a save or open dialog for the extension.
Namespace ELVEVIKUserControl
    Public Class ElvevikFileSelector
        Inherits UserControl

        Private lblCaption As New Label
        Private txtPath As New TextBox
        Private WithEvents btnSelect As New Button

        Public Property Extension As String = ""
        Public Property InitFolder As String = ""
        Public Property Save_Flag As Boolean

        Public Sub New()
            ' The children are laid out in this size; the Right anchors keep them inside when the form sizes the control.
            Size = New Size(220, 46)
            lblCaption.SetBounds(0, 0, 200, 18)
            txtPath.SetBounds(0, 20, 180, 22)
            txtPath.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
            btnSelect.SetBounds(184, 19, 36, 24)
            btnSelect.Anchor = AnchorStyles.Top Or AnchorStyles.Right
            btnSelect.Text = "..."
            Controls.AddRange(New Control() {lblCaption, txtPath, btnSelect})
        End Sub

        Public Property Caption As String
            Get
                Return lblCaption.Text
            End Get
            Set(value As String)
                lblCaption.Text = value
            End Set
        End Property

        Public Property Path As String
            Get
                Return txtPath.Text
            End Get
            Set(value As String)
                txtPath.Text = value
            End Set
        End Property

        Public Property Off_Button_Flag As Boolean
            Get
                Return Not btnSelect.Visible
            End Get
            Set(value As Boolean)
                btnSelect.Visible = Not value
            End Set
        End Property

        Private Sub btnSelect_Click(sender As Object, e As EventArgs) Handles btnSelect.Click
            Dim dlg As FileDialog
            If Save_Flag Then dlg = New SaveFileDialog Else dlg = New OpenFileDialog
            dlg.Filter = Extension & "|*." & Extension
            dlg.InitialDirectory = InitFolder
            dlg.FileName = Path
            If dlg.ShowDialog(Me) = DialogResult.OK Then Path = dlg.FileName
            dlg.Dispose()
        End Sub
    End Class
End Namespace
