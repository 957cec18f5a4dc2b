''' <summary>
''' KML/KMZファイルの読み込み
''' </summary>
Public Class clsKML
    ''' <summary>
    ''' styleUrlで参照されるStyle/StyleMap（idをキーにする）
    ''' </summary>
    Private StyleList As Dictionary(Of String, System.Xml.XmlElement)

    ''' <summary>
    ''' KMLファイル、またはKMZファイル内のKMLを読み込み、Placemarkごとに図形データを作る
    ''' </summary>
    ''' <param name="FileName">kml/kmzファイル名</param>
    ''' <param name="Data">Placemark毎の図形データ</param>
    ''' <returns>読み込めなければMsgBoxを出してFalse</returns>
    Public Function Get_KMLFile(ByVal FileName As String, ByRef Data() As kjmap_DrawData_Info) As Boolean
        ' Data is assigned only at the end of the Try, so on any failure it is left unchanged
        ' while the message is shown and False is returned. A file with no usable Placemark yields
        ' an empty array and True.
        Dim xDoc As New System.Xml.XmlDocument
        Try
            ' UCase makes the extension check case-insensitive; anything that is not .kmz is
            ' parsed directly as XML.
            If UCase(System.IO.Path.GetExtension(FileName)) = ".KMZ" Then
                'KMZはzip。最初のkmlファイルが本体
                Using zip As System.IO.Compression.ZipArchive = System.IO.Compression.ZipFile.OpenRead(FileName)
                    Dim docEntry As System.IO.Compression.ZipArchiveEntry = Nothing
                    ' Entries are checked in archive order, and the first one with a .kml
                    ' extension in any folder is used. Other KML files in the archive are ignored.
                    For Each ent As System.IO.Compression.ZipArchiveEntry In zip.Entries
                        If UCase(System.IO.Path.GetExtension(ent.FullName)) = ".KML" Then
                            docEntry = ent
                            Exit For
                        End If
                    Next
                    If docEntry Is Nothing Then
                        ' Raised inside the Try, so it reaches the user through the same message
                        ' box as a parse error.
                        Throw New System.IO.InvalidDataException("KMZファイルの中にKMLファイルがありません。")
                    End If
                    Using st As System.IO.Stream = docEntry.Open
                        xDoc.Load(st)
                    End Using
                End Using
            Else
                xDoc.Load(FileName)
            End If

            'スタイルの一覧
            StyleList = New Dictionary(Of String, System.Xml.XmlElement)
            ' local-name() ignores the namespace and prefix, so KML with or without the standard
            ' namespace is read. StyleList is rebuilt on every call, and when two styles share an
            ' id the later one in document order wins.
            For Each node As System.Xml.XmlNode In xDoc.SelectNodes("//*[local-name()='Style' or local-name()='StyleMap'][@id]")
                StyleList(CType(node, System.Xml.XmlElement).GetAttribute("id")) = CType(node, System.Xml.XmlElement)
            Next

            Dim DataList As New List(Of kjmap_DrawData_Info)
            ' Placemarks are found at any depth, including inside Folder and Document. Those that
            ' Get_Placemark rejects are skipped silently.
            For Each node As System.Xml.XmlNode In xDoc.SelectNodes("//*[local-name()='Placemark']")
                Dim D As kjmap_DrawData_Info
                If Get_Placemark(CType(node, System.Xml.XmlElement), D) = True Then
                    DataList.Add(D)
                End If
            Next
            Data = DataList.ToArray
        Catch ex As Exception
            MsgBox(FileName & vbCrLf & ex.Message, MsgBoxStyle.Exclamation)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Placemark1つ分。Point/LineString/Polygonを持たないものはFalse
    ''' </summary>
    Private Function Get_Placemark(ByRef Placemark As System.Xml.XmlElement, ByRef D As kjmap_DrawData_Info) As Boolean
        Dim Geo As System.Xml.XmlElement = Nothing
        ' Only the first Point, LineString or Polygon in document order is used, searched at any
        ' depth. A MultiGeometry therefore contributes only its first part.
        For Each node As System.Xml.XmlNode In Placemark.SelectNodes(".//*[local-name()='Point' or local-name()='LineString' or local-name()='Polygon']")
            Geo = CType(node, System.Xml.XmlElement)
            Exit For
        Next
        If Geo Is Nothing Then
            Return False
        End If

        D.name = Get_ChildText(Placemark, "name")
        D.description = Get_ChildText(Placemark, "description")
        D.Folder = ""
        ' Walks up the ancestors, so nested folders report only the innermost Folder name. A
        ' Placemark outside any Folder keeps an empty Folder.
        Dim parent As System.Xml.XmlNode = Placemark.ParentNode
        Do While parent IsNot Nothing
            If parent.LocalName = "Folder" Then
                D.Folder = Get_ChildText(CType(parent, System.Xml.XmlElement), "name")
                Exit Do
            End If
            parent = parent.ParentNode
        Loop

        Dim Rings As New List(Of lineCoords_info)
        ' Point and LineString produce exactly one ring.
        Select Case Geo.LocalName
            Case "Point"
                D.shape = enmShape.PointShape
                Rings.Add(Get_Coordinates(Geo))
            Case "LineString"
                D.shape = enmShape.LineShape
                Rings.Add(Get_Coordinates(Geo))
            Case "Polygon"
                D.shape = enmShape.PolygonShape
                '外周の後に穴（innerBoundaryIs）を続ける
                For Each node As System.Xml.XmlNode In Geo.SelectNodes("*[local-name()='outerBoundaryIs' or local-name()='innerBoundaryIs']/*[local-name()='LinearRing']")
                    Rings.Add(Get_Coordinates(CType(node, System.Xml.XmlElement)))
                Next
        End Select
        D.numofLine = Rings.Count
        D.linePoint = Rings.ToArray

        '緯度経度範囲
        Dim minLat As Single = Single.MaxValue, maxLat As Single = Single.MinValue
        Dim minLon As Single = Single.MaxValue, maxLon As Single = Single.MinValue
        For i As Integer = 0 To D.numofLine - 1
            For Each P As strLatLon In D.linePoint(i).Point
                minLat = Math.Min(minLat, P.Latitude)
                maxLat = Math.Max(maxLat, P.Latitude)
                minLon = Math.Min(minLon, P.Longitude)
                maxLon = Math.Max(maxLon, P.Longitude)
            Next
        Next
        ' The box runs from top-left (maximum latitude, minimum longitude) to bottom-right
        ' (minimum latitude, maximum longitude). strLatLon takes latitude first, as
        ' Get_Coordinates also does.
        D.Rect = New strLatLonBox(New strLatLon(maxLat, minLon), New strLatLon(minLat, maxLon))

        'スタイル　既定値の上にstyleUrl、インラインStyleの順に重ねる
        D.LineStyle.color = Color.White
        D.LineStyle.Width = 1
        D.PolyStyle.color = Color.White
        D.PolyStyle.fill = True
        D.PolyStyle.outline = True
        Dim url As String = Get_ChildText(Placemark, "styleUrl")
        If url <> "" Then
            Set_StyleUrl(url, D.LineStyle, D.PolyStyle)
        End If
        ' Only Style elements that are direct children of the Placemark are applied. A Style
        ' nested deeper is not read.
        For Each node As System.Xml.XmlNode In Placemark.ChildNodes
            If node.LocalName = "Style" Then
                Set_Style(CType(node, System.Xml.XmlElement), D.LineStyle, D.PolyStyle)
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' styleUrl（#id）の指すStyleを適用する。StyleMapはnormalのスタイルを使う
    ''' </summary>
    Private Sub Set_StyleUrl(ByVal url As String, ByRef LineStyle As LineColorWidth_Info, ByRef PolyStyle As PolyColor_Info)
        ' Everything after the first '#' is the id; without a '#', IndexOf returns -1 and the
        ' whole string is used. So "styles.kml#s1" is looked up locally as "s1".
        Dim id As String = url.Substring(url.IndexOf("#") + 1)
        If StyleList.ContainsKey(id) = False Then
            Exit Sub
        End If
        Dim st As System.Xml.XmlElement = StyleList(id)
        If st.LocalName = "StyleMap" Then
            ' Every Pair keyed normal is followed in document order, and highlight pairs are
            ' ignored. The nested styleUrl is resolved recursively, so a StyleMap can point to
            ' another StyleMap.
            For Each node As System.Xml.XmlNode In st.SelectNodes("*[local-name()='Pair']")
                If Get_ChildText(CType(node, System.Xml.XmlElement), "key") = "normal" Then
                    Dim nurl As String = Get_ChildText(CType(node, System.Xml.XmlElement), "styleUrl")
                    If nurl <> "" Then
                        Set_StyleUrl(nurl, LineStyle, PolyStyle)
                    End If
                End If
            Next
        Else
            Set_Style(st, LineStyle, PolyStyle)
        End If
    End Sub

    ''' <summary>
    ''' StyleのLineStyle/PolyStyleのうち、書かれている項目だけを上書きする
    ''' </summary>
    Private Sub Set_Style(ByRef st As System.Xml.XmlElement, ByRef LineStyle As LineColorWidth_Info, ByRef PolyStyle As PolyColor_Info)
        Dim s As String
        ' Only direct LineStyle and PolyStyle children are read. Other kinds, such as IconStyle,
        ' are ignored.
        For Each node As System.Xml.XmlNode In st.ChildNodes
            Select Case node.LocalName
                Case "LineStyle"
                    s = Get_ChildText(CType(node, System.Xml.XmlElement), "color")
                    If s <> "" Then LineStyle.color = Get_KMLColor(s)
                    s = Get_ChildText(CType(node, System.Xml.XmlElement), "width")
                    ' Val reads the leading number with '.' as the decimal point and stops at the
                    ' first other character. "2.5" gives 2.5, and text that does not start with a
                    ' number gives 0.
                    If s <> "" Then LineStyle.Width = CSng(Val(s))
                Case "PolyStyle"
                    s = Get_ChildText(CType(node, System.Xml.XmlElement), "color")
                    If s <> "" Then PolyStyle.color = Get_KMLColor(s)
                    s = Get_ChildText(CType(node, System.Xml.XmlElement), "fill")
                    ' KML writes these as 0 or 1. Val turns "1" into True, while "0" or
                    ' non-numeric text such as "true" gives 0 and so False.
                    If s <> "" Then PolyStyle.fill = (Val(s) <> 0)
                    s = Get_ChildText(CType(node, System.Xml.XmlElement), "outline")
                    If s <> "" Then PolyStyle.outline = (Val(s) <> 0)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' KMLの色（aabbggrrの16進）をColorにする
    ''' </summary>
    Private Function Get_KMLColor(ByVal s As String) As Color
        s = s.Trim
        ' KML orders the bytes alpha, blue, green, red, so they are rearranged for FromArgb. For
        ' example, "7f0000ff" gives a=127, b=0, g=0, r=255. A string shorter than eight characters
        ' or non-hex text throws, which ends the whole load through Get_KMLFile's Catch.
        Dim a As Integer = Convert.ToInt32(s.Substring(0, 2), 16)
        Dim b As Integer = Convert.ToInt32(s.Substring(2, 2), 16)
        Dim g As Integer = Convert.ToInt32(s.Substring(4, 2), 16)
        Dim r As Integer = Convert.ToInt32(s.Substring(6, 2), 16)
        Return Color.FromArgb(a, r, g, b)
    End Function

    ''' <summary>
    ''' 要素内のcoordinates（経度,緯度[,高さ]を空白区切り）を読む
    ''' </summary>
    Private Function Get_Coordinates(ByRef Geo As System.Xml.XmlElement) As lineCoords_info
        Dim Line As lineCoords_info
        Dim coords As New List(Of strLatLon)
        ' With no coordinates child this is "", which yields an empty point array.
        Dim txt As String = Get_ChildText(Geo, "coordinates")
        ' Removing empty entries keeps runs of whitespace from producing empty tuples.
        For Each tuple As String In txt.Split(New Char() {" "c, vbTab, vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
            Dim v() As String = tuple.Split(","c)
            ' Each tuple is longitude,latitude[,altitude], and the altitude is dropped. For
            ' example, "139.7,35.6,0" becomes latitude 35.6, longitude 139.7. Tuples with fewer
            ' than two values are skipped.
            If v.Length >= 2 Then
                coords.Add(New strLatLon(CSng(Val(v(1))), CSng(Val(v(0)))))
            End If
        Next
        Line.Point = coords.ToArray
        Return Line
    End Function

    ''' <summary>
    ''' 子要素（名前空間は問わない）の文字列。無ければ""
    ''' </summary>
    Private Function Get_ChildText(ByRef Elm As System.Xml.XmlElement, ByVal Name As String) As String
        For Each node As System.Xml.XmlNode In Elm.ChildNodes
            ' Only direct element children match, and the first match wins. Its combined inner
            ' text, including any nested elements, is trimmed.
            If node.NodeType = System.Xml.XmlNodeType.Element AndAlso node.LocalName = Name Then
                Return node.InnerText.Trim
            End If
        Next
        Return ""
    End Function
End Class
