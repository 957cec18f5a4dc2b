' Stub server: stands in for the data, tile, legend, geocoding and elevation servers that the
' viewer talks to, so that the viewer can be run and tested without the outside network.
' The viewer reaches it as an HTTP proxy (http_proxy=http://127.0.0.1:PORT), so a request holds
' the whole address; a plain request (path and Host header) is handled the same way.
' Every answer is computed from the request and the files in DATA_DIR.
' Usage: mono StubServer.exe PORT DATA_DIR
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Globalization
Imports System.Net
Imports System.Security
Imports System.Text
Imports System.Text.RegularExpressions

Public Module StubServer

    Private DataDir As String
    Private ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
    Private ReadOnly Utf8 As New UTF8Encoding(False)
    Private ReadOnly DataFiles As String() = {"kjmapdata.js", "tilemapdata.xml", "dataversion.txt", "maplegend_list.txt"}
    Private ReadOnly TileRe As New Regex("^(.*)/(\d+)/(\d+)/(\d+)\.(png|jpg)$", RegexOptions.IgnoreCase)

    Public Function Main(args As String()) As Integer
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: StubServer.exe PORT DATA_DIR")
            Return 2
        End If
        DataDir = Path.GetFullPath(args(1))
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://*:" & args(0) & "/")
        listener.Start()
        Console.WriteLine("stub server on port " & args(0) & ", data " & DataDir)
        ' One request at a time: System.Drawing under Mono is not safe to draw from several threads.
        Do
            Handle(listener.GetContext())
        Loop
    End Function

    Private Sub Handle(state As Object)
        Dim ctx As HttpListenerContext = state
        Dim status = 500
        Try
            ' Unlike the public servers it stands in for, which answer any client, this stub
            ' refuses every client that is not on the loopback address, with 403.
            If Not IPAddress.IsLoopback(ctx.Request.RemoteEndPoint.Address) Then
                status = Send(ctx, 403, "text/plain", Utf8.GetBytes("loopback only"))
            Else
                status = Answer(ctx, RequestAddress(ctx.Request))
            End If
        Catch ex As Exception
            Console.Error.WriteLine(ex.ToString())
            Try
                Send(ctx, 500, "text/plain", Utf8.GetBytes(ex.Message))
            Catch
            End Try
        End Try
        Console.WriteLine(status & " " & ctx.Request.RawUrl)
    End Sub

    ' The whole address: absolute in the request line (proxy form), or path plus Host header.
    Private Function RequestAddress(req As HttpListenerRequest) As Uri
        Dim raw = req.RawUrl
        If raw.StartsWith("http://", StringComparison.OrdinalIgnoreCase) OrElse raw.StartsWith("https://", StringComparison.OrdinalIgnoreCase) Then
            Return New Uri(raw)
        End If
        Dim host = req.Headers("Host")
        If String.IsNullOrEmpty(host) Then host = "127.0.0.1"
        Return New Uri("http://" & host & raw)
    End Function

    Private Function Answer(ctx As HttpListenerContext, address As Uri) As Integer
        Dim urlPath = address.AbsolutePath
        Dim name = Uri.UnescapeDataString(urlPath.Substring(urlPath.LastIndexOf("/"c) + 1))
        Dim query = ParseQuery(address.Query)

        If DataFiles.Contains(name) Then
            Dim file = Path.Combine(DataDir, name)
            If Not IO.File.Exists(file) Then Return NotFound(ctx)
            Return Send(ctx, 200, ContentType(name), IO.File.ReadAllBytes(file))
        End If

        ' Any path ending in z/x/y.png or .jpg gets a freshly drawn 200 image, whatever the host,
        ' tile set or zoom, where a real tile server answers only for tiles it holds and gives 404
        ' for the rest.
        Dim m = TileRe.Match(urlPath)
        If m.Success Then
            Dim tileSet = m.Groups(1).Value.Trim("/"c)
            Dim jpeg = m.Groups(5).Value.ToLowerInvariant() = "jpg"
            Dim img = DrawTile(address.Host & "/" & tileSet, tileSet, CInt(m.Groups(2).Value), CInt(m.Groups(3).Value), CInt(m.Groups(4).Value), jpeg)
            Return Send(ctx, 200, If(jpeg, "image/jpeg", "image/png"), img)
        End If

        If urlPath.StartsWith("/legend/") Then
            Dim title = LegendTitle(name)
            If title Is Nothing Then Return NotFound(ctx)
            Dim jpeg = name.EndsWith(".jpg", StringComparison.OrdinalIgnoreCase)
            Return Send(ctx, 200, If(jpeg, "image/jpeg", "image/png"), DrawLegend(title, name, jpeg))
        End If

        If name = "simple_geocode.cgi" Then
            Return Send(ctx, 200, "text/xml; charset=UTF-8", Utf8.GetBytes(Geocode(Value(query, "addr"), Value(query, "series"))))
        End If

        If name = "getelevation.php" Then
            Return Send(ctx, 200, "application/json; charset=UTF-8", Utf8.GetBytes(Elevation(Value(query, "lat"), Value(query, "lon"))))
        End If

        Return NotFound(ctx)
    End Function

    Private Function ParseQuery(q As String) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        For Each part In q.TrimStart("?"c).Split("&"c)
            If part = "" Then Continue For
            Dim i = part.IndexOf("="c)
            Dim k = If(i < 0, part, part.Substring(0, i))
            Dim v = If(i < 0, "", part.Substring(i + 1))
            d(Uri.UnescapeDataString(k.Replace("+", " "))) = Uri.UnescapeDataString(v.Replace("+", " "))
        Next
        Return d
    End Function

    Private Function Value(d As Dictionary(Of String, String), key As String) As String
        Return If(d.ContainsKey(key), d(key), "")
    End Function

    Private Function ContentType(name As String) As String
        Select Case Path.GetExtension(name).ToLowerInvariant()
            Case ".js" : Return "application/javascript; charset=UTF-8"
            Case ".xml" : Return "text/xml; charset=UTF-8"
            Case Else : Return "text/plain; charset=UTF-8"
        End Select
    End Function

    Private Function NotFound(ctx As HttpListenerContext) As Integer
        Return Send(ctx, 404, "text/plain", Utf8.GetBytes("not found"))
    End Function

    Private Function Send(ctx As HttpListenerContext, status As Integer, type As String, body As Byte()) As Integer
        ctx.Response.StatusCode = status
        ctx.Response.ContentType = type
        ctx.Response.ContentLength64 = body.Length
        ctx.Response.OutputStream.Write(body, 0, body.Length)
        ctx.Response.OutputStream.Close()
        Return status
    End Function

    ' A stable hash (String.GetHashCode may differ between runs).
    Private Function Hash(s As String) As UInteger
        Dim h As UInteger = 2166136261UI
        For Each c In s
            h = CUInt((CULng(h Xor AscW(c)) * 16777619UL) And &HFFFFFFFFUL)
        Next
        Return h
    End Function

    Private Function Encode(bmp As Bitmap, jpeg As Boolean) As Byte()
        Using ms As New MemoryStream
            bmp.Save(ms, If(jpeg, ImageFormat.Jpeg, ImageFormat.Png))
            Return ms.ToArray()
        End Using
    End Function

    ' A 256x256 tile: colour from the tile set, the set and z/x/y written on it, a 64 px grid.
    Private Function DrawTile(hashKey As String, tileSet As String, z As Integer, x As Integer, y As Integer, jpeg As Boolean) As Byte()
        Dim h = Hash(hashKey)
        Dim back = Color.FromArgb(150 + CInt(h Mod 100UI), 150 + CInt((h >> 8) Mod 100UI), 150 + CInt((h >> 16) Mod 100UI))
        Using bmp As New Bitmap(256, 256), g = Graphics.FromImage(bmp)
            g.Clear(back)
            ' Only tile sets whose path contains "kjmap" get road and river lines; every other set
            ' is a plain coloured square with a grid, not map imagery.
            If tileSet.Contains("kjmap") Then DrawFeatures(g, h, z, x, y)
            Using gridPen As New Pen(Color.FromArgb(120, 60, 60, 60))
                For i = 64 To 192 Step 64
                    g.DrawLine(gridPen, i, 0, i, 255)
                    g.DrawLine(gridPen, 0, i, 255, i)
                Next
            End Using
            g.DrawRectangle(Pens.Black, 0, 0, 255, 255)
            Using f As New Font(FontFamily.GenericSansSerif, 11), tf As New Font(FontFamily.GenericSansSerif, 14, FontStyle.Bold)
                g.DrawString(tileSet, f, Brushes.Black, 4, 4)
                g.DrawString(z & "/" & x & "/" & y, tf, Brushes.Black, 4, 112)
            End Using
            Return Encode(bmp, jpeg)
        End Using
    End Function

    ' Pseudo map features (roads and a river) placed by the tile position and the tile set.
    Private Sub DrawFeatures(g As Graphics, h As UInteger, z As Integer, x As Integer, y As Integer)
        Dim rnd As New Random(CInt((h Xor CUInt((x * 73856093L Xor y * 19349663L Xor z * 83492791L) And &H7FFFFFFFL)) And &H7FFFFFFFUI))
        Using road As New Pen(Color.SaddleBrown, 3), river As New Pen(Color.SteelBlue, 6)
            For i = 1 To 2
                g.DrawLine(road, rnd.Next(256), 0, rnd.Next(256), 255)
                g.DrawLine(road, 0, rnd.Next(256), 255, rnd.Next(256))
            Next
            g.DrawBezier(river, 0, rnd.Next(256), rnd.Next(256), rnd.Next(256), rnd.Next(256), rnd.Next(256), 255, rnd.Next(256))
        End Using
    End Sub

    ' The title of a legend file named in maplegend_list.txt ("title,filename" lines), or Nothing.
    Private Function LegendTitle(fileName As String) As String
        Dim list = Path.Combine(DataDir, "maplegend_list.txt")
        If Not IO.File.Exists(list) Then Return Nothing
        For Each line In IO.File.ReadAllLines(list, Utf8)
            Dim i = line.LastIndexOf(","c)
            If i > 0 AndAlso line.Substring(i + 1).Trim() = fileName Then Return line.Substring(0, i).Trim()
        Next
        Return Nothing
    End Function

    Private Function DrawLegend(title As String, fileName As String, jpeg As Boolean) As Byte()
        Dim labels = {"道路", "鉄道", "河川・水部", "建物", "田", "林"}
        Dim rnd As New Random(CInt(Hash(fileName) And &H7FFFFFFFUI))
        Using bmp As New Bitmap(300, 400), g = Graphics.FromImage(bmp)
            g.Clear(Color.White)
            g.DrawRectangle(Pens.Black, 0, 0, 299, 399)
            Using tf As New Font(FontFamily.GenericSansSerif, 13, FontStyle.Bold), f As New Font(FontFamily.GenericSansSerif, 11)
                g.DrawString(title, tf, Brushes.Black, 10, 10)
                For i = 0 To labels.Length - 1
                    Dim c = Color.FromArgb(40 + rnd.Next(200), 40 + rnd.Next(200), 40 + rnd.Next(200))
                    Dim top = 50 + i * 55
                    Using b As New SolidBrush(c)
                        g.FillRectangle(b, 20, top, 60, 36)
                    End Using
                    g.DrawRectangle(Pens.Black, 20, top, 60, 36)
                    g.DrawString(labels(i), f, Brushes.Black, 95, top + 8)
                Next
            End Using
            Return Encode(bmp, jpeg)
        End Using
    End Function

    ' Candidates of the series from every gazetteer file whose name contains the key.
    Private Function Geocode(key As String, series As String) As String
        Dim sb As New StringBuilder
        sb.Append("<?xml version=""1.0"" encoding=""UTF-8""?>" & vbLf)
        sb.Append("<results><query>" & SecurityElement.Escape(key) & "</query>")
        Dim dir = Path.Combine(DataDir, "gazetteer")
        If IO.Directory.Exists(dir) Then
            Dim files = IO.Directory.GetFiles(dir, "*.txt").OrderBy(Function(f) f, StringComparer.Ordinal)
            For Each file In files
                Dim place = Path.GetFileNameWithoutExtension(file)
                If Not place.Contains(key) Then Continue For
                For Each line In IO.File.ReadAllLines(file, Utf8)
                    Dim p = line.Split(","c)
                    If p.Length < 3 OrElse p(0).Trim() <> series Then Continue For
                    Dim lat = Double.Parse(p(1).Trim(), Inv)
                    Dim lon = Double.Parse(p(2).Trim(), Inv)
                    sb.Append("<candidate><address>" & SecurityElement.Escape(place) & "</address>")
                    sb.Append("<longitude>" & lon.ToString(Inv) & "</longitude><latitude>" & lat.ToString(Inv) & "</latitude></candidate>")
                Next
            Next
        End If
        sb.Append("</results>")
        Return sb.ToString()
    End Function

    ' Height bilinearly interpolated from elevation_grid.txt, or dashes outside the grid.
    Private Function Elevation(latText As String, lonText As String) As String
        Const Outside = "{""elevation"":""-----"",""hsrc"":""-----""}"
        Dim lat, lon As Double
        If Not Double.TryParse(latText, NumberStyles.Float, Inv, lat) OrElse Not Double.TryParse(lonText, NumberStyles.Float, Inv, lon) Then Return Outside
        Dim lines = IO.File.ReadAllLines(Path.Combine(DataDir, "elevation_grid.txt")).Where(Function(l) l.Trim() <> "").ToArray()
        Dim head = lines(0).Split(","c).Select(Function(s) Double.Parse(s.Trim(), Inv)).ToArray()
        Dim lat0 = head(0), lon0 = head(1), dlat = head(2), dlon = head(3)
        Dim rows = CInt(head(4)), cols = CInt(head(5))
        Dim fr = (lat - lat0) / dlat, fc = (lon - lon0) / dlon
        If fr < 0 OrElse fc < 0 OrElse fr > rows - 1 OrElse fc > cols - 1 Then Return Outside
        Dim r0 = Math.Min(CInt(Math.Floor(fr)), rows - 2), c0 = Math.Min(CInt(Math.Floor(fc)), cols - 2)
        Dim tr = fr - r0, tc = fc - c0
        Dim hgt = Function(r As Integer, c As Integer) Double.Parse(lines(1 + r).Split(","c)(c).Trim(), Inv)
        Dim v = (hgt(r0, c0) * (1 - tc) + hgt(r0, c0 + 1) * tc) * (1 - tr) + (hgt(r0 + 1, c0) * (1 - tc) + hgt(r0 + 1, c0 + 1) * tc) * tr
        ' The source field is the fixed text "stub grid" here, where the real elevation service
        ' names the data source the height came from.
        Return "{""elevation"":" & Math.Round(v, 1, MidpointRounding.AwayFromZero).ToString("0.0", Inv) & ",""hsrc"":""stub grid""}"
    End Function

End Module
