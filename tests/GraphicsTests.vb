Imports System.IO
Imports System.IO.Compression
Imports kjmap3

''' <summary>
''' KML/KMZ/GPXの図形、KMZ出力
''' </summary>
Public Class GraphicsTests
    ' 点（スタイル無し）、線（インラインStyle）、穴あきポリゴン（styleUrl）をフォルダに入れたKML
    Private Const KmlText As String =
"<?xml version=""1.0"" encoding=""UTF-8""?>
<kml xmlns=""http://www.opengis.net/kml/2.2""><Document>
<Style id=""pg""><LineStyle><color>ff00ff00</color><width>3</width></LineStyle><PolyStyle><color>800000ff</color><fill>0</fill></PolyStyle></Style>
<Folder><name>フォルダA</name>
<Placemark><name>点</name><description>説明</description><Point><coordinates>139.70,35.68,0</coordinates></Point></Placemark>
<Placemark><name>線</name><Style><LineStyle><color>ff0000ff</color><width>2</width></LineStyle></Style>
<LineString><coordinates>139.60,35.60 139.80,35.70
 139.70,35.75</coordinates></LineString></Placemark>
<Placemark><name>面</name><styleUrl>#pg</styleUrl><Polygon>
<outerBoundaryIs><LinearRing><coordinates>139.6,35.6 139.8,35.6 139.8,35.8 139.6,35.6</coordinates></LinearRing></outerBoundaryIs>
<innerBoundaryIs><LinearRing><coordinates>139.7,35.65 139.75,35.65 139.75,35.7 139.7,35.65</coordinates></LinearRing></innerBoundaryIs>
</Polygon></Placemark>
</Folder></Document></kml>"

    ''' <summary>
    ''' One track with two trkseg elements of three and two points; GpxGivesOneLinePerSegment
    ''' expects them as two separate line items.
    ''' </summary>
    Private Const GpxText As String =
"<?xml version=""1.0""?><gpx version=""1.1"" xmlns=""http://www.topografix.com/GPX/1/1""><trk>
<trkseg><trkpt lat=""35.1"" lon=""139.1""/><trkpt lat=""35.2"" lon=""139.2""/><trkpt lat=""35.3"" lon=""139.3""/></trkseg>
<trkseg><trkpt lat=""36.1"" lon=""140.1""/><trkpt lat=""36.2"" lon=""140.2""/></trkseg>
</trk></gpx>"

    Private Shared Function TempDir() As String
        ' Each call makes a new GUID-named folder, so tests do not share files; the tests delete
        ' it when done.
        Dim d As String = Path.Combine(Path.GetTempPath, "graphics_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(d)
        Return d
    End Function

    Private Shared Function WriteFile(dir As String, name As String, text As String) As String
        Dim p As String = Path.Combine(dir, name)
        ' WriteAllText writes UTF-8 without a BOM, so the Japanese names are stored as the UTF-8
        ' that KmlText declares.
        File.WriteAllText(p, text)
        Return p
    End Function

    Private Shared Function WriteKmz(dir As String) As String
        Dim p As String = Path.Combine(dir, "graphics_test.kmz")
        ' The KMZ is a zip whose one entry, doc.kml, holds KmlText, so CheckKmlData applies
        ' unchanged. The writer is closed before the archive, so the entry is complete when the
        ' zip is written.
        Using zip As ZipArchive = ZipFile.Open(p, ZipArchiveMode.Create)
            Using w As New StreamWriter(zip.CreateEntry("doc.kml").Open)
                w.Write(KmlText)
            End Using
        End Using
        Return p
    End Function

    Private Shared Sub CheckKmlData(d() As kjmap_DrawData_Info)
        ' Items come in document order: point, line, polygon, all from inside the folder.
        Assert.Equal(3, d.Length)
        ' 点: スタイル無しは白線幅1、塗り・輪郭あり
        Assert.Equal(enmShape.PointShape, d(0).shape)
        Assert.Equal("点", d(0).name)
        Assert.Equal("説明", d(0).description)
        Assert.Equal("フォルダA", d(0).Folder)
        ' KML coordinates are longitude,latitude,altitude: 139.70,35.68,0 gives latitude 35.68 and
        ' longitude 139.7.
        Assert.Equal(35.68F, d(0).linePoint(0).Point(0).Latitude)
        Assert.Equal(139.7F, d(0).linePoint(0).Point(0).Longitude)
        Assert.Equal(Color.White.ToArgb, d(0).LineStyle.color.ToArgb)
        Assert.Equal(1.0F, d(0).LineStyle.Width)
        Assert.True(d(0).PolyStyle.fill And d(0).PolyStyle.outline)
        ' 線: インラインStyle（aabbggrrなのでff0000ffは赤）、改行をまたぐ座標、範囲
        Assert.Equal(enmShape.LineShape, d(1).shape)
        Assert.Equal(1, d(1).numofLine)
        Assert.Equal(3, d(1).linePoint(0).Point.Length)
        Assert.Equal(35.75F, d(1).linePoint(0).Point(2).Latitude)
        Assert.Equal(Color.Red.ToArgb, d(1).LineStyle.color.ToArgb)
        Assert.Equal(2.0F, d(1).LineStyle.Width)
        ' Rect is the bounding box of the three points: north 35.75, west 139.6, south 35.6 and
        ' east 139.8.
        Assert.Equal(35.75F, d(1).Rect.NorthWest.Latitude)
        Assert.Equal(139.6F, d(1).Rect.NorthWest.Longitude)
        Assert.Equal(35.6F, d(1).Rect.SouthEast.Latitude)
        Assert.Equal(139.8F, d(1).Rect.SouthEast.Longitude)
        ' 面: styleUrlのStyle、外周と穴、書かれていないoutlineは既定のTrue
        Assert.Equal(enmShape.PolygonShape, d(2).shape)
        ' The outer ring plus one hole gives two lines. The outer ring keeps its closing point, so
        ' it has 4 points; linePoint(1) is the hole, starting at 139.7,35.65.
        Assert.Equal(2, d(2).numofLine)
        Assert.Equal(4, d(2).linePoint(0).Point.Length)
        Assert.Equal(35.65F, d(2).linePoint(1).Point(0).Latitude)
        ' Read as aabbggrr, ff00ff00 is alpha ff, blue 00, green ff, red 00, which is Color.Lime;
        ' Color.Green would have green 128.
        Assert.Equal(Color.Lime.ToArgb, d(2).LineStyle.color.ToArgb)
        Assert.Equal(3.0F, d(2).LineStyle.Width)
        ' 800000ff gives alpha 80 hex = 128, blue 0, green 0 and red ff = 255.
        Assert.Equal(Color.FromArgb(128, 255, 0, 0).ToArgb, d(2).PolyStyle.color.ToArgb)
        ' The fill value of 0 in the pg style gives False.
        Assert.False(d(2).PolyStyle.fill)
        Assert.True(d(2).PolyStyle.outline)
    End Sub

    <Fact>
    Public Sub KmlAndKmzGiveShapesWithStyles()
        UI.Run(Sub()
                   Dim dir As String = TempDir()
                   Dim d() As kjmap_DrawData_Info = Nothing
                   ' Get_KMLFile fills d through its second argument and returns True on success.
                   Assert.True(New clsKML().Get_KMLFile(WriteFile(dir, "graphics_test.kml", KmlText), d))
                   CheckKmlData(d)
                   ' d is reset so that the second check cannot pass on the array from the first
                   ' read.
                   d = Nothing
                   ' The same document packed as a .kmz must give the same items.
                   Assert.True(New clsKML().Get_KMLFile(WriteKmz(dir), d))
                   CheckKmlData(d)
                   Directory.Delete(dir, True)
               End Sub)
    End Sub

    <Fact>
    Public Sub GpxGivesOneLinePerSegment()
        UI.Run(Sub()
                   Dim dir As String = TempDir()
                   Dim d() As kjmap_DrawData_Info = Nothing
                   Dim gpx As New clsGPX
                   Assert.True(gpx.Get_GPXFile(WriteFile(dir, "graphics_test.gpx", GpxText), d))
                   ' Two segments give two items, each a single line (numofLine 1), not one item
                   ' with two lines.
                   Assert.Equal(2, d.Length)
                   Assert.Equal(enmShape.LineShape, d(0).shape)
                   Assert.Equal(1, d(0).numofLine)
                   ' Assert.Equal compares the arrays element by element, so both the order and
                   ' the count of the points matter.
                   Assert.Equal({35.1F, 35.2F, 35.3F}, d(0).linePoint(0).Point.Select(Function(p) p.Latitude).ToArray)
                   Assert.Equal({139.1F, 139.2F, 139.3F}, d(0).linePoint(0).Point.Select(Function(p) p.Longitude).ToArray)
                   Assert.Equal({36.1F, 36.2F}, d(1).linePoint(0).Point.Select(Function(p) p.Latitude).ToArray)
                   ' 同じインスタンスで読み直しても前のファイルの線は残らない
                   Assert.True(gpx.Get_GPXFile(Path.Combine(dir, "graphics_test.gpx"), d))
                   Assert.Equal(2, d.Length)
                   Directory.Delete(dir, True)
               End Sub)
    End Sub

    <Fact>
    Public Sub BrokenFilesReturnFalseWithMessage()
        UI.Run(Sub()
                   Dim dir As String = TempDir()
                   Dim d() As kjmap_DrawData_Info = Nothing
                   ' Cleared so that the counts 1, 2 and 3 below count only the messages from
                   ' these three files; each failure must add exactly one.
                   UI.DialogTexts.Clear()
                   ' An unclosed Placemark makes the XML unreadable; the call must return False
                   ' rather than throw.
                   Assert.False(New clsKML().Get_KMLFile(WriteFile(dir, "graphics_bad.kml", "<kml><Placemark>"), d))
                   Assert.True(UI.WaitFor(Function() UI.DialogTexts.Count = 1))
                   ' zipでないkmz
                   Assert.False(New clsKML().Get_KMLFile(WriteFile(dir, "graphics_bad.kmz", "<kml/>"), d))
                   Assert.True(UI.WaitFor(Function() UI.DialogTexts.Count = 2))
                   ' The GPX text stops inside a trkpt element.
                   Assert.False(New clsGPX().Get_GPXFile(WriteFile(dir, "graphics_bad.gpx", "<gpx><trk><trkseg><trkpt lat=""1"""), d))
                   Assert.True(UI.WaitFor(Function() UI.DialogTexts.Count = 3))
                   Directory.Delete(dir, True)
               End Sub)
    End Sub

    Private Shared Function Pane0(f As Form1) As PictureBox
        ' picMap is read by field name, so renaming it in Form1 breaks these helpers; element 0 is
        ' the first pane.
        Return CType(UI.GetField(f, "picMap"), PictureBox())(0)
    End Function

    ''' <summary>"経度,緯度" of a screen point of pane 0.</summary>
    Private Shared Function CoordAt(f As Form1, x As Integer, y As Integer) As String
        Dim s As Screen_info = CType(UI.GetField(f, "ScrData"), Screen_info())(0)
        ' Converts the screen point to map coordinates through pane 0's Screen_info, then to
        ' longitude and latitude. InvariantCulture keeps a dot as the decimal sign, so the KML and
        ' GPX text parses in any locale.
        Dim ll As PointF = spatial.Get_Reverse_XY(s.getSRXY(New Point(x, y)), CType(UI.GetField(f, "MapData"), clsMapData).Map)
        Return ll.X.ToString(Globalization.CultureInfo.InvariantCulture) & "," & ll.Y.ToString(Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Shared Function PixelAt(f As Form1, x As Integer, y As Integer) As Integer
        ' Reads the pixel from the pane's Image bitmap, the drawn map, not from the screen.
        Return CType(Pane0(f).Image, Bitmap).GetPixel(x, y).ToArgb
    End Function

    <Fact>
    Public Sub DroppedFilesDrawn_VisibilityCheckHidesOne()
        UI.Run(Sub()
                   Dim f = UI.StartForm()
                   Dim dir As String = TempDir()
                   Try
                       Dim pic As PictureBox = Pane0(f)
                       ' The check points are offsets from the pane centre, so the test does not
                       ' depend on the pane size.
                       Dim cx As Integer = pic.Width \ 2, cy As Integer = pic.Height \ 2
                       ' 点は中心の右上、塗りありの面（黄）は右下、GPXの横線は左上
                       Dim kml As String = WriteFile(dir, "graphics_form.kml",
                           "<kml xmlns=""http://www.opengis.net/kml/2.2""><Document><Style id=""y""><PolyStyle><color>ff00ffff</color></PolyStyle></Style>" &
                           "<Placemark><Point><coordinates>" & CoordAt(f, cx + 30, cy - 30) & "</coordinates></Point></Placemark>" &
                           "<Placemark><styleUrl>#y</styleUrl><Polygon><outerBoundaryIs><LinearRing><coordinates>" &
                           CoordAt(f, cx + 20, cy + 20) & " " & CoordAt(f, cx + 60, cy + 20) & " " & CoordAt(f, cx + 60, cy + 60) & " " & CoordAt(f, cx + 20, cy + 60) &
                           "</coordinates></LinearRing></outerBoundaryIs></Polygon></Placemark></Document></kml>")
                       ' The track runs along row cy - 40 from cx - 80 to cx - 20, so the pixel
                       ' (cx - 50, cy - 40) lies on it.
                       Dim lat As String = CoordAt(f, 0, cy - 40).Split(","c)(1)
                       Dim gpx As String = WriteFile(dir, "graphics_form.gpx",
                           "<gpx><trk><trkseg><trkpt lat=""" & lat & """ lon=""" & CoordAt(f, cx - 80, 0).Split(","c)(0) & """/>" &
                           "<trkpt lat=""" & lat & """ lon=""" & CoordAt(f, cx - 20, 0).Split(","c)(0) & """/></trkseg></trk></gpx>")
                       ' オプションの点・GPXの描き方
                       With kjmap3.My.MySettings.Default
                           .kmlPointShape = 1
                           .kmlPointSize = 12
                           .kmlPointInnerColor = Color.Red
                           .gpxLineColor = Color.Blue
                           .gpxLineWidth = 3
                       End With
                       Dim pointC As Integer = Color.Red.ToArgb
                       Dim gpxC As Integer = Color.Blue.ToArgb
                       ' None of the three check pixels has its colour yet, so the checks after
                       ' loading show that the drawing did it.
                       Assert.NotEqual(pointC, PixelAt(f, cx + 30, cy - 30))
                       Assert.NotEqual(Color.Yellow.ToArgb, PixelAt(f, cx + 40, cy + 40))
                       Assert.NotEqual(gpxC, PixelAt(f, cx - 50, cy - 40))

                       ' The private drop handler is called by name with the two paths; renaming
                       ' it in Form1 breaks the test.
                       UI.CallPrivate(f, "sortDragDropFiles", New String() {kml, gpx}, 0)
                       Assert.Equal(pointC, PixelAt(f, cx + 30, cy - 30))
                       ' The polygon spans cx + 20 to cx + 60, so (cx + 40, cy + 40) is its
                       ' middle; ff00ffff read as aabbggrr has red ff and green ff, which is
                       ' Color.Yellow.
                       Assert.Equal(Color.Yellow.ToArgb, PixelAt(f, cx + 40, cy + 40))
                       Assert.Equal(gpxC, PixelAt(f, cx - 50, cy - 40))

                       ' GPXが先に読まれて項目0。緯度経度をクリップボードへ出し、チェックを外してOK
                       UI.DialogAnswers.Enqueue(Sub(w)
                                                    Dim d As frmDrawData = CType(w, frmDrawData)
                                                    ' Selects the GPX item. BeginInvoke posts the clicks
                                                    ' to the dialog's message queue, so they run after
                                                    ' this handler returns.
                                                    d.chkFileList.SelectedIndex = 0
                                                    d.BeginInvoke(Sub()
                                                                      d.Button1.PerformClick()
                                                                      d.chkFileList.SetItemChecked(0, False)
                                                                      d.btnOK.PerformClick()
                                                                  End Sub)
                                                End Sub)
                       f.mnuKMLView.PerformClick()
                       ' Both points of the track, the last one too.
                       Dim lons() As String = Clipboard.GetText().Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
                       Assert.Equal(4, lons.Length)
                       Assert.Equal(lat, lons(3).Split(vbTab)(0))
                       ' Unchecking hides only the GPX file: the track pixel loses its blue while
                       ' the KML point stays red.
                       Assert.NotEqual(gpxC, PixelAt(f, cx - 50, cy - 40))
                       Assert.Equal(pointC, PixelAt(f, cx + 30, cy - 30))
                   Finally
                       ' Runs even when an assertion fails, so the form is closed and the folder
                       ' is removed.
                       f.Close()
                       Directory.Delete(dir, True)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub KmzExport_OneScreenWritesOverlays_TwoScreensRefused()
        UI.Run(Sub()
                   Dim f = UI.StartForm()
                   Dim dir As String = TempDir()
                   Try
                       ' Export needs one-screen mode; the second half of the test checks the
                       ' refusal in two-screen mode.
                       f.rbOneScreeen.Checked = True
                       UI.Pump(500)
                       Dim kmz As String = Path.Combine(dir, "graphics_out.kmz")
                       ' These lists are filled inside the dialog handler and read after the menu
                       ' click returns.
                       Dim ages As New List(Of String), checkedIdx As New List(Of Integer)
                       UI.DialogAnswers.Enqueue(Sub(w)
                                                    Dim d As frmKMZfileOut = CType(w, frmKMZfileOut)
                                                    d.FileSelector.Path = kmz
                                                    ' Ages 1 and 2 are unchecked and the rest is
                                                    ' recorded as found, so the test does not depend on
                                                    ' how many ages exist or which start checked.
                                                    d.chkDataAge.SetItemChecked(1, False)
                                                    d.chkDataAge.SetItemChecked(2, False)
                                                    For i As Integer = 0 To d.chkDataAge.Items.Count - 1
                                                        ages.Add(CStr(d.chkDataAge.Items(i)))
                                                        If d.chkDataAge.GetItemChecked(i) Then checkedIdx.Add(i)
                                                    Next
                                                    d.BeginInvoke(Sub() d.btnOK.PerformClick())
                                                End Sub)
                       UI.Answer(DialogResult.No)
                       f.mnuKmzFileOut.PerformClick()

                       Dim pic As PictureBox = Pane0(f)
                       Dim doc As New Xml.XmlDocument
                       Using zip As ZipArchive = ZipFile.OpenRead(kmz)
                           Dim names As New List(Of String) From {"doc.kml"}
                           ' The expected entries are doc.kml plus one graphics_out{i}.jpg per
                           ' checked index; for example, checked 0 and 3 give graphics_out0.jpg
                           ' and graphics_out3.jpg. Both lists are sorted because entry order is
                           ' not checked.
                           names.AddRange(checkedIdx.Select(Function(i) "graphics_out" & i & ".jpg"))
                           Assert.Equal(names.OrderBy(Function(n) n), zip.Entries.Select(Function(e) e.FullName).OrderBy(Function(n) n))
                           ' This needs age 0 to be checked; the overlay image must have the
                           ' pane's pixel size.
                           Using bm As New Bitmap(zip.GetEntry("graphics_out0.jpg").Open)
                               Assert.Equal(pic.Size, bm.Size)
                           End Using
                           Using st As Stream = zip.GetEntry("doc.kml").Open
                               doc.Load(st)
                           End Using
                       End Using
                       Dim ns As New Xml.XmlNamespaceManager(doc.NameTable)
                       ns.AddNamespace("k", "http://www.opengis.net/kml/2.2")
                       Dim ov As Xml.XmlNodeList = doc.SelectNodes("//k:GroundOverlay", ns)
                       ' There must be one GroundOverlay per checked age, in the order of
                       ' checkedIdx, as the loop below expects.
                       Assert.Equal(checkedIdx.Count, ov.Count)
                       Dim s As Screen_info = CType(UI.GetField(f, "ScrData"), Screen_info())(0)
                       Dim md As clsMapData = CType(UI.GetField(f, "MapData"), clsMapData)
                       For n As Integer = 0 To ov.Count - 1
                           Assert.Equal(ages(checkedIdx(n)), ov(n).SelectSingleNode("k:name", ns).InnerText)
                           Assert.Equal("graphics_out" & checkedIdx(n) & ".jpg", ov(n).SelectSingleNode("k:Icon/k:href", ns).InnerText)
                           Dim box As Xml.XmlNode = ov(n).SelectSingleNode("k:LatLonBox", ns)
                           ' Reads one LatLonBox child as a Single; XmlConvert uses the invariant
                           ' XML number format.
                           Dim v = Function(k As String) CSng(Xml.XmlConvert.ToDouble(box.SelectSingleNode("k:" & k, ns).InnerText))
                           ' 箱の北西・南東の角は画面の左上・右下
                           Dim nw As Point = s.getSxSy(New PointF(v("west"), v("north")), md.Map)
                           Dim se As Point = s.getSxSy(New PointF(v("east"), v("south")), md.Map)
                           ' One pixel either way allows for rounding through Single latitude and
                           ' longitude; the box must span the whole pane.
                           Assert.InRange(nw.X, -1, 1)
                           Assert.InRange(nw.Y, -1, 1)
                           Assert.InRange(se.X, pic.Width - 1, pic.Width + 1)
                           Assert.InRange(se.Y, pic.Height - 1, pic.Height + 1)
                       Next

                       ' The file is deleted first, so its absence below proves that nothing was
                       ' written in two-screen mode.
                       File.Delete(kmz)
                       f.rbTwoScreen.Checked = True
                       UI.DialogTexts.Clear()
                       f.mnuKmzFileOut.PerformClick()
                       ' The text is matched as a substring of any message shown.
                       Assert.Contains(UI.DialogTexts, Function(t) t.Contains("KMZファイル出力の際は1画面表示にして下さい。"))
                       Assert.False(File.Exists(kmz))
                   Finally
                       f.Close()
                       Directory.Delete(dir, True)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub AddingAFileInTheListKeepsTheSelectedFileDrawn()
        UI.Run(Sub()
                   Dim f = UI.StartForm()
                   Dim dir As String = TempDir()
                   Try
                       Dim pic As PictureBox = Pane0(f)
                       Dim cx As Integer = pic.Width \ 2, cy As Integer = pic.Height \ 2
                       ' One point at (cx + 30, cy - 30), drawn red by the settings below.
                       Dim kml As String = WriteFile(dir, "a.kml", "<kml xmlns=""http://www.opengis.net/kml/2.2""><Document><Placemark><Point><coordinates>" &
                                                     CoordAt(f, cx + 30, cy - 30) & "</coordinates></Point></Placemark></Document></kml>")
                       Dim gpx As String = WriteFile(dir, "b.gpx", GpxText)
                       With kjmap3.My.MySettings.Default
                           .kmlPointShape = 1
                           .kmlPointSize = 12
                           .kmlPointInnerColor = Color.Red
                       End With
                       ' 一覧でa.kmlを追加して選び、b.gpxを追加してOK
                       UI.DialogAnswers.Enqueue(Sub(w)
                                                    Dim d As frmDrawData = CType(w, frmDrawData)
                                                    d.BeginInvoke(Sub()
                                                                      ' Each path is given just before the Add click that
                                                                      ' should pick it.
                                                                      UI.AnswerFile(kml)
                                                                      d.btnAddFile.PerformClick()
                                                                      ' Selecting a.kml before the second add is the case
                                                                      ' under test: adding b.gpx must not stop a.kml from
                                                                      ' being drawn.
                                                                      d.chkFileList.SelectedIndex = 0
                                                                      UI.AnswerFile(gpx)
                                                                      d.btnAddFile.PerformClick()
                                                                      d.btnOK.PerformClick()
                                                                  End Sub)
                                                End Sub)
                       f.mnuKMLView.PerformClick()
                       ' Read by field name; both files must stay Visible.
                       Dim list As ArrayList = CType(UI.GetField(f, "DrawDataArrayList"), ArrayList)
                       Assert.Equal({True, True}, list.Cast(Of DrawData_Info).Select(Function(i) i.Visible))
                       ' The red point of a.kml is still drawn after OK.
                       Assert.Equal(Color.Red.ToArgb, PixelAt(f, cx + 30, cy - 30))
                   Finally
                       f.Close()
                       Directory.Delete(dir, True)
                   End Try
               End Sub)
    End Sub
End Class
