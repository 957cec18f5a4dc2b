Partial Public Class Form1
    'KML/GPX図形
    ''' <summary>
    ''' 読み込んだKML/KMZ/GPXの図形を、表示にチェックされたものだけ一覧の順に描く
    ''' </summary>
    Private Sub DrawGraphicObject(ByRef g As Graphics, ByRef ScrData As Screen_info)
        Dim i, j, k As Integer
        Dim Info As DrawData_Info
        ' Entries are drawn in list order, so later files paint over earlier ones. Hidden entries
        ' are skipped whole.
        For i = 0 To DrawDataArrayList.Count - 1
            Info = DrawDataArrayList(i)
            If Info.Visible = False Then Continue For
            'GPXはオプションの線色・線幅で描く
            Dim gpxF As Boolean = (UCase(IO.Path.GetExtension(Info.FileName)) = ".GPX")
            For j = 0 To Info.Data.Length - 1
                With Info.Data(j)
                    Select Case .shape
                        Case enmShape.PointShape
                            ' A point shape uses only the first coordinate of its first line.
                            Dim P As Point = ScrData.getSxSy(.linePoint(0).Point(0).toPointF, MapData.Map)
                            Dim sz As Integer = My.Settings.kmlPointSize
                            ' The square is centred on the point. With size 9, 9 \ 2 = 4, so it
                            ' spans P-4 to P+4.
                            Dim rect As New Rectangle(P.X - sz \ 2, P.Y - sz \ 2, sz, sz)
                            Dim brush As New SolidBrush(My.Settings.kmlPointInnerColor)
                            Dim pen As New Pen(My.Settings.kmlPointFrameColor, My.Settings.kmlPointFrameWidth)
                            ' Shape setting 0 gives a circle and any other value gives a square.
                            ' The frame is drawn only when its width is above 0.
                            If My.Settings.kmlPointShape = 0 Then
                                g.FillEllipse(brush, rect)
                                If My.Settings.kmlPointFrameWidth > 0 Then g.DrawEllipse(pen, rect)
                            Else
                                g.FillRectangle(brush, rect)
                                If My.Settings.kmlPointFrameWidth > 0 Then g.DrawRectangle(pen, rect)
                            End If
                            pen.Dispose()
                            brush.Dispose()
                        Case enmShape.LineShape
                            Dim pen As Pen
                            If gpxF = True Then
                                pen = New Pen(My.Settings.gpxLineColor, My.Settings.gpxLineWidth)
                            Else
                                ' KML lines keep their own style, while all GPX lines share the
                                ' option colour and width.
                                pen = New Pen(.LineStyle.color, .LineStyle.Width)
                            End If
                            For k = 0 To .numofLine - 1
                                Dim pts() As Point = getScreenPoints(.linePoint(k), ScrData)
                                ' DrawLines needs at least two points, so empty or single-point
                                ' lines are skipped.
                                If pts.Length >= 2 Then
                                    g.DrawLines(pen, pts)
                                End If
                            Next
                            pen.Dispose()
                        Case enmShape.PolygonShape
                            '外周と穴をまとめて1つのパスにする（交互塗りで穴が抜ける）
                            Dim gp As New Drawing2D.GraphicsPath(Drawing2D.FillMode.Alternate)
                            For k = 0 To .numofLine - 1
                                Dim pts() As Point = getScreenPoints(.linePoint(k), ScrData)
                                If pts.Length >= 2 Then
                                    ' Each ring becomes its own closed figure in the one path.
                                    gp.AddPolygon(pts)
                                End If
                            Next
                            ' The fill comes before the outline, so the outline stays on top of
                            ' it.
                            If .PolyStyle.fill = True Then
                                Dim brush As New SolidBrush(.PolyStyle.color)
                                g.FillPath(brush, gp)
                                brush.Dispose()
                            End If
                            If .PolyStyle.outline = True Then
                                ' The outline takes its colour and width from LineStyle, not
                                ' PolyStyle.
                                Dim pen As New Pen(.LineStyle.color, .LineStyle.Width)
                                g.DrawPath(pen, gp)
                                pen.Dispose()
                            End If
                            gp.Dispose()
                    End Select
                End With
            Next
        Next
    End Sub

    ''' <summary>
    ''' 緯度経度の点列を画面座標にする
    ''' </summary>
    Private Function getScreenPoints(ByRef Line As lineCoords_info, ByRef ScrData As Screen_info) As Point()
        ' The array has one slot per coordinate. An empty line gives an empty array, which the
        ' callers skip.
        Dim pts(Line.Point.Length - 1) As Point
        For i As Integer = 0 To Line.Point.Length - 1
            ' Each coordinate is projected onto this screen through MapData.Map.
            pts(i) = ScrData.getSxSy(Line.Point(i).toPointF, MapData.Map)
        Next
        Return pts
    End Function
End Class
