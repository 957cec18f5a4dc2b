Imports kjmap3

''' <summary>View options, place search and altitude.</summary>
Public Class OverlayTests

    Private Shared Function Scr(f As Form1, n As Integer) As Screen_info
        Return CType(GetField(f, "ScrData"), Screen_info())(n)
    End Function

    Private Shared Function Pane(f As Form1) As PictureBox
        Return CType(GetField(f, "picMap"), PictureBox())(0)
    End Function

    ''' <summary>
    ''' Hashes every third pixel in each direction, so a 30x30 image samples 10x10 = 100 pixels.
    ''' Each step computes h*31 + ARGB modulo 1000000007, starting from 17. h stays below that
    ''' modulus, so h*31 fits in a Long without overflow. The hash only serves to show that a change
    ''' altered the picture.
    ''' </summary>
    Private Shared Function Pixels(f As Form1) As Long
        Dim b As Bitmap = CType(Pane(f).Image, Bitmap), h As Long = 17
        For y As Integer = 0 To b.Height - 1 Step 3
            For x As Integer = 0 To b.Width - 1 Step 3
                h = (h * 31 + b.GetPixel(x, y).ToArgb()) Mod 1000000007L
            Next
        Next
        Return h
    End Function

    ''' <summary>The view centred on this lat/lon (map coordinates of the pane's centre, as lat/lon).</summary>
    Private Shared Function CentreLatLon(f As Form1) As strLatLon
        Return New strLatLon(spatial.Get_Reverse_XY(Scr(f, 0).Get_CenterPoint, CType(GetField(f, "MapData"), clsMapData).Map))
    End Function

    <Fact>
    Public Sub EachViewToggleChangesThePaneImage()
        UI.Run(Sub()
                   Dim f = StartForm()
                   ' Waits up to 20000 ms for the form's first timer to switch off before any hash
                   ' is taken, so the differences measured below come from the toggles.
                   WaitFor(Function() Not CType(GetField(f, "Timer"), Timer())(0).Enabled, 20000)
                   ' Each item is flipped from whatever state it starts in, and the hash is read
                   ' right after. So the pane must be redrawn within the Checked change itself.
                   For Each m As ToolStripMenuItem In {f.mnuScaleVisible, f.mnuYearVisible, f.mnuMapFrameVisible}
                       Dim before As Long = Pixels(f)
                       m.Checked = Not m.Checked
                       Assert.NotEqual(before, Pixels(f))
                   Next
                   Dim b2 As Long = Pixels(f)
                   ' The contrast trackbar must also redraw the pane.
                   f.TrackBarContrast.Value = 2
                   Assert.NotEqual(b2, Pixels(f))

                   ' Mouse move: lat/lon in the status bar, the sheet under the mouse in the information box.
                   f.mnuMapInformationVisible.Checked = True
                   Dim info = CType(GetField(f, "picMapInformationa"), PictureBox())(0)
                   ' The private handler is called directly at the pane centre. The latitude check
                   ' therefore needs the start view to lie at latitude 35.x.
                   CallPrivate(f, "picMap_MouseMove", Pane(f), New MouseEventArgs(MouseButtons.None, 0, Pane(f).Width \ 2, Pane(f).Height \ 2, 0))
                   Assert.StartsWith("緯度:35.", f.toolStripLatLon.Text)
                   Assert.True(info.Visible)
                   ' Unchecking the menu item must hide the information box again.
                   f.mnuMapInformationVisible.Checked = False
                   Assert.False(info.Visible)
                   f.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub SearchJumpsToStationsThenAddressesAndReportsMisses()
        UI.Run(Sub()
                   Dim f = StartForm()
                   f.txtSearchBox.Text = "新宿駅"
                   f.btnSearch.PerformClick()
                   ' Assert.Equal with precision 2 rounds both values to two decimals before
                   ' comparing.
                   Dim c As strLatLon = CentreLatLon(f)
                   Assert.Equal(35.6896, c.Latitude, 2)
                   Assert.Equal(139.7006, c.Longitude, 2)
                   ' 皇居 is only in the ADDRESS series.
                   f.txtSearchBox.Text = "皇居"
                   f.btnSearch.PerformClick()
                   c = CentreLatLon(f)
                   Assert.Equal(35.685, c.Latitude, 1)
                   ' The centre must end up more than 2 (in Distance_Ido_Kedo's units) away from
                   ' the station, so the second search really moved the view.
                   Assert.True(spatial.Distance_Ido_Kedo(c, New strLatLon(35.6896, 139.7006)) > 2)

                   ' Saves the view so the failed and empty searches below can be shown to leave
                   ' it unchanged.
                   Dim view As RectangleF = Scr(f, 0).ScrView
                   ' Cleared so that the two messages of this step land at indexes 0 and 1, in the
                   ' order of the searches.
                   DialogTexts.Clear()
                   f.txtSearchBox.Text = "大阪"
                   f.btnSearch.PerformClick()
                   f.txtSearchBox.Text = ""
                   f.btnSearch.PerformClick()
                   Assert.Contains("見つかりませんでした", DialogTexts(0))
                   Assert.Contains("検索文字を入力して下さい", DialogTexts(1))
                   Assert.Equal(view, Scr(f, 0).ScrView)
                   f.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub AClickWithoutDragShowsTheAltitudeOfThatPoint()
        UI.Run(Sub()
                   Dim f = StartForm()
                   f.txtSearchBox.Text = "東京駅"
                   f.btnSearch.PerformClick()
                   ' After the search, the pane centre lies on the station.
                   Dim p As New Point(Pane(f).Width \ 2, Pane(f).Height \ 2)
                   ' A MouseDown and MouseUp at the same point count as a click without a drag.
                   ' The expected text comes from the public GSI elevation service and must start
                   ' with "14".
                   CallPrivate(f, "picMap_MouseDown", Pane(f), New MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0))
                   CallPrivate(f, "picMap_MouseUp", Pane(f), New MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0))
                   Assert.StartsWith("14", f.txtAltitude.Text)
                   Assert.EndsWith("m(国土地理院標高API)", f.txtAltitude.Text)
                   f.Close()
               End Sub)
    End Sub
End Class
