Option Strict On

Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents mnuPictureVisible As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Reads the title from the running assembly's AssemblyTitle attribute once, when the form
    ''' object is built; the assembly must carry that attribute, because GetCustomAttribute returns
    ''' Nothing otherwise and reading Title on it then throws during construction.
    ''' </summary>
    Public AppTitle As String = CType(Attribute.GetCustomAttribute(Reflection.Assembly.GetExecutingAssembly(), _
                                            GetType(Reflection.AssemblyTitleAttribute)) _
                                                    , Reflection.AssemblyTitleAttribute).Title

    Private mousePointingSituation As mousePointingSituations

    Private mouseDownPosition As Point

    Private picMapImageOperation As clsPictureBoxDragOrWheelImageChange

    Private MapData As clsMapData

    Private DatasetOrder() As String '読み込み順[2016.10.10]

    Private Dataset_n As Integer  '地図選択番号

    ''' <summary>
    ''' In Visual Basic a bound of 3 gives four slots, 0 through 3, so slot 0 is simply left unused.
    ''' </summary>
    Private ScrData(3) As Screen_info	'	1	,2	,3 の Index が使用される

    ''' <summary>
    ''' These control arrays are declared without a size and stay Nothing until they are given one
    ''' with ReDim, so no element may be touched before that.
    ''' </summary>
    Private picMap() As System.Windows.Forms.PictureBox
    Private Timer() As System.Windows.Forms.Timer


    Private cboMapDataSet() As ComboBoxEx		' 地図選択用のコンボボックス・テキストボックス

    Private cboMapDataSetAge() As ComboBoxEx		' 地図選択用のコンボボックス・テキストボックス(年代表示)

    Private gbKJmap() As System.Windows.Forms.GroupBox
    Private chkKjmapVisible() As System.Windows.Forms.CheckBox			'地図を表示するかしないかのチェックボックス
    Private chkKjmapTransparentFlag() As System.Windows.Forms.CheckBox  'サブスクリーンの透過のチェックボックス　 2012.02.22
    Private tracBarKjmap() As System.Windows.Forms.TrackBar				'透明度変更用　 2012.02.22
    Private lbTomei() As System.Windows.Forms.Label                     '透明　ラベル
    Private lbFuTomei() As System.Windows.Forms.Label					'不透明　ラベル


    Private picMapInformationa() As System.Windows.Forms.PictureBox	    '地図情報用のPictureBox
    Private PlusMinusButton() As System.Windows.Forms.Button			'拡大縮小用ボタン
    Private btnCommenary() As System.Windows.Forms.Button				'地図のコメンタリー表示用ボタン
    Private btnLegend() As System.Windows.Forms.Button					' 地図の凡例表示用ボタン

    Private lblFlash As Label
    Private TimeFlash As Timer                   ' フラッシュ用タイマー 2013.02.22
    Private DelayMovePrintTime As Timer 	    '印字の遅延描写タイマー 2013.02.23
    Private DelayMovePrintData As DelayMove_Info 'お気に入り地点の遅延印字用
    Private Separate_picMapWidth As Integer = 4		' 分割された画面の左端と次の始まりの右端の隙間


    Private _tabPageManager As TabPageManager

    ''' <summary>
    ''' The tile map service is created as a field initializer, which runs before the constructor
    ''' body, so it already exists when InitializeComponent runs.
    ''' </summary>
    Private TileMap As New clsTileMapService 'タイル地図サービス

    ' マウス座標処理 2021/02/09
    Private MouseInFlag As Boolean 'マウスカーソルの状態フラッグ(非表示)
    Private MouseLatLon As strLatLon '現在のマウスカーソルの座標記録 2021/02/09

    ' マーク関連
    Private MarkList() As Mark_Info
    Private Mark_n As Integer
    Private ClickLatLon As strLatLon
    Private NearMark As Integer


    Private LoadingCloseF As Boolean = False 'フォームロード中にクローズされた場合の処理

    Private DataFolder As String 'データフォルダ

    Private kjmapdataUrl As String 'データURL

    Private TileMapFolder As String 'タイル地図データ格納フォルダ

    Private LegendFolder As String '凡例データフォルダ


    '凡例用
    Private DrawDataArrayList As New ArrayList

    ''' <summary>
    ''' No table is created here, so the field is Nothing until one is assigned.
    ''' </summary>
    Private kjmapDataSet As System.Collections.Hashtable '凡例判定用データテーブル

    ' 写真マーカー
    Private picMarkerSize As Integer = 20

    ' 写真サムネイル
    Private thumbS As Integer = 200	' サムネイルの大きさ
    Private ThumbPrintMax As Integer = 50	' サムネイルの表示数

    Private pictureFileList() As PictureFileListInfo '画像データリスト
    Private pictureFileNum As Integer '画像データ数

    Private DirMarker() As Point	'ディレクションマーカーリスト

    Private PrintPictureThumbsIndex As Integer	' サムネイル表示開始インデックス

    Private picThumbnailBox() As PictureBox 	' サムネイルボックス

    Private lblThumbnailTitle() As Label 'タイトル表示

    ' 写真データボタン関連
    Private NearP() As Integer
    ''' <summary>
    ''' Starts at -1, which is never a valid array index, so it cannot refer to a real entry until a
    ''' file number is stored in it.
    ''' </summary>
    Private selectingFileNumber As Integer = -1
    Private SelectedFolder As String = "" 'パス名

    Private picLockF As Boolean = False ' 写真ロックフラグ

    ''' <summary>
    ''' Field initializers such as AppTitle and TileMap have already run when this body starts, and
    ''' InitializeComponent then builds the designer controls.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form is still disposed even if disposing the
        ' component container throws.
        Try
            ' When disposing is False, managed objects are left alone, and the check also covers a
            ' form whose designer never created the container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
