Imports kjmap3

''' <summary>Start, screen layout, pan and zoom, maps per pane, close.</summary>
Public Class StartTests

    ''' <summary>
    ''' Reads the private ScrData array through reflection and returns the Screen_info for pane n.
    ''' </summary>
    Private Shared Function Scr(f As Form1, n As Integer) As Screen_info
        Return CType(GetField(f, "ScrData"), Screen_info())(n)
    End Function

    ''' <summary>
    ''' The private picMap array holds one PictureBox per pane, in pane order.
    ''' </summary>
    Private Shared Function Pics(f As Form1) As PictureBox()
        Return CType(GetField(f, "picMap"), PictureBox())
    End Function

    ''' <summary>
    ''' The age combos are ComboBoxEx controls in a private array indexed by pane.
    ''' </summary>
    Private Shared Function AgeCombo(f As Form1, n As Integer) As ComboBox
        Return CType(GetField(f, "cboMapDataSetAge"), ComboBoxEx())(n)
    End Function

    Private Shared Sub Key(f As Form1, k As Keys)
        ' The keys act on the selected tab's pane; pointing at a pane selects it, as the user does.
        f.TabControl.SelectedIndex = 0
        ' Pane 0's PictureBox is passed as the sender, so the key handler acts on pane 0.
        CallPrivate(f, "pic_PreviewKeyDown", Pics(f)(0), New PreviewKeyDownEventArgs(k))
    End Sub

    <Fact>
    Public Sub FirstStartFetchesDataAndDrawsEachPaneFromTheTileCache()
        UI.Run(Sub()
                   Dim folder As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "kjmap3")
                   ' The data folder and its three files are removed, so the start cannot reuse
                   ' anything from an earlier run.
                   If IO.Directory.Exists(folder) Then IO.Directory.Delete(folder, True)
                   For Each fn In {"kjmapdata.js", "tilemapdata.xml", "dataversion.txt"}
                       If IO.File.Exists(folder & "\" & fn) Then IO.File.Delete(folder & "\" & fn)
                   Next
                   Dim f = StartForm()
                   For Each fn In {"kjmapdata.js", "tilemapdata.xml", "dataversion.txt"}
                       ' The file name is passed as the failure message, so a failed check shows
                       ' which file is missing.
                       Assert.True(IO.File.Exists(folder & "\" & fn), fn)
                   Next
                   Dim sets = CType(GetField(f, "cboMapDataSet"), ComboBoxEx())
                   Assert.Equal("首都圏", sets(0).Text)
                   ' The first dataset offers five ages, and the later tests index them 0 to 4.
                   Assert.Equal(5, AgeCombo(f, 0).Items.Count)
                   ' Pane 0 shows the first age, pane 3 the last; the pane timers stop once all tiles are cached.
                   Assert.Equal("00", Scr(f, 0).KJTile.TileMapIDSub)
                   Assert.Equal("03", Scr(f, 3).KJTile.TileMapIDSub)
                   Dim timers = CType(GetField(f, "Timer"), Timer())
                   ' Polls for up to 30 s until every pane timer is off.
                   Assert.True(WaitFor(Function() timers.All(Function(t) Not t.Enabled), 30000))
                   ' Tiles are cached as PNG files under the TileMap folder, in any subfolder
                   ' depth.
                   Assert.NotEmpty(IO.Directory.GetFiles(IO.Path.Combine(folder, "TileMap"), "*.png", IO.SearchOption.AllDirectories))
                   ' Panes of different ages draw different images.
                   Dim c0 = CType(Pics(f)(0).Image, Bitmap).GetPixel(100, 200), c3 = CType(Pics(f)(3).Image, Bitmap).GetPixel(100, 200)
                   Assert.NotEqual(c0, c3)
                   f.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub AFailedDataCheckClosesWithItsMessageAndSavesNothing()
        UI.Run(Sub()
                   ' A file where the data folder should be: the folder cannot be made.
                   Dim folder As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "kjmap3")
                   If IO.Directory.Exists(folder) Then IO.Directory.Delete(folder, True)
                   ' Only the parent directory is created, so an empty file can sit at the data
                   ' folder's path and make creating that folder fail.
                   IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(folder))
                   IO.File.WriteAllText(folder, "")
                   ' A marker value shows whether the failed start wrote the dataset setting.
                   Global.kjmap3.My.Settings.LastUsedDetaset = "none"
                   Try
                       ' Dialog texts are cleared, so only messages raised by this start are
                       ' searched.
                       DialogTexts.Clear()
                       Dim f As New Form1()
                       f.Show()
                       ' The form either disposes itself or hides; either state counts as closed.
                       Assert.True(WaitFor(Function() f.IsDisposed OrElse Not f.Visible))
                       ' The message must say that the data folder could not be created and that
                       ' the program will end.
                       Assert.Contains("を作成できなかったため、終了します", String.Join("/", DialogTexts))
                       Assert.Equal("none", Global.kjmap3.My.Settings.LastUsedDetaset)
                   Finally
                       ' Removing the blocking file and restoring "tokyo" leaves the later tests a
                       ' normal start.
                       IO.File.Delete(folder)
                       Global.kjmap3.My.Settings.LastUsedDetaset = "tokyo"
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub LayoutFollowsRadioButtonsAndNumberKeys()
        UI.Run(Sub()
                   Dim f = StartForm()
                   ' Two-pane mode shows panes 0 and 1, hides pane 2 and leaves two tabs.
                   f.rbTwoScreen.Checked = True
                   Assert.True(Pics(f)(1).Visible)
                   Assert.False(Pics(f)(2).Visible)
                   Assert.Equal(2, f.TabControl.TabPages.Count)
                   ' Key 1 switches to one pane that fills the width of Panel2.
                   Key(f, Keys.D1)
                   Assert.False(Pics(f)(1).Visible)
                   Assert.Equal(f.SplitContainer1.Panel2.ClientSize.Width, Pics(f)(0).Width)
                   Assert.Equal(1, f.TabControl.TabPages.Count)
                   ' Key 4 brings back all four panes and four tabs.
                   Key(f, Keys.D4)
                   Assert.True(Pics(f)(3).Visible)
                   Assert.Equal(4, f.TabControl.TabPages.Count)
                   f.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub KeysWheelAndDragMoveTheViewAndLinkedPanesFollow()
        UI.Run(Sub()
                   Dim f = StartForm()
                   Dim v0 As RectangleF = Scr(f, 0).ScrView
                   ' Right arrow pans the view to larger X, and the linked pane 2 takes exactly
                   ' the same view.
                   Key(f, Keys.Right)
                   Assert.True(Scr(f, 0).ScrView.X > v0.X)
                   Assert.Equal(Scr(f, 0).ScrView, Scr(f, 2).ScrView)
                   ' Up arrow lowers Y, because map Y grows downward like screen Y.
                   Key(f, Keys.Up)
                   Assert.True(Scr(f, 0).ScrView.Y < v0.Y)

                   Dim w As Single = Scr(f, 0).ScrView.Width
                   ' One wheel notch (delta 120) divides the view width by 1.2, and the linked
                   ' pane 1 follows.
                   CallPrivate(f, "picMap_MouseWheel", Pics(f)(0), New MouseEventArgs(MouseButtons.None, 0, 50, 50, 120))
                   Assert.Equal(w / 1.2F, Scr(f, 0).ScrView.Width, 4)
                   Assert.Equal(Scr(f, 0).ScrView, Scr(f, 1).ScrView)
                   ' Zoom, drag snapshot and back-canvas drawing each leave a usable image in the pane.
                   Dim op = DirectCast(GetField(f, "picMapImageOperation"), clsPictureBoxDragOrWheelImageChange)
                   op.pictureBoxMouseWheel(Pics(f)(0), New Point(50, 50), 120, Scr(f, 0))
                   CType(Pics(f)(0).Image, Bitmap).GetPixel(1, 1)
                   op.getPictureImage(Pics(f)(0))
                   op.setBackCanvasSamePosition(Pics(f)(0))
                   CType(Pics(f)(0).Image, Bitmap).GetPixel(1, 1)
                   op.setGraphics(op.GetBackCanvasGrapics(Pics(f)(0)))
                   CType(Pics(f)(0).Image, Bitmap).GetPixel(1, 1)

                   ' A left drag of 100 px moves the view 100 px the other way, then glides on.
                   Dim before As PointF = Scr(f, 0).Get_CenterPoint
                   ' The map distance covered by 100 screen pixels is measured first, so the drag
                   ' result can be checked in map units.
                   Dim px As Single = Scr(f, 0).getSRXY(New Point(100, 0)).X - Scr(f, 0).getSRXY(New Point(0, 0)).X
                   ' Down at x = 200, two moves of 50 px and release at x = 300 make a 100 px drag
                   ' to the right.
                   CallPrivate(f, "picMap_MouseDown", Pics(f)(0), New MouseEventArgs(MouseButtons.Left, 1, 200, 200, 0))
                   CallPrivate(f, "picMap_MouseMove", Pics(f)(0), New MouseEventArgs(MouseButtons.Left, 0, 250, 200, 0))
                   CallPrivate(f, "picMap_MouseMove", Pics(f)(0), New MouseEventArgs(MouseButtons.Left, 0, 300, 200, 0))
                   CallPrivate(f, "picMap_MouseUp", Pics(f)(0), New MouseEventArgs(MouseButtons.Left, 1, 300, 200, 0))
                   ' The centre moves left by exactly the map width of 100 px.
                   Assert.Equal(before.X - px, Scr(f, 0).Get_CenterPoint.X, 4)
                   ' After release, the delay timer keeps the view moving for a while.
                   Assert.True(CType(GetField(f, "DelayMovePrintTime"), Timer).Enabled)
                   Assert.True(WaitFor(Function() Not CType(GetField(f, "DelayMovePrintTime"), Timer).Enabled))
                   ' When the timer stops, the glide has carried the centre further left than the
                   ' drag alone.
                   Assert.True(Scr(f, 0).Get_CenterPoint.X < before.X - px)

                   ' Unlinked, pane 0 moves alone until key A arranges the others once.
                   f.mnuScreenLink.Checked = False
                   Key(f, Keys.Left)
                   ' With linking off, only pane 0 moves.
                   Assert.NotEqual(Scr(f, 0).ScrView, Scr(f, 1).ScrView)
                   ' Key A copies pane 0's view to the other panes once, and linking stays off.
                   Key(f, Keys.A)
                   Assert.Equal(Scr(f, 0).ScrView, Scr(f, 1).ScrView)
                   Assert.False(f.mnuScreenLink.Checked)
                   f.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub ChoosingAgesAndBackgroundRedrawsThePane()
        UI.Run(Sub()
                   Dim f = StartForm()
                   ' The old image is kept, so the test can check that a new one replaced it.
                   Dim img As Image = Pics(f)(1).Image
                   ' Picking index 3 loads sub-set "03", draws a new image and flashes the age
                   ' name in the label.
                   AgeCombo(f, 1).SelectedIndex = 3
                   Assert.Equal("03", Scr(f, 1).KJTile.TileMapIDSub)
                   Assert.NotSame(img, Pics(f)(1).Image)
                   Assert.Equal(AgeCombo(f, 1).Text, CType(GetField(f, "lblFlash"), Label).Text)

                   ' The right-click menu lists the ages; an item switches the age of the clicked pane.
                   CallPrivate(f, "picMap_MouseUp", Pics(f)(1), New MouseEventArgs(MouseButtons.Right, 1, 50, 60, 0))
                   Dim items = f.ContextMenuStrip1.Items.Cast(Of ToolStripItem).Where(Function(i) i.Name = "mnuRightButtonTimeChangeKjMap").ToList()
                   Assert.Equal(5, items.Count)
                   ' The third item switches pane 1 to sub-set "02".
                   items(2).PerformClick()
                   f.ContextMenuStrip1.Close()
                   Assert.Equal("02", Scr(f, 1).KJTile.TileMapIDSub)

                   ' A background set chosen in pane 0's background combo becomes visible there.
                   Dim sets = CType(GetField(f, "cboMapDataSet"), ComboBoxEx())
                   ' Finds the background item by its Id rather than its position, so the test
                   ' does not depend on list order.
                   sets(4).SelectedIndex = sets(4).Items.Cast(Of clsMyComboBoxItem).ToList().FindIndex(Function(i) i.Id = "gsiortho")
                   Assert.Equal("gsiortho", Scr(f, 0).BackTile.TileMapID)
                   Assert.Equal("ortho", Scr(f, 0).BackTile.TileMapIDSub)
                   ' Choosing the item both loads the background set and sets it visible.
                   Assert.True(Scr(f, 0).BackTile.Visble)
                   ' Filling the controls again keeps a background listed after more sets than it has
                   ' sub-sets, and the last age ("standard").
                   AgeCombo(f, 0).SelectedIndex = 4
                   f.setScrDataSettoControl()
                   Assert.Equal(0, AgeCombo(f, 4).SelectedIndex)
                   Assert.Equal(4, AgeCombo(f, 0).SelectedIndex)
                   ' Unticking pane 0's map box hides its age-map layer.
                   CType(GetField(f, "chkKjmapVisible"), CheckBox())(0).Checked = False
                   Assert.False(Scr(f, 0).KJTile.Visble)
                   f.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub ClosingSavesTheDatasetAndClearsTheCacheWhenNotKept()
        UI.Run(Sub()
                   Dim f = StartForm()
                   ' The private TileMapFolder field gives the cache path, which exists once the
                   ' start begins caching.
                   Dim cache As String = CStr(GetField(f, "TileMapFolder"))
                   Assert.True(WaitFor(Function() IO.Directory.Exists(cache)))
                   ' A marker dataset and CacheFLag = False let the test see what closing saves
                   ' and whether it clears the cache.
                   Global.kjmap3.My.Settings.LastUsedDetaset = "none"
                   Global.kjmap3.My.Settings.CacheFLag = False
                   f.mnuClose.PerformClick()
                   ' Reload reads back what was written on close, not the values still held in
                   ' memory.
                   Global.kjmap3.My.Settings.Reload()
                   ' Closing overwrote the marker with the form's current dataset.
                   Assert.Equal("tokyo", Global.kjmap3.My.Settings.LastUsedDetaset)
                   ' Settings only read are kept too, not saved empty.
                   Assert.Equal(0.1F, Global.kjmap3.My.Settings.ZoomRation)
                   Assert.Equal(Color.Blue.ToArgb, Global.kjmap3.My.Settings.gpxLineColor.ToArgb)
                   ' With caching turned off, the cache folder is deleted on close.
                   Assert.False(IO.Directory.Exists(cache))
                   ' CacheFLag is turned back on and saved, so later starts keep their tiles.
                   Global.kjmap3.My.Settings.CacheFLag = True
                   Global.kjmap3.My.Settings.Save()
               End Sub)
    End Sub
End Class
