Imports System.IO
Imports System.Text

''' <summary>
''' 写真: the photo folder menu, markers, thumbnails, the photo window, the info list and clear.
''' The test JPEGs are made here: a Bitmap saved as JPEG with an Exif APP1 segment written in.
''' </summary>
Public Class PhotoTests

    ''' <summary>Byte order of the Exif block MakeJpeg writes: "MM" (big-endian) when True, else "II".</summary>
    Private Shared BigEndian As Boolean

    ''' <summary>A number's little-endian bytes, reversed for a big-endian block.</summary>
    Private Shared Function Num(b As Byte()) As Byte()
        ' Array.Reverse turns b around in place. Every caller passes a fresh array from
        ' BitConverter.GetBytes, so nothing shared is changed. The little-endian bytes become
        ' big-endian only on a little-endian machine.
        If BigEndian Then Array.Reverse(b)
        Return b
    End Function

    ''' <summary>One TIFF directory at offset start: entries {tag, type, count, bytes}, long values after it.</summary>
    Private Shared Function Ifd(start As Integer, entries As Object()()) As Byte()
        Dim ms As New MemoryStream, w As New BinaryWriter(ms), extra As New MemoryStream
        ' Values longer than 4 bytes are stored after the directory. The directory takes a 2-byte
        ' count, 12 bytes per entry and a 4-byte next-directory offset. Seven GPS entries at
        ' offset 8 therefore start their data at 8+2+84+4 = 98. All offsets count from the start
        ' of the TIFF header.
        Dim dataPos As Integer = start + 2 + 12 * entries.Length + 4
        w.Write(CShort(entries.Length))
        For Each e In entries
            Dim d As Byte() = e(3)
            w.Write(Num(BitConverter.GetBytes(CUShort(e(0))))) : w.Write(Num(BitConverter.GetBytes(CShort(e(1))))) : w.Write(Num(BitConverter.GetBytes(CInt(e(2)))))
            ' Values of up to 4 bytes sit inline, padded with zeros on the right. A 2-byte SHORT
            ' thus stays left-aligned in both byte orders.
            If d.Length <= 4 Then
                w.Write(d) : w.Write(New Byte(3 - d.Length) {})
            Else
                ' Longer values get an offset in the entry and are appended to extra. dataPos then
                ' advances so that the next long value follows directly.
                w.Write(Num(BitConverter.GetBytes(dataPos))) : extra.Write(d, 0, d.Length) : dataPos += d.Length
            End If
        Next
        ' Writes Integer 0 as four zero bytes: no next directory. The same bytes serve either byte
        ' order.
        w.Write(0)
        w.Write(extra.ToArray())
        Return ms.ToArray()
    End Function

    Private Shared Function Asc0(s As String) As Object()
        ' The count includes the terminating NUL, so "N" gives count 2 and stays inline. The
        ' 19-character timestamp gives 20 bytes and goes out of line.
        Dim b = Encoding.ASCII.GetBytes(s & vbNullChar)
        Return {b.Length, b}
    End Function

    Private Shared Function Rat(ParamArray v() As Integer) As Byte()
        Dim ms As New MemoryStream, w As New BinaryWriter(ms)
        ' Each value becomes a RATIONAL: numerator x over denominator 1, eight bytes in all. Both
        ' halves are swapped for a big-endian block, so Rat(35, 40, 48) gives 24 bytes.
        For Each x In v : w.Write(Num(BitConverter.GetBytes(x))) : w.Write(Num(BitConverter.GetBytes(1))) : Next
        Return ms.ToArray()
    End Function

    ''' <summary>
    ''' A 64x48 JPEG of one colour. lat/lon in whole seconds (Nothing = no GPS), dir -1 = none.
    ''' </summary>
    Private Shared Sub MakeJpeg(path As String, col As Color, latSec As Integer?, lonSec As Integer?, dir As Integer, orientation As Short, Optional bigEndianExif As Boolean = False)
        ' Sets the shared flag before any Num call in this sub, because Num reads it.
        BigEndian = bigEndianExif
        Dim jpg As Byte()
        ' The Bitmap is saved as JPEG in memory. Its first two bytes, the SOI marker, are split
        ' off later so the APP1 segment can go right after them.
        Using bm As New Bitmap(64, 48), g = Graphics.FromImage(bm), ms As New MemoryStream
            g.Clear(col)
            bm.Save(ms, Imaging.ImageFormat.Jpeg)
            jpg = ms.ToArray()
        End Using
        Dim gpsList As New List(Of Object())
        ' The standard GPS tags are 1/3 for N/E, 2/4 for degrees, minutes and seconds, 6 for
        ' altitude 12, and 16/17 for direction reference T and the direction. As an example,
        ' latSec 128448 gives 128448\3600 = 35, (128448\60) Mod 60 = 40 and 128448 Mod 60 = 48.
        ' Here \ binds tighter than Mod.
        If latSec.HasValue Then
            Dim n = Asc0("N"), e = Asc0("E")
            gpsList.Add({1, 2, n(0), n(1)})
            gpsList.Add({2, 5, 3, Rat(latSec.Value \ 3600, latSec.Value \ 60 Mod 60, latSec.Value Mod 60)})
            gpsList.Add({3, 2, e(0), e(1)})
            gpsList.Add({4, 5, 3, Rat(lonSec.Value \ 3600, lonSec.Value \ 60 Mod 60, lonSec.Value Mod 60)})
            gpsList.Add({6, 5, 1, Rat(12)})
            If dir >= 0 Then
                Dim t = Asc0("T")
                gpsList.Add({16, 2, t(0), t(1)})
                gpsList.Add({17, 5, 1, Rat(dir)})
            End If
        End If
        ' The GPS directory sits at 8, right after the 8-byte TIFF header. The Exif directory
        ' follows it, then IFD0. Each start is the previous start plus the previous block's
        ' length, which includes that block's out-of-line data.
        Dim gps = Ifd(8, gpsList.ToArray())
        Dim exifStart = 8 + gps.Length
        Dim tm = Asc0("2020:05:06 07:08:09")
        Dim ex = Ifd(exifStart, {New Object() {36867, 2, tm(0), tm(1)}})
        Dim ifd0Start = exifStart + ex.Length
        Dim mk = Asc0("Maker")
        ' IFD0 holds Make (271), Orientation (274, SHORT), the Exif directory pointer (34665) and
        ' the GPS pointer (34853). The GPS pointer always points to 8, even when that directory
        ' has zero entries.
        Dim ifd0 = Ifd(ifd0Start, {New Object() {271, 2, mk(0), mk(1)}, New Object() {274, 3, 1, Num(BitConverter.GetBytes(orientation))},
                                   New Object() {34665, 4, 1, Num(BitConverter.GetBytes(exifStart))}, New Object() {34853, 4, 1, Num(BitConverter.GetBytes(8))}})
        Using fs As New FileStream(path, FileMode.Create), w As New BinaryWriter(fs)
            ' The APP1 length covers its own 2 bytes, "Exif" with two NULs (6), the TIFF header
            ' (8) and the three directories. It leaves out the FFE1 marker and is written high
            ' byte first, as JPEG requires.
            Dim segLen = 2 + 6 + 8 + gps.Length + ex.Length + ifd0.Length
            w.Write(jpg, 0, 2)
            w.Write(New Byte() {&HFF, &HE1, CByte(segLen >> 8), CByte(segLen And 255)})
            w.Write(Encoding.ASCII.GetBytes("Exif" & vbNullChar & vbNullChar))
            ' The TIFF header is "MM",0,42 or "II",42,0, followed by the offset of IFD0.
            w.Write(If(BigEndian, New Byte() {77, 77, 0, 42}, New Byte() {73, 73, 42, 0})) : w.Write(Num(BitConverter.GetBytes(ifd0Start))) : w.Write(gps) : w.Write(ex) : w.Write(ifd0)
            ' Writes the rest of the Bitmap's own JPEG after the inserted segment.
            w.Write(jpg, 2, jpg.Length - 2)
        End Using
    End Sub

    Private Shared Function NewFolder() As String
        ' A fresh folder for each call, named by a GUID in "N" form (32 hex digits), so tests do
        ' not see each other's files.
        Dim d = Path.Combine(Path.GetTempPath(), "kjphoto_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(d)
        Return d
    End Function

    ''' <summary>Opens the photo folder menu, picks the folder and answers the count message.</summary>
    Private Shared Sub OpenPhotoFolder(f As kjmap3.Form1, folder As String)
        ' Puts the folder into the form's SelectedFolder field before the menu runs. The two
        ' queued answers are used in order: first the folder pick, then the count message.
        SetField(f, "SelectedFolder", folder)
        Answer(DialogResult.OK)  ' フォルダ選択
        Answer(DialogResult.OK)  ' 件数のメッセージ
        f.mnuPicFolder.PerformClick()
        Pump(300)
    End Sub

    ''' <summary>Closes the form and deletes the photo folder.</summary>
    Private Shared Sub CloseAndDelete(f As kjmap3.Form1, dir As String)
        f.Close()
        ' Loading hosts ProgressBar in a status strip item that is removed undisposed; Mono's
        ' finalizer of that item disposes the bar off the UI thread and fails at unload.
        f.ProgressBar.Dispose()
        ' Recursive delete removes the generated photos together with the folder.
        Directory.Delete(dir, True)
    End Sub

    Private Shared Function PaneImage(f As kjmap3.Form1) As Bitmap
        Return CType(CType(GetField(f, "picMap"), PictureBox())(0).Image, Bitmap)
    End Function

    <Fact>
    Public Sub PhotoFolder_MarkersThumbnailsWindowListAndClear()
        UI.Run(Sub()
                   Dim dir = NewFolder()
                   ' A and D stand on one point (A looks east, D has no direction), B lies NE of them.
                   Dim a = 35 * 3600 + 40 * 60 + 48, o = 139 * 3600 + 46 * 60 + 12
                   MakeJpeg(Path.Combine(dir, "a.jpg"), Color.Blue, a, o, 90, 6)
                   MakeJpeg(Path.Combine(dir, "d.JPEG"), Color.Green, a, o, -1, 1)
                   MakeJpeg(Path.Combine(dir, "b.jpg"), Color.Yellow, a + 30, o + 30, -1, 1)
                   MakeJpeg(Path.Combine(dir, "nogps.jpg"), Color.Gray, Nothing, Nothing, -1, 1)
                   File.WriteAllText(Path.Combine(dir, "broken.jpg"), "not a jpeg")
                   File.WriteAllText(Path.Combine(dir, "memo.txt"), "x")

                   Dim f = StartForm()
                   Try
                       Dim pane = CType(GetField(f, "picMap"), PictureBox())(0)
                       OpenPhotoFolder(f, dir)
                       ' Only a, d and b carry GPS tags. The count message must report 6 processed
                       ' files and 3 with position.
                       Assert.Contains(DialogTexts, Function(t) t.Contains("処理したJPEG/JPGファイル数:6") AndAlso t.Contains("位置情報付きの画像ファイル数:3"))
                       Assert.Equal(3, CInt(GetField(f, "pictureFileNum")))
                       Dim list = CType(GetField(f, "pictureFileList"), kjmap3.PictureFileListInfo())
                       Dim ia = Array.FindIndex(list, Function(p) Path.GetFileName(p.filename) = "a.jpg")
                       Dim id = Array.FindIndex(list, Function(p) Path.GetFileName(p.filename) = "d.JPEG")
                       ' Orientation 6 written into a.jpg must appear as rotation 1 in the form's
                       ' list.
                       Assert.Equal(1, list(ia).rotation)

                       ' The view is centred on the photos.
                       Dim scr = CType(GetField(f, "ScrData"), kjmap3.Screen_info())(0)
                       Dim c = scr.Get_CenterPoint()
                       ' Midpoint of A and B, with x as longitude and y as latitude. The view
                       ' centre must lie within a twentieth of the view's width and height of it.
                       Dim mid = kjmap3.spatial.Get_Converted_XY(New PointF((o + 15) / 3600.0F, (a + 15) / 3600.0F), CType(GetField(f, "MapData"), kjmap3.clsMapData).Map)
                       Assert.InRange(c.X, mid.X - scr.ScrView.Width / 20, mid.X + scr.ScrView.Width / 20)
                       Assert.InRange(c.Y, mid.Y - scr.ScrView.Height / 20, mid.Y + scr.ScrView.Height / 20)

                       ' Markers: A's red arrow and D's pink circle on the common point (the later file on top),
                       ' the arrow pointing east out of the circle, B's circle at its own place.
                       Dim sp = list(ia).ScreenPosition
                       Dim img = PaneImage(f)
                       ' A and D share the point, so either the red or the pink marker may be on
                       ' top. 16 pixels east must be red because A's direction is 90, and 16
                       ' pixels north must not be.
                       Assert.Contains(img.GetPixel(sp.X, sp.Y).ToArgb(), {Color.Red.ToArgb(), Color.LightPink.ToArgb()})
                       Assert.Equal(Color.Red.ToArgb(), img.GetPixel(sp.X + 16, sp.Y).ToArgb())
                       Assert.NotEqual(Color.Red.ToArgb(), img.GetPixel(sp.X, sp.Y - 16).ToArgb())
                       Dim sb = list(Array.FindIndex(list, Function(p) Path.GetFileName(p.filename) = "b.jpg")).ScreenPosition
                       Assert.Equal(Color.LightPink.ToArgb(), img.GetPixel(sb.X, sb.Y).ToArgb())

                       ' Hover on the common point: two thumbnails; the one whose label is lowest is in front.
                       CallPrivate(f, "picMap_MouseMove", pane, New MouseEventArgs(MouseButtons.None, 0, sp.X + 2, sp.Y, 0))
                       Dim boxes = CType(GetField(f, "picThumbnailBox"), PictureBox())
                       Dim labels = CType(GetField(f, "lblThumbnailTitle"), Label())
                       Assert.Equal(2, boxes.Length)
                       ' The label with the larger Top is the lower one on screen. It must have
                       ' the smaller child index, which in WinForms means it is drawn in front.
                       Dim low = If(labels(0).Top >= labels(1).Top, 0, 1)
                       Assert.True(pane.Controls.GetChildIndex(labels(low)) < pane.Controls.GetChildIndex(labels(1 - low)))

                       ' A click on each thumbnail opens the photo window with that photo, turned as Exif says.
                       Dim nearP = CType(GetField(f, "NearP"), Integer())
                       For t = 0 To 1
                           CallPrivate(f, "picThumbnail_click", boxes(t), EventArgs.Empty)
                           Pump(200)
                           Dim fn = Path.GetFileName(list(nearP(t)).filename)
                           Dim w = Application.OpenForms.OfType(Of kjmap3.frmPicture)().Single(Function(x) x.Text.StartsWith(fn))
                           Assert.Same(f, w.Owner)
                           Assert.False(w.Modal)
                           Assert.Contains(list(nearP(t)).Exif.time.ToString(), w.Text)
                           ' A has orientation 6, so its 64x48 image must be shown turned as 48x64
                           ' in a 450x600 client area. D keeps 64x48.
                           If nearP(t) = ia Then
                               Assert.Equal(New Size(48, 64), w.picPhoto.Image.Size)
                               Assert.Equal(New Size(450, 600), w.ClientSize)
                           Else
                               Assert.Equal(New Size(64, 48), w.picPhoto.Image.Size)
                           End If
                           w.Close()
                       Next

                       ' Moving off the markers removes the thumbnails.
                       CallPrivate(f, "picMap_MouseMove", pane, New MouseEventArgs(MouseButtons.None, 0, 1, 1, 0))
                       Assert.Null(GetField(f, "picThumbnailBox"))

                       ' The info list: one row per photo; missing direction shown as "-".
                       Dim rows As New List(Of String())
                       ' The queued callback runs when the info dialog opens. It copies every
                       ' row's cells and then closes the dialog with OK.
                       DialogAnswers.Enqueue(Sub(frm)
                                                 For Each it As ListViewItem In CType(frm, kjmap3.frmPictureInformation).lvPicture.Items
                                                     rows.Add(it.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text).ToArray())
                                                 Next
                                                 frm.DialogResult = DialogResult.OK
                                             End Sub)
                       f.mnuPictureInfo.PerformClick()
                       Assert.Equal(3, rows.Count)
                       Dim ra = rows.Single(Function(r) r(0) = "a.jpg")
                       ' The columns are name, time, latitude, longitude, direction, altitude,
                       ' maker and an empty last cell. The time is built with DateTime.ToString so
                       ' it follows the same culture rules.
                       Assert.Equal({"a.jpg", New DateTime(2020, 5, 6, 7, 8, 9).ToString(), "35.680000", "139.770000", "90", "12", "Maker", ""}, ra)
                       Assert.Equal("-", rows.Single(Function(r) r(0) = "d.JPEG")(4))

                       ' Clear (Yes): no photos, no markers.
                       Answer(DialogResult.Yes)
                       f.mnuPicDataClear.PerformClick()
                       Pump(200)
                       Assert.Equal(0, CInt(GetField(f, "pictureFileNum")))
                       img = PaneImage(f)
                       Assert.NotEqual(Color.LightPink.ToArgb(), img.GetPixel(sp.X, sp.Y).ToArgb())
                       Assert.NotEqual(Color.Red.ToArgb(), img.GetPixel(sp.X + 16, sp.Y).ToArgb())
                   Finally
                       CloseAndDelete(f, dir)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub FolderWithoutGeotaggedPhoto_GivesMessageAndKeepsView()
        UI.Run(Sub()
                   Dim dir = NewFolder()
                   MakeJpeg(Path.Combine(dir, "nogps.jpg"), Color.Gray, Nothing, Nothing, -1, 1)
                   Dim f = StartForm()
                   Try
                       Dim before = CType(GetField(f, "ScrData"), kjmap3.Screen_info())(0).ScrView
                       OpenPhotoFolder(f, dir)
                       Assert.Contains(DialogTexts, Function(t) t.Contains("位置情報付きの画像ファイルは見つかりませんでした。"))
                       Assert.Equal(0, CInt(GetField(f, "pictureFileNum")))
                       ' With no geotagged photo the view must not move.
                       Assert.Equal(before, CType(GetField(f, "ScrData"), kjmap3.Screen_info())(0).ScrView)
                       ' Clear with no photos only says so.
                       f.mnuPicDataClear.PerformClick()
                       Assert.Contains(DialogTexts, Function(t) t.Contains("写真画像がありません。"))
                   Finally
                       CloseAndDelete(f, dir)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub BigAndLittleEndianExifLandAtTheSamePoint()
        UI.Run(Sub()
                   Dim dir = NewFolder()
                   ' The same point and direction are written in II and MM order. Both must parse
                   ' to equal values, latitude and longitude to four decimals.
                   Dim a = 35 * 3600 + 40 * 60 + 52, o = 139 * 3600 + 46 * 60 + 2
                   MakeJpeg(Path.Combine(dir, "ii.jpg"), Color.Blue, a, o, 90, 6)
                   MakeJpeg(Path.Combine(dir, "mm.jpg"), Color.Blue, a, o, 90, 6, True)
                   Dim f = StartForm()
                   Try
                       OpenPhotoFolder(f, dir)
                       Assert.Equal(2, CInt(GetField(f, "pictureFileNum")))
                       For Each p In CType(GetField(f, "pictureFileList"), kjmap3.PictureFileListInfo()).Take(2)
                           Assert.Equal(a / 3600.0, p.Exif.LatLon.Latitude, 4)
                           Assert.Equal(o / 3600.0, p.Exif.LatLon.Longitude, 4)
                           Assert.Equal(90.0F, p.Exif.Direction)
                           Assert.Equal(12.0F, p.Exif.Altitude)
                           Assert.Equal(6S, p.Exif.Orientation)
                       Next
                   Finally
                       CloseAndDelete(f, dir)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub ClickedMarkerKeepsThumbnailsUntilTheNextClick()
        UI.Run(Sub()
                   Dim dir = NewFolder()
                   MakeJpeg(Path.Combine(dir, "a.jpg"), Color.Blue, 35 * 3600 + 40 * 60 + 48, 139 * 3600 + 46 * 60 + 12, -1, 1)
                   Dim f = StartForm()
                   Try
                       Dim pane = CType(GetField(f, "picMap"), PictureBox())(0)
                       ' MouseMove is sent without a button, and MouseDown/MouseUp with the left
                       ' button.
                       Dim mouse = Sub(handler As String, p As Point)
                                       CallPrivate(f, "picMap_" & handler, pane, New MouseEventArgs(If(handler = "MouseMove", MouseButtons.None, MouseButtons.Left), 1, p.X, p.Y, 0))
                                   End Sub
                       OpenPhotoFolder(f, dir)
                       Dim sp = CType(GetField(f, "pictureFileList"), kjmap3.PictureFileListInfo())(0).ScreenPosition
                       ' A move, down and up on the marker form a click without a drag, which
                       ' locks the thumbnails; picLockF is checked at the end.
                       mouse("MouseMove", sp)
                       mouse("MouseDown", sp)
                       mouse("MouseUp", sp)
                       ' Step by step from the marker across the gap to the edge of its thumbnail: it stays.
                       Dim box = CType(GetField(f, "picThumbnailBox"), PictureBox())(0)
                       Dim target As New Point(box.Left + box.Width \ 2, box.Top + box.Height \ 2)
                       ' Walks in 20 equal integer steps from the marker toward the thumbnail
                       ' centre, with i = 10 at the midpoint. It stops before any point inside the
                       ' box, so every move crosses only the gap. The same PictureBox must still
                       ' be there afterwards.
                       For i = 1 To 20
                           Dim p As New Point(sp.X + (target.X - sp.X) * i \ 20, sp.Y + (target.Y - sp.Y) * i \ 20)
                           If box.Bounds.Contains(p) Then Exit For
                           mouse("MouseMove", p)
                       Next
                       Assert.Same(box, CType(GetField(f, "picThumbnailBox"), PictureBox())(0))
                       CallPrivate(f, "picThumbnail_click", box, EventArgs.Empty)
                       Pump(200)
                       Application.OpenForms.OfType(Of kjmap3.frmPicture)().Single(Function(w) w.Text.StartsWith("a.jpg")).Close()
                       ' The next click on the map ends the lock and removes the thumbnails.
                       mouse("MouseDown", New Point(1, 1))
                       mouse("MouseUp", New Point(1, 1))
                       Assert.False(CBool(GetField(f, "picLockF")))
                       Assert.Null(GetField(f, "picThumbnailBox"))
                   Finally
                       CloseAndDelete(f, dir)
                   End Try
               End Sub)
    End Sub
End Class
