Partial Class Form1
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.目印ファイルMToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOpenMarkFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSaveMarkFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSavePicture = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuKmzFileOut = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOpenKML = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPicData = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPicFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPicDataClear = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPictureInfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMarkJump = New System.Windows.Forms.ToolStripMenuItem()
        Me.目印削除DToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOption = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuView = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuScaleVisible = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCrossCursorVisible = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuYearVisible = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMapFrameVisible = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMapInformationVisible = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMarkVisible = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphic = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPicInfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPictureVisible = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuScreenLink = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuArrangeOtherScreen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMapLegend = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuKMLView = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWeb = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpWeb = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReadmetxtRToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDataVersionCheck = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuVersion = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAddMark = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditMark = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDeleteMark = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rbOneScreeen = New System.Windows.Forms.RadioButton()
        Me.rbTwoScreen = New System.Windows.Forms.RadioButton()
        Me.rbFourScreen = New System.Windows.Forms.RadioButton()
        Me.TabControl = New System.Windows.Forms.TabControl()
        Me.TabPage0 = New System.Windows.Forms.TabPage()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.gbContrast = New System.Windows.Forms.GroupBox()
        Me.TrackBarContrast = New System.Windows.Forms.TrackBar()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtSearchBox = New System.Windows.Forms.TextBox()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtAltitude = New System.Windows.Forms.TextBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.toolStripLatLon = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ProgressBar = New System.Windows.Forms.ProgressBar()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuEdit, Me.mnuView, Me.mnuHelp})
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Text = "ファイル(&F)"
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.目印ファイルMToolStripMenuItem, Me.mnuSavePicture, Me.mnuKmzFileOut, Me.mnuOpenKML, Me.mnuPicData, Me.ToolStripSeparator1, Me.mnuClose})
        Me.目印ファイルMToolStripMenuItem.Name = "目印ファイルMToolStripMenuItem"
        Me.目印ファイルMToolStripMenuItem.Text = "目印ファイル(&M)"
        Me.目印ファイルMToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOpenMarkFile, Me.mnuSaveMarkFile})
        Me.mnuOpenMarkFile.Name = "mnuOpenMarkFile"
        Me.mnuOpenMarkFile.Text = "開く(&O)..."
        Me.mnuSaveMarkFile.Name = "mnuSaveMarkFile"
        Me.mnuSaveMarkFile.Text = "保存(&S)..."
        Me.mnuSavePicture.Name = "mnuSavePicture"
        Me.mnuSavePicture.Text = "画像を保存(&S)..."
        Me.mnuKmzFileOut.Name = "mnuKmzFileOut"
        Me.mnuKmzFileOut.Text = "KMZファイル出力(&K)..."
        Me.mnuOpenKML.Name = "mnuOpenKML"
        Me.mnuOpenKML.Text = "KML/KMZ/GPXファイル(&G)..."
        Me.mnuPicData.Name = "mnuPicData"
        Me.mnuPicData.Text = "写真データ(&P)"
        Me.mnuPicData.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPicFolder, Me.mnuPicDataClear, Me.mnuPictureInfo})
        Me.mnuPicFolder.Name = "mnuPicFolder"
        Me.mnuPicFolder.Text = "写真フォルダを開く(&F)..."
        Me.mnuPicDataClear.Name = "mnuPicDataClear"
        Me.mnuPicDataClear.Text = "写真データをクリア(&C)"
        Me.mnuPictureInfo.Name = "mnuPictureInfo"
        Me.mnuPictureInfo.Text = "写真情報(&I)..."
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.mnuClose.Name = "mnuClose"
        Me.mnuClose.Text = "終了(&X)"
        Me.mnuEdit.Name = "mnuEdit"
        Me.mnuEdit.Text = "編集(&E)"
        Me.mnuEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCopy, Me.mnuMarkJump, Me.目印削除DToolStripMenuItem, Me.mnuOption})
        Me.mnuCopy.Name = "mnuCopy"
        Me.mnuCopy.Text = "コピー(&C)"
        Me.mnuMarkJump.Name = "mnuMarkJump"
        Me.mnuMarkJump.Text = "目印へジャンプ(&J)..."
        Me.目印削除DToolStripMenuItem.Name = "目印削除DToolStripMenuItem"
        Me.目印削除DToolStripMenuItem.Text = "目印削除(&D)..."
        Me.mnuOption.Name = "mnuOption"
        Me.mnuOption.Text = "オプション(&O)..."
        Me.mnuView.Name = "mnuView"
        Me.mnuView.Text = "表示(&V)"
        Me.mnuView.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuScaleVisible, Me.mnuCrossCursorVisible, Me.mnuYearVisible, Me.mnuMapFrameVisible, Me.mnuMapInformationVisible, Me.mnuMarkVisible, Me.mnuGraphic, Me.mnuPicInfo, Me.mnuScreenLink, Me.mnuArrangeOtherScreen, Me.mnuMapLegend, Me.mnuKMLView})
        Me.mnuScaleVisible.Name = "mnuScaleVisible"
        Me.mnuScaleVisible.Text = "スケール(&S)"
        Me.mnuScaleVisible.CheckOnClick = True
        Me.mnuScaleVisible.Checked = True
        Me.mnuCrossCursorVisible.Name = "mnuCrossCursorVisible"
        Me.mnuCrossCursorVisible.Text = "十字カーソル(&C)"
        Me.mnuCrossCursorVisible.CheckOnClick = True
        Me.mnuCrossCursorVisible.Checked = True
        Me.mnuYearVisible.Name = "mnuYearVisible"
        Me.mnuYearVisible.Text = "年次(&Y)"
        Me.mnuYearVisible.CheckOnClick = True
        Me.mnuYearVisible.Checked = True
        Me.mnuMapFrameVisible.Name = "mnuMapFrameVisible"
        Me.mnuMapFrameVisible.Text = "図郭(&F)"
        Me.mnuMapFrameVisible.CheckOnClick = True
        Me.mnuMapInformationVisible.Name = "mnuMapInformationVisible"
        Me.mnuMapInformationVisible.Text = "地図情報(&I)"
        Me.mnuMapInformationVisible.CheckOnClick = True
        Me.mnuMarkVisible.Name = "mnuMarkVisible"
        Me.mnuMarkVisible.Text = "目印(&M)"
        Me.mnuMarkVisible.CheckOnClick = True
        Me.mnuMarkVisible.Checked = True
        Me.mnuGraphic.Name = "mnuGraphic"
        Me.mnuGraphic.Text = "KML/GPX図形(&G)"
        Me.mnuGraphic.CheckOnClick = True
        Me.mnuGraphic.Checked = True
        Me.mnuPicInfo.Name = "mnuPicInfo"
        Me.mnuPicInfo.Text = "写真(&H)"
        Me.mnuPicInfo.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPictureVisible})
        Me.mnuPictureVisible.Name = "mnuPictureVisible"
        Me.mnuPictureVisible.Text = "写真マーカー(&P)"
        Me.mnuPictureVisible.CheckOnClick = True
        Me.mnuPictureVisible.Checked = True
        Me.mnuScreenLink.Name = "mnuScreenLink"
        Me.mnuScreenLink.Text = "画面を連動(&L)"
        Me.mnuScreenLink.CheckOnClick = True
        Me.mnuScreenLink.Checked = True
        Me.mnuArrangeOtherScreen.Name = "mnuArrangeOtherScreen"
        Me.mnuArrangeOtherScreen.Text = "他の画面をそろえる(&A)"
        Me.mnuMapLegend.Name = "mnuMapLegend"
        Me.mnuMapLegend.Text = "地図の凡例(&R)"
        Me.mnuMapLegend.CheckOnClick = True
        Me.mnuKMLView.Name = "mnuKMLView"
        Me.mnuKMLView.Text = "KML/GPX図形の一覧(&K)..."
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Text = "ヘルプ(&H)"
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuWeb, Me.mnuHelpWeb, Me.ReadmetxtRToolStripMenuItem, Me.ToolStripMenuItem1, Me.mnuDataVersionCheck, Me.mnuVersion})
        Me.mnuWeb.Name = "mnuWeb"
        Me.mnuWeb.Text = "ウェブサイト(&W)"
        Me.mnuHelpWeb.Name = "mnuHelpWeb"
        Me.mnuHelpWeb.Text = "ウェブのヘルプ(&H)"
        Me.ReadmetxtRToolStripMenuItem.Name = "ReadmetxtRToolStripMenuItem"
        Me.ReadmetxtRToolStripMenuItem.Text = "readme.txt(&R)"
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.mnuDataVersionCheck.Name = "mnuDataVersionCheck"
        Me.mnuDataVersionCheck.Text = "データの更新を確認(&U)"
        Me.mnuVersion.Name = "mnuVersion"
        Me.mnuVersion.Text = "バージョン情報(&A)..."
        Me.mnuAddMark.Name = "mnuAddMark"
        Me.mnuAddMark.Text = "目印を追加(&A)..."
        Me.mnuEditMark.Name = "mnuEditMark"
        Me.mnuEditMark.Text = "目印を編集(&E)..."
        Me.mnuDeleteMark.Name = "mnuDeleteMark"
        Me.mnuDeleteMark.Text = "目印を削除(&D)"
        Me.mnuCopy.ShortcutKeys = System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAddMark, Me.mnuEditMark, Me.mnuDeleteMark})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.gbContrast)
        Me.SplitContainer1.Panel1.Controls.Add(Me.TabControl)
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox1)
        Me.SplitContainer1.Size = New System.Drawing.Size(1000, 654)
        Me.SplitContainer1.SplitterDistance = 260
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbOneScreeen)
        Me.GroupBox1.Controls.Add(Me.rbTwoScreen)
        Me.GroupBox1.Controls.Add(Me.rbFourScreen)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(250, 45)
        Me.GroupBox1.Text = "画面数"
        Me.rbOneScreeen.Location = New System.Drawing.Point(10, 17)
        Me.rbOneScreeen.Name = "rbOneScreeen"
        Me.rbOneScreeen.Size = New System.Drawing.Size(70, 22)
        Me.rbOneScreeen.Text = "1画面"
        Me.rbTwoScreen.Location = New System.Drawing.Point(90, 17)
        Me.rbTwoScreen.Name = "rbTwoScreen"
        Me.rbTwoScreen.Size = New System.Drawing.Size(70, 22)
        Me.rbTwoScreen.Text = "2画面"
        Me.rbFourScreen.Location = New System.Drawing.Point(170, 17)
        Me.rbFourScreen.Name = "rbFourScreen"
        Me.rbFourScreen.Size = New System.Drawing.Size(70, 22)
        Me.rbFourScreen.Text = "4画面"
        '
        'TabControl
        '
        Me.TabControl.Controls.Add(Me.TabPage0)
        Me.TabControl.Controls.Add(Me.TabPage1)
        Me.TabControl.Controls.Add(Me.TabPage2)
        Me.TabControl.Controls.Add(Me.TabPage3)
        Me.TabControl.Location = New System.Drawing.Point(3, 52)
        Me.TabControl.Name = "TabControl"
        Me.TabControl.Size = New System.Drawing.Size(250, 400)
        Me.TabPage0.Name = "TabPage0"
        Me.TabPage0.Text = "画面1"
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Text = "画面2"
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Text = "画面3"
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Text = "画面4"
        '
        'gbContrast
        '
        Me.gbContrast.Controls.Add(Me.TrackBarContrast)
        Me.gbContrast.Location = New System.Drawing.Point(3, 456)
        Me.gbContrast.Name = "gbContrast"
        Me.gbContrast.Size = New System.Drawing.Size(250, 65)
        Me.gbContrast.Text = "コントラスト"
        Me.TrackBarContrast.Location = New System.Drawing.Point(10, 17)
        Me.TrackBarContrast.Maximum = 3
        Me.TrackBarContrast.Name = "TrackBarContrast"
        Me.TrackBarContrast.Size = New System.Drawing.Size(230, 45)
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtSearchBox)
        Me.GroupBox2.Controls.Add(Me.btnSearch)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.txtAltitude)
        Me.GroupBox2.Location = New System.Drawing.Point(3, 525)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(250, 100)
        Me.GroupBox2.Text = "地名検索"
        Me.txtSearchBox.Location = New System.Drawing.Point(10, 20)
        Me.txtSearchBox.Name = "txtSearchBox"
        Me.txtSearchBox.Size = New System.Drawing.Size(170, 22)
        Me.btnSearch.Location = New System.Drawing.Point(185, 19)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(55, 24)
        Me.btnSearch.Text = "検索"
        Me.Label1.Location = New System.Drawing.Point(10, 55)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 20)
        Me.Label1.Text = "標高"
        Me.txtAltitude.Location = New System.Drawing.Point(55, 52)
        Me.txtAltitude.Name = "txtAltitude"
        Me.txtAltitude.ReadOnly = True
        Me.txtAltitude.Size = New System.Drawing.Size(185, 22)
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolStripLatLon})
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.toolStripLatLon.Name = "toolStripLatLon"
        Me.toolStripLatLon.Text = "緯度: 経度:"
        '
        'ProgressBar
        '
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Visible = False
        '
        'Form1
        '
        Me.ClientSize = New System.Drawing.Size(1000, 700)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.KeyPreview = False
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "Form1"
        Me.Text = "今昔マップ3"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuClose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWeb As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuVersion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReadmetxtRToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents mnuEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuView As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuScaleVisible As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TabControl As System.Windows.Forms.TabControl
    Friend WithEvents TabPage0 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents mnuCrossCursorVisible As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuYearVisible As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMapFrameVisible As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuScreenLink As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbFourScreen As RadioButton
    Friend WithEvents rbTwoScreen As RadioButton
    Friend WithEvents rbOneScreeen As RadioButton
    Friend WithEvents mnuMapInformationVisible As ToolStripMenuItem
    Friend WithEvents mnuMarkJump As ToolStripMenuItem
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents mnuAddMark As ToolStripMenuItem
    Friend WithEvents mnuArrangeOtherScreen As ToolStripMenuItem
    Friend WithEvents mnuEditMark As ToolStripMenuItem
    Friend WithEvents mnuDeleteMark As ToolStripMenuItem
    Friend WithEvents mnuMarkVisible As ToolStripMenuItem
    Friend WithEvents 目印削除DToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 目印ファイルMToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents mnuOpenMarkFile As ToolStripMenuItem
    Friend WithEvents mnuSaveMarkFile As ToolStripMenuItem
    Friend WithEvents mnuSavePicture As ToolStripMenuItem
    Friend WithEvents mnuMapLegend As ToolStripMenuItem
    Friend WithEvents mnuPicInfo As ToolStripMenuItem
    Friend WithEvents mnuOption As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents mnuGraphic As ToolStripMenuItem
    Friend WithEvents mnuKmzFileOut As ToolStripMenuItem
    Friend WithEvents mnuOpenKML As ToolStripMenuItem
    Friend WithEvents mnuKMLView As ToolStripMenuItem
    Friend WithEvents gbContrast As GroupBox
    Friend WithEvents TrackBarContrast As TrackBar
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents toolStripLatLon As ToolStripStatusLabel
    Friend WithEvents btnSearch As Button
    Friend WithEvents txtSearchBox As TextBox
    Friend WithEvents txtAltitude As TextBox
    Friend WithEvents mnuHelpWeb As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As ToolStripSeparator
    Friend WithEvents mnuDataVersionCheck As ToolStripMenuItem
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Label1 As Label
    Friend WithEvents ProgressBar As ProgressBar
    Friend WithEvents mnuPicData As ToolStripMenuItem
    Friend WithEvents mnuPicFolder As ToolStripMenuItem
    Friend WithEvents mnuPicDataClear As ToolStripMenuItem
    Friend WithEvents mnuPictureInfo As ToolStripMenuItem
End Class
