Imports kjmap3

''' <summary>Rules the map views rest on: projection, screen transform, tile choice, year captions.</summary>
Public Class SpatialTests

    ''' <summary>
    ''' The forward projection and its reverse must agree to four decimal places, and a distance
    ''' must come out the same whether it is measured in lat/lon or in projected map coordinates.
    ''' </summary>
    <Fact>
    Public Sub ProjectionDistanceAndRotation()
        ' A default Map_Info supplies the projection, so no data has to be loaded first.
        Dim map As New Map_Info
        Dim p As New PointF(139.7671F, 35.6812F)
        Dim xy As PointF = spatial.Get_Converted_XY(p, map)
        ' North is up on the screen: a larger latitude gives a smaller Y.
        Assert.True(spatial.Get_Converted_XY(New PointF(139.7671F, 36.0F), map).Y < xy.Y)
        ' Projecting and then reversing returns the starting lon/lat to within 0.0001 in each
        ' coordinate.
        Dim back As PointF = spatial.Get_Reverse_XY(xy, map)
        Assert.Equal(p.X, back.X, 4)
        Assert.Equal(p.Y, back.Y, 4)
        ' Tokyo station to Shinjuku station is about 6.1 km, in lat/lon or in map coordinates.
        Dim d As Single = spatial.Distance_Ido_Kedo(New strLatLon(35.6812, 139.7671), New strLatLon(35.6896, 139.7006))
        ' Distance_Ido_Kedo returns kilometres here, so 6.0 to 6.2 brackets the expected 6.1.
        Assert.InRange(d, 6.0F, 6.2F)
        ' The map-coordinate overload, given the two projected points and the same map, matches
        ' the lat/lon result to three decimals.
        Assert.Equal(d, spatial.Distance_Ido_Kedo(xy, spatial.Get_Converted_XY(New PointF(139.7006F, 35.6896F), map), map), 3)
        ' A point 10 units above the origin (Y points down), turned by 90, lands 10 units to the
        ' right, so a positive angle turns clockwise on the screen.
        Assert.Equal(New Point(10, 0), spatial.Trans2D(New Point(0, -10), 90))
        ' The point (-2, 5) lies 2 units left of the box; a third argument of 3 still counts it as
        ' inside, while 0 does not, so that argument widens the box on every side.
        Assert.True(spatial.Check_PointInBox(-2, 5, 3, New Rectangle(0, 0, 10, 10)))
        Assert.False(spatial.Check_PointInBox(-2, 5, 0, New Rectangle(0, 0, 10, 10)))
    End Sub

    <Fact>
    Public Sub ScreenShowsTheWholeViewCentredAndRoundTrips()
        ' Inside 3 px margins, the 406x206 pane leaves 400x200 px; a 100x100 view then fits at 2
        ' px per unit, and 400 px of width spans 200 units.
        Dim pic As New PictureBox With {.Size = New Size(406, 206)}
        Dim scr As New Screen_info
        scr.init(pic, New ScreenMargin(3, 3, 3, 3), New RectangleF(0, 0, 100, 100), True)
        ' A square view in a wide pane: the height fits inside the margins, the width grows.
        Assert.Equal(New Point(203, 103), scr.getSxSy(New PointF(50, 50)))
        Assert.Equal(New Point(203, 3), scr.getSxSy(New PointF(50, 0)))
        Assert.True(scr.ScrRectangle.Contains(New RectangleF(0, 0, 100, 100)))
        Assert.True(scr.ScrRectangle.Width > 190)
        ' Converting from screen to map and back must give the same pixel, which the zoom check
        ' below depends on.
        Dim q As PointF = scr.getSRXY(New Point(300, 150))
        Assert.Equal(New Point(300, 150), scr.getSxSy(q))
        ' Zooming about a point keeps that point where it is on the screen.
        Dim op As New clsPictureBoxDragOrWheelImageChange(pic)
        ' A factor of 2 about (300, 150) halves the view width from 100 to 50 and keeps q under
        ' that pixel.
        scr.ScrView = op.ScreenView(scr, New Point(300, 150), 2)
        ' The scale is recomputed from the new view before the screen mapping is checked again.
        scr.Set_PictureBox_and_CulculateMul(pic)
        Assert.Equal(New Point(300, 150), scr.getSxSy(q))
        Assert.Equal(50.0F, scr.ScrView.Width, 3)
    End Sub

    <Fact>
    Public Sub TileDrawingReportsMissingTooManyShortAndComplete()
        UI.Run(Sub()
                   ' A fresh temp folder means no cached tile exists yet, so the first draw is
                   ' short of images; it is removed at the end.
                   Dim tms As New clsTileMapService With {.tmpFolderName = IO.Path.Combine(IO.Path.GetTempPath, "kjtiles" & Guid.NewGuid.ToString("N"))}
                   Dim tm As New strTileMapData_Info With {.URL = "http://tiles.example/kjmap/test/", .exp = ".png", .ZoomLevelMin = 10, .zoomLevelMax = 16, .ID = "t", .IDSub = "a"}
                   Dim md As New clsMapData
                   Dim pic As New PictureBox With {.Size = New Size(300, 300)}
                   Dim scr As New Screen_info
                   Dim bmp As New Bitmap(300, 300), g As Graphics = Graphics.FromImage(bmp)
                   ' The view is the small box between these two projected corners, so only a few
                   ' tiles at a zoom level from 10 to 16 are needed.
                   Dim P1 = spatial.Get_Converted_XY(New PointF(139.75F, 35.7F), md.Map), P2 = spatial.Get_Converted_XY(New PointF(139.78F, 35.67F), md.Map)
                   scr.init(pic, New ScreenMargin(3, 3, 3, 3), spatial.Get_Circumscribed_Rectangle(P1, P2), True)
                   ' Every call draws into the same bitmap with the same arguments, so only the
                   ' tile set and the view change the result.
                   Dim print = Function(t As strTileMapData_Info) tms.PrintTMS(g, t, False, 100, 0, 0, 4, md, scr)
                   ' An empty tile set has nothing to draw.
                   Assert.Equal(clsTileMapService.TileMapReturnValue.NoImage, print(New strTileMapData_Info))
                   Assert.Equal(clsTileMapService.TileMapReturnValue.shortageImage, print(tm))
                   ' Redraws are polled for up to 10 s, until every needed tile has arrived and
                   ' the result is OK.
                   Assert.True(WaitFor(Function() print(tm) = clsTileMapService.TileMapReturnValue.OK, 10000))
                   ' The whole country in a 300 px pane needs a zoom level below the set's minimum.
                   scr.ScrView = md.Map.Circumscribed_Rectangle
                   scr.Set_PictureBox_and_CulculateMul(pic)
                   Assert.Equal(clsTileMapService.TileMapReturnValue.tooMany, print(tm))
                   g.Dispose()
                   IO.Directory.Delete(tms.tmpFolderName, True)
               End Sub)
    End Sub

    <Fact>
    Public Sub YearCaptionsFollowTheEraSetting()
        ' The setting is saved and put back at the end, so other tests keep the value they expect.
        Dim era As Integer = Global.kjmap3.My.Settings.EraPrintType
        Global.kjmap3.My.Settings.EraPrintType = 0
        ' With setting 0, both years are written as plain Western years.
        Assert.Equal("1896-1909年", clsGeneric.get_DataYear(1896, 1909))
        Global.kjmap3.My.Settings.EraPrintType = 1
        ' With setting 1, both years fall in one era, so the era name appears once.
        Assert.Equal("明治29-42年", clsGeneric.get_DataYear(1896, 1909))
        ' Here the range crosses into another era, so each end carries its own era name.
        Assert.Equal("大正6-昭和2年", clsGeneric.get_DataYear(1917, 1927))
        Global.kjmap3.My.Settings.EraPrintType = era
    End Sub

    <Fact>
    Public Sub DurationsWithAnOpenEndAndSeparatedDatesRead()
        Dim bounded As New Start_End_Time_data(New strYMD(1900, 1, 1), New strYMD(1950, 1, 1))
        Dim openEnd As New Start_End_Time_data(New strYMD(1910, 1, 1), New strYMD())
        ' The open end, given by an empty strYMD, means the duration starting in 1910 is not
        ' reported as inside 1900 to 1950.
        Assert.False(strYMD.checkDurationInclusion(openEnd, bounded))
        Dim d As New Start_End_Time_data
        ' The label before the "::" separator is skipped, and the two dates are split at the "-".
        d.fromString("期間::1900/01/02-1910/12/31", "::")
        ' Dates are compared through toValue, not as structures.
        Assert.Equal(New strYMD(1900, 1, 2).toValue, d.StartTime.toValue)
        Assert.Equal(New strYMD(1910, 12, 31).toValue, d.EndTime.toValue)
    End Sub
End Class
