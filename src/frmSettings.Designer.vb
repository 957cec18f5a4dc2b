<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSettings
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.cbFolderChache = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TrackBarResolution = New System.Windows.Forms.TrackBar()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.cboMarkFontSize = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cboOuterMapFontSize = New System.Windows.Forms.ComboBox()
        Me.cboScaleFontSize = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cboMapInformationFontSize = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cboYearFontSize = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cboFont = New kjmap3.ComboBoxEx()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.rbJapanese = New System.Windows.Forms.RadioButton()
        Me.rbAD = New System.Windows.Forms.RadioButton()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.cbPointLineWidth = New System.Windows.Forms.ComboBox()
        Me.cbPointSize = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.picPointInnerColor = New System.Windows.Forms.PictureBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.picPointFrameColor = New System.Windows.Forms.PictureBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cbPointShape = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.picGPXcolor = New System.Windows.Forms.PictureBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.cboGPXLineWidth = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.TrackBarZoomRatio = New System.Windows.Forms.TrackBar()
        Me.GroupBox2.SuspendLayout()
        CType(Me.TrackBarResolution, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        CType(Me.picPointInnerColor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picPointFrameColor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox7.SuspendLayout()
        CType(Me.picGPXcolor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox8.SuspendLayout()
        CType(Me.TrackBarZoomRatio, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(303, 445)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(85, 26)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(413, 445)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(85, 26)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "キャンセル"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'cbFolderChache
        '
        Me.cbFolderChache.AutoSize = True
        Me.cbFolderChache.Location = New System.Drawing.Point(24, 41)
        Me.cbFolderChache.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cbFolderChache.Name = "cbFolderChache"
        Me.cbFolderChache.Size = New System.Drawing.Size(154, 19)
        Me.cbFolderChache.TabIndex = 3
        Me.cbFolderChache.Text = "地図画像を保存する"
        Me.cbFolderChache.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.TrackBarResolution)
        Me.GroupBox2.Location = New System.Drawing.Point(24, 97)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBox2.Size = New System.Drawing.Size(232, 85)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "解像度"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(180, 40)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(22, 15)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "密"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 40)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(22, 15)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "粗"
        '
        'TrackBarResolution
        '
        Me.TrackBarResolution.Location = New System.Drawing.Point(45, 19)
        Me.TrackBarResolution.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TrackBarResolution.Maximum = 6
        Me.TrackBarResolution.Minimum = 1
        Me.TrackBarResolution.Name = "TrackBarResolution"
        Me.TrackBarResolution.Size = New System.Drawing.Size(127, 56)
        Me.TrackBarResolution.TabIndex = 0
        Me.TrackBarResolution.TickStyle = System.Windows.Forms.TickStyle.Both
        Me.TrackBarResolution.Value = 1
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.GroupBox3)
        Me.GroupBox4.Controls.Add(Me.cboFont)
        Me.GroupBox4.Location = New System.Drawing.Point(24, 194)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox4.Size = New System.Drawing.Size(201, 242)
        Me.GroupBox4.TabIndex = 2
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "フォント"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cboMarkFontSize)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.cboOuterMapFontSize)
        Me.GroupBox3.Controls.Add(Me.cboScaleFontSize)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.cboMapInformationFontSize)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.cboYearFontSize)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Location = New System.Drawing.Point(19, 54)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBox3.Size = New System.Drawing.Size(171, 169)
        Me.GroupBox3.TabIndex = 3
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "サイズ(ポイント)"
        '
        'cboMarkFontSize
        '
        Me.cboMarkFontSize.FormattingEnabled = True
        Me.cboMarkFontSize.Location = New System.Drawing.Point(84, 135)
        Me.cboMarkFontSize.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cboMarkFontSize.Name = "cboMarkFontSize"
        Me.cboMarkFontSize.Size = New System.Drawing.Size(51, 23)
        Me.cboMarkFontSize.TabIndex = 10
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(11, 138)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(37, 15)
        Me.Label7.TabIndex = 9
        Me.Label7.Text = "目印"
        '
        'cboOuterMapFontSize
        '
        Me.cboOuterMapFontSize.FormattingEnabled = True
        Me.cboOuterMapFontSize.Location = New System.Drawing.Point(84, 106)
        Me.cboOuterMapFontSize.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cboOuterMapFontSize.Name = "cboOuterMapFontSize"
        Me.cboOuterMapFontSize.Size = New System.Drawing.Size(51, 23)
        Me.cboOuterMapFontSize.TabIndex = 8
        '
        'cboScaleFontSize
        '
        Me.cboScaleFontSize.FormattingEnabled = True
        Me.cboScaleFontSize.Location = New System.Drawing.Point(84, 78)
        Me.cboScaleFontSize.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cboScaleFontSize.Name = "cboScaleFontSize"
        Me.cboScaleFontSize.Size = New System.Drawing.Size(51, 23)
        Me.cboScaleFontSize.TabIndex = 7
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(11, 109)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(67, 15)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "外部地図"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(11, 80)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(54, 15)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "スケール"
        '
        'cboMapInformationFontSize
        '
        Me.cboMapInformationFontSize.FormattingEnabled = True
        Me.cboMapInformationFontSize.Location = New System.Drawing.Point(84, 50)
        Me.cboMapInformationFontSize.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cboMapInformationFontSize.Name = "cboMapInformationFontSize"
        Me.cboMapInformationFontSize.Size = New System.Drawing.Size(51, 23)
        Me.cboMapInformationFontSize.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(11, 52)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(67, 15)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "地図情報"
        '
        'cboYearFontSize
        '
        Me.cboYearFontSize.FormattingEnabled = True
        Me.cboYearFontSize.Location = New System.Drawing.Point(84, 21)
        Me.cboYearFontSize.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cboYearFontSize.Name = "cboYearFontSize"
        Me.cboYearFontSize.Size = New System.Drawing.Size(51, 23)
        Me.cboYearFontSize.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(11, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(37, 15)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "年次"
        '
        'cboFont
        '
        Me.cboFont.AsteriskSelectEnabled = False
        Me.cboFont.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFont.FormattingEnabled = True
        Me.cboFont.IntegralHeight = False
        Me.cboFont.Location = New System.Drawing.Point(23, 25)
        Me.cboFont.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cboFont.MaxDropDownItems = 20
        Me.cboFont.Name = "cboFont"
        Me.cboFont.Size = New System.Drawing.Size(145, 23)
        Me.cboFont.TabIndex = 0
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.rbJapanese)
        Me.GroupBox5.Controls.Add(Me.rbAD)
        Me.GroupBox5.Location = New System.Drawing.Point(244, 20)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBox5.Size = New System.Drawing.Size(254, 65)
        Me.GroupBox5.TabIndex = 1
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "年次表記"
        '
        'rbJapanese
        '
        Me.rbJapanese.AutoSize = True
        Me.rbJapanese.Location = New System.Drawing.Point(152, 34)
        Me.rbJapanese.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.rbJapanese.Name = "rbJapanese"
        Me.rbJapanese.Size = New System.Drawing.Size(58, 19)
        Me.rbJapanese.TabIndex = 1
        Me.rbJapanese.TabStop = True
        Me.rbJapanese.Text = "元号"
        Me.rbJapanese.UseVisualStyleBackColor = True
        '
        'rbAD
        '
        Me.rbAD.AutoSize = True
        Me.rbAD.Location = New System.Drawing.Point(37, 34)
        Me.rbAD.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.rbAD.Name = "rbAD"
        Me.rbAD.Size = New System.Drawing.Size(58, 19)
        Me.rbAD.TabIndex = 0
        Me.rbAD.TabStop = True
        Me.rbAD.Text = "西暦"
        Me.rbAD.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.cbPointLineWidth)
        Me.GroupBox6.Controls.Add(Me.cbPointSize)
        Me.GroupBox6.Controls.Add(Me.Label12)
        Me.GroupBox6.Controls.Add(Me.picPointInnerColor)
        Me.GroupBox6.Controls.Add(Me.Label9)
        Me.GroupBox6.Controls.Add(Me.Label8)
        Me.GroupBox6.Controls.Add(Me.picPointFrameColor)
        Me.GroupBox6.Controls.Add(Me.Label11)
        Me.GroupBox6.Controls.Add(Me.cbPointShape)
        Me.GroupBox6.Controls.Add(Me.Label10)
        Me.GroupBox6.Location = New System.Drawing.Point(236, 295)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(265, 141)
        Me.GroupBox6.TabIndex = 4
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "KML/KMZ点図形"
        '
        'cbPointLineWidth
        '
        Me.cbPointLineWidth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPointLineWidth.FormattingEnabled = True
        Me.cbPointLineWidth.Location = New System.Drawing.Point(197, 99)
        Me.cbPointLineWidth.Name = "cbPointLineWidth"
        Me.cbPointLineWidth.Size = New System.Drawing.Size(62, 23)
        Me.cbPointLineWidth.TabIndex = 18
        '
        'cbPointSize
        '
        Me.cbPointSize.FormattingEnabled = True
        Me.cbPointSize.Location = New System.Drawing.Point(64, 91)
        Me.cbPointSize.Name = "cbPointSize"
        Me.cbPointSize.Size = New System.Drawing.Size(62, 23)
        Me.cbPointSize.TabIndex = 17
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(17, 67)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(103, 15)
        Me.Label12.TabIndex = 16
        Me.Label12.Text = "サイズ（ピクセル）"
        '
        'picPointInnerColor
        '
        Me.picPointInnerColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picPointInnerColor.Location = New System.Drawing.Point(197, 59)
        Me.picPointInnerColor.Name = "picPointInnerColor"
        Me.picPointInnerColor.Size = New System.Drawing.Size(40, 25)
        Me.picPointInnerColor.TabIndex = 15
        Me.picPointInnerColor.TabStop = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(146, 99)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(37, 15)
        Me.Label9.TabIndex = 11
        Me.Label9.Text = "線幅"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(11, 31)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(37, 15)
        Me.Label8.TabIndex = 10
        Me.Label8.Text = "形状"
        '
        'picPointFrameColor
        '
        Me.picPointFrameColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picPointFrameColor.Location = New System.Drawing.Point(197, 23)
        Me.picPointFrameColor.Name = "picPointFrameColor"
        Me.picPointFrameColor.Size = New System.Drawing.Size(40, 25)
        Me.picPointFrameColor.TabIndex = 14
        Me.picPointFrameColor.TabStop = False
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(144, 59)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(52, 15)
        Me.Label11.TabIndex = 13
        Me.Label11.Text = "内部色"
        '
        'cbPointShape
        '
        Me.cbPointShape.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPointShape.FormattingEnabled = True
        Me.cbPointShape.Items.AddRange(New Object() {"○", "□"})
        Me.cbPointShape.Location = New System.Drawing.Point(64, 31)
        Me.cbPointShape.Name = "cbPointShape"
        Me.cbPointShape.Size = New System.Drawing.Size(62, 23)
        Me.cbPointShape.TabIndex = 0
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(144, 23)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(37, 15)
        Me.Label10.TabIndex = 12
        Me.Label10.Text = "線色"
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.picGPXcolor)
        Me.GroupBox7.Controls.Add(Me.Label14)
        Me.GroupBox7.Controls.Add(Me.cboGPXLineWidth)
        Me.GroupBox7.Controls.Add(Me.Label13)
        Me.GroupBox7.Location = New System.Drawing.Point(238, 194)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(263, 93)
        Me.GroupBox7.TabIndex = 7
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "GPX線幅・色"
        '
        'picGPXcolor
        '
        Me.picGPXcolor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picGPXcolor.Location = New System.Drawing.Point(195, 39)
        Me.picGPXcolor.Name = "picGPXcolor"
        Me.picGPXcolor.Size = New System.Drawing.Size(40, 25)
        Me.picGPXcolor.TabIndex = 22
        Me.picGPXcolor.TabStop = False
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(144, 44)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(37, 15)
        Me.Label14.TabIndex = 21
        Me.Label14.Text = "線色"
        '
        'cboGPXLineWidth
        '
        Me.cboGPXLineWidth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboGPXLineWidth.FormattingEnabled = True
        Me.cboGPXLineWidth.Location = New System.Drawing.Point(62, 41)
        Me.cboGPXLineWidth.Name = "cboGPXLineWidth"
        Me.cboGPXLineWidth.Size = New System.Drawing.Size(62, 23)
        Me.cboGPXLineWidth.TabIndex = 20
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(19, 44)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(37, 15)
        Me.Label13.TabIndex = 19
        Me.Label13.Text = "線幅"
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.Label15)
        Me.GroupBox8.Controls.Add(Me.Label16)
        Me.GroupBox8.Controls.Add(Me.TrackBarZoomRatio)
        Me.GroupBox8.Location = New System.Drawing.Point(262, 97)
        Me.GroupBox8.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBox8.Size = New System.Drawing.Size(239, 81)
        Me.GroupBox8.TabIndex = 8
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "拡大・縮小率"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(180, 40)
        Me.Label15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(31, 15)
        Me.Label15.TabIndex = 2
        Me.Label15.Text = "50%"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(17, 40)
        Me.Label16.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(23, 15)
        Me.Label16.TabIndex = 1
        Me.Label16.Text = "10"
        '
        'TrackBarZoomRatio
        '
        Me.TrackBarZoomRatio.Location = New System.Drawing.Point(45, 19)
        Me.TrackBarZoomRatio.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TrackBarZoomRatio.Maximum = 5
        Me.TrackBarZoomRatio.Minimum = 1
        Me.TrackBarZoomRatio.Name = "TrackBarZoomRatio"
        Me.TrackBarZoomRatio.Size = New System.Drawing.Size(127, 56)
        Me.TrackBarZoomRatio.TabIndex = 0
        Me.TrackBarZoomRatio.TickStyle = System.Windows.Forms.TickStyle.Both
        Me.TrackBarZoomRatio.Value = 1
        '
        'frmSettings
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(515, 482)
        Me.Controls.Add(Me.GroupBox8)
        Me.Controls.Add(Me.cbFolderChache)
        Me.Controls.Add(Me.GroupBox7)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "オプション"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.TrackBarResolution, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        CType(Me.picPointInnerColor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picPointFrameColor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        CType(Me.picGPXcolor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        CType(Me.TrackBarZoomRatio, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents cbFolderChache As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TrackBarResolution As System.Windows.Forms.TrackBar
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents cboFont As kjmap3.ComboBoxEx
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents cboOuterMapFontSize As System.Windows.Forms.ComboBox
    Friend WithEvents cboScaleFontSize As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cboMapInformationFontSize As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cboYearFontSize As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cboMarkFontSize As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents rbJapanese As System.Windows.Forms.RadioButton
    Friend WithEvents rbAD As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents cbPointLineWidth As System.Windows.Forms.ComboBox
    Friend WithEvents cbPointSize As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents picPointInnerColor As System.Windows.Forms.PictureBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents picPointFrameColor As System.Windows.Forms.PictureBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents cbPointShape As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents picGPXcolor As System.Windows.Forms.PictureBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents cboGPXLineWidth As System.Windows.Forms.ComboBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents TrackBarZoomRatio As System.Windows.Forms.TrackBar
End Class
