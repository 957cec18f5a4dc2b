Partial Public Class Form1
    '目印

    ''' <summary>
    ''' 目印を旗の記号と名前で描く。旗竿の根元が目印の位置。
    ''' </summary>
    Private Sub Mark_Print(ByRef g As Graphics, ByRef ScrData As Screen_info)
        ' The font, pen and brushes are created once for all marks and released after the loop.
        Dim MarkFont As New Font(My.Settings.Font, My.Settings.MarkFontSize)
        Dim p1 As New Pen(Color.Black, 2)
        Dim brash As New SolidBrush(Color.Red)
        ' An alpha of 180 out of 255 makes the label backing partly see-through, so the map stays
        ' faintly visible under the name.
        Dim brashBack As New SolidBrush(Color.FromArgb(180, Color.White))
        Dim pole As Integer = 20 '旗竿の長さ
        Dim flag() As Point

        ' Only the first Mark_n entries are drawn, because slots from Mark_n on are spare or
        ' stale.
        For i As Integer = 0 To Mark_n - 1
            Dim P As Point = ScrData.getSxSy(MarkList(i).latlon.toPointF, MapData.Map)
            '旗
            g.DrawLine(p1, P.X, P.Y, P.X, P.Y - pole)
            ' The triangle starts at the pole top, points 12 px right and 5 px down, then returns
            ' to the pole 10 px down; for P=(100,200) it is (100,180),(112,185),(100,190).
            flag = {New Point(P.X, P.Y - pole), New Point(P.X + 12, P.Y - pole + 5), New Point(P.X, P.Y - pole + 10)}
            g.FillPolygon(brash, flag)
            g.DrawPolygon(Pens.Black, flag)
            ' The 6 px black dot is centred on P, the exact mark position.
            g.FillEllipse(Brushes.Black, P.X - 3, P.Y - 3, 6, 6)
            '名前（旗の右、読みやすいように白い下地を敷く）
            Dim sz As SizeF = g.MeasureString(MarkList(i).name, MarkFont)
            ' The label starts 2 px past the flag tip at +12, level with the pole top.
            Dim TP As New PointF(P.X + 14, P.Y - pole)
            g.FillRectangle(brashBack, TP.X, TP.Y, sz.Width, sz.Height)
            g.DrawString(MarkList(i).name, MarkFont, Brushes.Black, TP)
        Next

        brashBack.Dispose()
        brash.Dispose()
        p1.Dispose()
        MarkFont.Dispose()
    End Sub

    ''' <summary>
    ''' 目印ファイル(.kmk)を読み込み、MarkList/Mark_nをファイルの目印に置き換える。
    ''' 1行に1つ、名前・緯度・経度をタブ区切りで書いたUTF-8のテキスト。
    ''' 読めない場合、正しくない行がある場合はメッセージを出してFalseを返す（目印はそのまま）。
    ''' </summary>
    Private Function ReadMarkFile(ByVal FileName As String) As Boolean
        Dim lines() As String
        Try
            lines = IO.File.ReadAllLines(FileName, System.Text.Encoding.UTF8)
        Catch ex As Exception
            MsgBox(FileName & "を読み込めませんでした。" & vbCrLf & ex.Message, vbExclamation)
            Return False
        End Try

        ' The array is sized for the worst case, every line a mark, plus one slot.
        Dim ml(lines.Length) As Mark_Info
        Dim n As Integer = 0
        ' The invariant culture makes "." the decimal point whatever the system locale, matching
        ' saveMarkFile.
        Dim inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        For i As Integer = 0 To lines.Length - 1
            ' Blank lines are skipped, but i still counts them, so the line number in the error
            ' message matches the file.
            If lines(i) = "" Then Continue For
            Dim s() As String = lines(i).Split(vbTab)
            Dim lat As Single, lon As Single
            ' Latitude and longitude are the last two fields, so a tab in a name does not shift them.
            If s.Length < 3 OrElse
                Single.TryParse(s(s.Length - 2), Globalization.NumberStyles.Float, inv, lat) = False OrElse
                Single.TryParse(s(s.Length - 1), Globalization.NumberStyles.Float, inv, lon) = False Then
                MsgBox(FileName & "の" & (i + 1).ToString & "行目が目印の形式ではありません。", vbExclamation)
                Return False
            End If
            ' All fields before the last two are rejoined with tabs, so
            ' "A<tab>B<tab>35.6<tab>139.7" gives the name "A<tab>B".
            ml(n).name = String.Join(vbTab, s, 0, s.Length - 2)
            ml(n).latlon = New strLatLon(lat, lon)
            n += 1
        Next

        ' Like the start-up list, one spare slot remains after the marks in use.
        ReDim Preserve ml(n)
        ' The marks are replaced only after every line has parsed.
        MarkList = ml
        Mark_n = n
        Return True
    End Function

    ''' <summary>
    ''' 目印を目印ファイル(.kmk)に書き出す。書けない場合はメッセージを出してFalseを返す。
    ''' </summary>
    Private Function saveMarkFile(ByVal FileName As String) As Boolean
        ' When Mark_n is 0, this gives an empty array and an empty file is written.
        Dim lines(Mark_n - 1) As String
        Dim inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        For i As Integer = 0 To Mark_n - 1
            ' "R" keeps every digit of the Single, so the file reads back to the same point.
            lines(i) = MarkList(i).name & vbTab & MarkList(i).latlon.Latitude.ToString("R", inv) & vbTab & MarkList(i).latlon.Longitude.ToString("R", inv)
        Next
        Try
            ' UTF8Encoding(False) writes no byte order mark; ReadMarkFile reads the file either
            ' way.
            IO.File.WriteAllLines(FileName, lines, New System.Text.UTF8Encoding(False))
        Catch ex As Exception
            MsgBox(FileName & "に保存できませんでした。" & vbCrLf & ex.Message, vbExclamation)
            Return False
        End Try
        Return True
    End Function
End Class
