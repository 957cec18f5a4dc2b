Imports kjmap3

''' <summary>Legend window, copy / save picture, options, data version check, version dialog.</summary>
Public Class MiscTests

    Private Shared Function DataVersion(f As Form1) As Integer
        ' ReadDataVersion is private, so it is called by reflection and its boxed result is
        ' converted to Integer.
        Return CInt(CallPrivate(f, "ReadDataVersion"))
    End Function

    <Fact>
    Public Sub VersionDialogShowsTitleAndVersionAndOkCloses()
        UI.Run(Sub()
                   Dim f = StartForm()
                   Dim shown As frmVersionInfo = Nothing
                   DialogAnswers.Enqueue(Sub(d)
                                             shown = DirectCast(d, frmVersionInfo)
                                             ' OK is clicked directly, because no further dialog
                                             ' is expected from it.
                                             shown.btnOK.PerformClick()
                                         End Sub)
                   f.mnuVersion.PerformClick()
                   Assert.Equal("今昔マップ3", shown.lblTitle.Text)
                   ' The label has to contain the assembly's own version number.
                   Assert.Contains(GetType(Form1).Assembly.GetName().Version.ToString, shown.lblVersion.Text)
                   ' Closing through OK leaves the version form disposed.
                   Assert.True(shown.IsDisposed)
                   f.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub LegendButtonOpensLegendWindowWithListAndFirstImage()
        UI.Run(Sub()
                   Dim f = StartForm()
                   f.TabControl.SelectedIndex = 0
                   ' btnLegend holds one button per pane; index 0 belongs to the pane on tab 0.
                   CType(GetField(f, "btnLegend"), Button())(0).PerformClick()
                   Assert.True(f.mnuMapLegend.Checked)
                   ' The legend window is owned by Form1, and exactly one must exist.
                   Dim lf = f.OwnedForms.OfType(Of frmMapLegend).Single()
                   ' WaitFor pumps messages for up to 10 seconds until the first legend image is
                   ' shown.
                   Assert.True(WaitFor(Function() lf.PictureBox1.Image IsNot Nothing))
                   Assert.Equal({"2万分1正式図 凡例", "1万分1地形図 凡例", "2万5千分1地形図 凡例"}, lf.ComboBoxEx1.Items.Cast(Of String))
                   ' The legend image is kept inside the legend folder.
                   Assert.True(IO.File.Exists(IO.Path.Combine(lf.LegendFolder, "legend_seishiki.png")))
                   ' Choosing the third entry must store its own image file in the legend folder.
                   lf.ComboBoxEx1.SelectedIndex = 2
                   Assert.True(WaitFor(Function() IO.File.Exists(IO.Path.Combine(lf.LegendFolder, "legend_25000.png"))))
                   ' Under Mono the clipboard tells that it holds an image but gives none back.
                   Clipboard.SetText("x")
                   lf.btnCopy.PerformClick()
                   Assert.True(Clipboard.ContainsImage())
                   lf.Close()
                   ' Closing the legend window unchecks the menu item.
                   Assert.False(f.mnuMapLegend.Checked)
                   f.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub FailedLegendListDownloadClosesOnlyTheLegendWindow()
        UI.Run(Sub()
                   Dim f = StartForm()
                   ' The old proxy is kept so the Finally block can restore it for later tests.
                   Dim proxy = Net.WebRequest.DefaultWebProxy
                   Try
                       ' The cached list is deleted so the legend window has to download it.
                       IO.File.Delete(CStr(GetField(f, "LegendFolder")) & "\maplegend_list.txt")
                       ' The proxy points at port 1 on loopback, so the download fails.
                       Net.WebRequest.DefaultWebProxy = New Net.WebProxy("http://127.0.0.1:1")
                       f.mnuMapLegend.PerformClick()
                       ' The pump gives the failed download and the window's closing 300 ms to
                       ' run.
                       Pump(300)
                       ' Under Mono a form closed in its Load stays in OpenForms, disposed.
                       Assert.True(Application.OpenForms.OfType(Of frmMapLegend).All(Function(lf) lf.IsDisposed))
                       Assert.False(f.mnuMapLegend.Checked)
                       ' The main form stays open; only the legend window closes.
                       Assert.True(f.Visible)
                   Finally
                       Net.WebRequest.DefaultWebProxy = proxy
                       f.Close()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub LegendFolderCheckRefusesNamesOutsideTheFolder()
        UI.Run(Sub()
                   Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "kjmap3_legendtest")
                   ' The form is never shown; only its private check is called.
                   Dim lf As New frmMapLegend With {.LegendFolder = dir}
                   Assert.True(CBool(CallPrivate(lf, "IsInLegendFolder", IO.Path.Combine(dir, "a.png"))))
                   ' The "../" segment climbs out of the folder and must be refused.
                   Assert.False(CBool(CallPrivate(lf, "IsInLegendFolder", IO.Path.Combine(dir, "../a.png"))))
                   ' This points into "kjmap3_legendtest2", a sibling folder whose name starts
                   ' with the legend folder's name, so a plain string prefix test would accept it;
                   ' the method must refuse it.
                   Assert.False(CBool(CallPrivate(lf, "IsInLegendFolder", dir & "2" & IO.Path.DirectorySeparatorChar & "a.png")))
                   lf.Dispose()
               End Sub)
    End Sub

    <Fact>
    Public Sub CopyAndSavePictureGiveImageOfThePanesWithCaptionBand()
        UI.Run(Sub()
                   Dim f = StartForm()
                   Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "kjmap3_pic_" & Guid.NewGuid.ToString("N"))
                   IO.Directory.CreateDirectory(dir)
                   Dim sz = f.SplitContainer1.Panel2.ClientSize
                   ' Each case gives a pane layout, a file name and the expected format. "b.JPEG"
                   ' checks that an upper-case extension still selects JPEG.
                   Dim cases = {Tuple.Create(f.rbOneScreeen, "a.png", Imaging.ImageFormat.Png),
                                Tuple.Create(f.rbTwoScreen, "b.JPEG", Imaging.ImageFormat.Jpeg),
                                Tuple.Create(f.rbFourScreen, "c.bmp", Imaging.ImageFormat.Bmp),
                                Tuple.Create(f.rbFourScreen, "d.gif", Imaging.ImageFormat.Gif)}
                   For Each c In cases
                       c.Item1.Checked = True
                       ' The pump lets the panes lay out and redraw after the layout change.
                       Pump(300)
                       Dim fn = IO.Path.Combine(dir, c.Item2)
                       AnswerFile(fn)
                       f.mnuSavePicture.PerformClick()
                       Assert.True(IO.File.Exists(fn), fn)
                       Using img = Image.FromFile(fn)
                           ' The saved picture is the size of Panel2 plus a 12 px caption band: a
                           ' panel of 800x600 gives 800x612.
                           Assert.Equal(New Size(sz.Width, sz.Height + 12), img.Size)
                           ' Formats are compared by Guid, because ImageFormat instances are not
                           ' compared by value.
                           Assert.Equal(c.Item3.Guid, img.RawFormat.Guid)
                       End Using
                   Next
                   Clipboard.SetText("x")
                   Assert.False(Clipboard.ContainsImage())
                   f.mnuCopy.PerformClick()
                   Assert.True(Clipboard.ContainsImage())
                   IO.Directory.Delete(dir, True)
                   f.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub OptionsOkSavesValuesAndEraChangeRebuildsAgeCaptions()
        UI.Run(Sub()
                   ' The settings object is shared by the whole process, so changed values are
                   ' reset in the Finally block.
                   Dim s = kjmap3.My.MySettings.Default
                   Dim f = StartForm()
                   Dim ages = CType(GetField(f, "cboMapDataSetAge"), ComboBoxEx())
                   ' The default caption uses Western years.
                   Assert.Equal("1896-1909年", ages(0).Items(0).ToString)
                   Dim oldSize = s.ScaleFontSize
                   Try
                       DialogAnswers.Enqueue(Sub(d)
                                                 Dim dlg = DirectCast(d, frmSettings)
                                                 dlg.cboScaleFontSize.Text = "17"
                                                 dlg.rbJapanese.Checked = True
                                                 dlg.btnOK.PerformClick()
                                             End Sub)
                       f.mnuOption.PerformClick()
                       Assert.Equal(17.0!, s.ScaleFontSize)
                       ' Choosing Japanese eras stores EraPrintType 1.
                       Assert.Equal(1, s.EraPrintType)
                       ' The first four age lists are rebuilt with era names: item 0 starts with
                       ' Meiji and item 2 with Showa.
                       For Each cbo In ages.Take(4)
                           Assert.StartsWith("明治", cbo.Items(0).ToString)
                           Assert.StartsWith("昭和", cbo.Items(2).ToString)
                       Next
                       ' Cancel leaves the settings as they are.
                       DialogAnswers.Enqueue(Sub(d)
                                                 DirectCast(d, frmSettings).cboScaleFontSize.Text = "9"
                                                 DirectCast(d, frmSettings).btnCancel.PerformClick()
                                             End Sub)
                       f.mnuOption.PerformClick()
                       Assert.Equal(17.0!, s.ScaleFontSize)
                       ' A size that is not a number gives a message and saves nothing.
                       DialogAnswers.Enqueue(Sub(d)
                                                 Dim opt = DirectCast(d, frmSettings)
                                                 opt.cboScaleFontSize.Text = "9"
                                                 opt.cbPointSize.Text = "abc"
                                                 ' OK is posted so that the number message it raises
                                                 ' is recorded and cancelled, since no answer is
                                                 ' queued for it.
                                                 opt.BeginInvoke(Sub() opt.btnOK.PerformClick())
                                             End Sub)
                       f.mnuOption.PerformClick()
                       Assert.Contains("数値", DialogTexts.Last)
                       ' The font size stays 17 even though the dialog showed 9, because nothing
                       ' was saved.
                       Assert.Equal(17.0!, s.ScaleFontSize)
                   Finally
                       s.ScaleFontSize = oldSize
                       s.EraPrintType = 0
                       f.Close()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub DataVersionCheckSaysLatestOrOffersTheNewerVersion()
        UI.Run(Sub()
                   Dim f = StartForm()
                   Dim verFile = CStr(GetField(f, "DataFolder")) & "\dataversion.txt"
                   ' No file or no number reads as version 0.
                   IO.File.Delete(verFile)
                   Assert.Equal(0, DataVersion(f))
                   IO.File.WriteAllText(verFile, "abc")
                   Assert.Equal(0, DataVersion(f))
                   ' Same version as the server (3): "latest".
                   CallPrivate(f, "WriteDataVersion", 3)
                   Assert.Equal(3, DataVersion(f))
                   ' No answer is queued, so the "latest" message is only recorded and cancelled.
                   f.mnuDataVersionCheck.PerformClick()
                   Assert.Contains("最新", DialogTexts.Last)
                   ' Older local version: the update is offered; Cancel changes nothing.
                   CallPrivate(f, "WriteDataVersion", 1)
                   Answer(DialogResult.Cancel)
                   f.mnuDataVersionCheck.PerformClick()
                   Assert.Contains("新しいタイルマップデータがあります", DialogTexts.Last)
                   ' Cancel leaves the stored version at 1.
                   Assert.Equal(1, DataVersion(f))
                   f.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub DataUpdateStopsBeforeWritingTheVersionWhenADownloadFails()
        UI.Run(Sub()
                   Dim f = StartForm()
                   Dim folder = CStr(GetField(f, "DataFolder"))
                   Dim js = folder & "\kjmapdata.js", xml = folder & "\tilemapdata.xml"
                   ' Version 1 is older, so the update is offered.
                   CallPrivate(f, "WriteDataVersion", 1)
                   ' "old" is written so the test can see tilemapdata.xml being downloaded again.
                   IO.File.WriteAllText(xml, "old")
                   ' A folder in the place of kjmapdata.js makes its download fail; tilemapdata.xml comes first.
                   IO.File.Move(js, js & ".bak")
                   IO.Directory.CreateDirectory(js)
                   Try
                       ' Yes accepts the update.
                       Answer(DialogResult.Yes)
                       f.mnuDataVersionCheck.PerformClick()
                       ' The new tilemapdata.xml holds the downloaded XML.
                       Assert.Contains("<?xml", IO.File.ReadAllText(xml))
                       ' The version stays 1, because the download that failed came before the
                       ' version was written.
                       Assert.Equal(1, DataVersion(f))
                       Assert.True(f.Visible)
                   Finally
                       ' The folder is removed and the real file put back, so later tests find
                       ' kjmapdata.js.
                       IO.Directory.Delete(js)
                       IO.File.Move(js & ".bak", js)
                       f.Close()
                   End Try
               End Sub)
    End Sub
End Class
