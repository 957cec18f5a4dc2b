<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmPictureInformation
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
        Me.lvPicture = New System.Windows.Forms.ListView()
        Me.colFile = New System.Windows.Forms.ColumnHeader()
        Me.colTime = New System.Windows.Forms.ColumnHeader()
        Me.colLatitude = New System.Windows.Forms.ColumnHeader()
        Me.colLongitude = New System.Windows.Forms.ColumnHeader()
        Me.colDirection = New System.Windows.Forms.ColumnHeader()
        Me.colAltitude = New System.Windows.Forms.ColumnHeader()
        Me.colMaker = New System.Windows.Forms.ColumnHeader()
        Me.colModel = New System.Windows.Forms.ColumnHeader()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lvPicture
        '
        Me.lvPicture.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvPicture.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colFile, Me.colTime, Me.colLatitude, Me.colLongitude, Me.colDirection, Me.colAltitude, Me.colMaker, Me.colModel})
        Me.lvPicture.FullRowSelect = True
        Me.lvPicture.GridLines = True
        Me.lvPicture.HideSelection = False
        Me.lvPicture.Location = New System.Drawing.Point(12, 12)
        Me.lvPicture.Name = "lvPicture"
        Me.lvPicture.Size = New System.Drawing.Size(760, 300)
        Me.lvPicture.TabIndex = 0
        Me.lvPicture.UseCompatibleStateImageBehavior = False
        Me.lvPicture.View = System.Windows.Forms.View.Details
        '
        'colFile
        '
        Me.colFile.Text = "ファイル名"
        Me.colFile.Width = 140
        '
        'colTime
        '
        Me.colTime.Text = "撮影日時"
        Me.colTime.Width = 130
        '
        'colLatitude
        '
        Me.colLatitude.Text = "緯度"
        Me.colLatitude.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.colLatitude.Width = 80
        '
        'colLongitude
        '
        Me.colLongitude.Text = "経度"
        Me.colLongitude.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.colLongitude.Width = 85
        '
        'colDirection
        '
        Me.colDirection.Text = "方向"
        Me.colDirection.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.colDirection.Width = 50
        '
        'colAltitude
        '
        Me.colAltitude.Text = "標高"
        Me.colAltitude.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.colAltitude.Width = 60
        '
        'colMaker
        '
        Me.colMaker.Text = "メーカー"
        Me.colMaker.Width = 100
        '
        'colModel
        '
        Me.colModel.Text = "モデル"
        Me.colModel.Width = 100
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnClose.Location = New System.Drawing.Point(687, 322)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(85, 26)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "閉じる"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'frmPictureInformation
        '
        Me.AcceptButton = Me.btnClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(784, 360)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.lvPicture)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPictureInformation"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "写真情報"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lvPicture As ListView
    Friend WithEvents colFile As ColumnHeader
    Friend WithEvents colTime As ColumnHeader
    Friend WithEvents colLatitude As ColumnHeader
    Friend WithEvents colLongitude As ColumnHeader
    Friend WithEvents colDirection As ColumnHeader
    Friend WithEvents colAltitude As ColumnHeader
    Friend WithEvents colMaker As ColumnHeader
    Friend WithEvents colModel As ColumnHeader
    Friend WithEvents btnClose As Button
End Class
