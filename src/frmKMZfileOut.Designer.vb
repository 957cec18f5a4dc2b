<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmKMZfileOut
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.FileSelector = New ELVEVIKUserControl.ElvevikFileSelector()
        Me.chkDataAge = New kjmap3.CheckedListBoxEx()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(160, 295)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(85, 26)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "キャンセル"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(56, 295)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(85, 26)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'FileSelector
        '
        Me.FileSelector.Caption = "保存KMZファイル"
        Me.FileSelector.Extension = "kmz"
        Me.FileSelector.InitFolder = ""
        Me.FileSelector.Location = New System.Drawing.Point(22, 217)
        Me.FileSelector.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.FileSelector.Name = "FileSelector"
        Me.FileSelector.Off_Button_Flag = False
        Me.FileSelector.Path = ""
        Me.FileSelector.Save_Flag = True
        Me.FileSelector.Size = New System.Drawing.Size(223, 47)
        Me.FileSelector.TabIndex = 1
        '
        'chkDataAge
        '
        Me.chkDataAge.CheckOnClick = True
        Me.chkDataAge.EventStop = False
        Me.chkDataAge.FormattingEnabled = True
        Me.chkDataAge.Location = New System.Drawing.Point(22, 26)
        Me.chkDataAge.Name = "chkDataAge"
        Me.chkDataAge.Size = New System.Drawing.Size(223, 174)
        Me.chkDataAge.TabIndex = 0
        '
        'frmKMZfileOut
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(261, 333)
        Me.Controls.Add(Me.FileSelector)
        Me.Controls.Add(Me.chkDataAge)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmKMZfileOut"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "KMZファイル出力"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnOK As Button
    Friend WithEvents chkDataAge As CheckedListBoxEx
    Friend WithEvents FileSelector As ELVEVIKUserControl.ElvevikFileSelector
End Class
