Imports kjmap3

''' <summary>
''' Marks added, edited and deleted from the right-click menu, jumped to, deleted several at
''' once, drawn on the pane and saved to / opened from a .kmk file.
''' </summary>
Public Class MarkTests

    ''' <summary>Fills the name box of the next frmMark and presses OK once the answer returns.</summary>
    Private Shared Sub AnswerMark(name As String)
        UI.DialogAnswers.Enqueue(Sub(f)
                                     Dim d As frmMark = CType(f, frmMark)
                                     d.txtName.Text = name
                                     ' OK is pressed through BeginInvoke so the click runs after
                                     ' this answer returns and the timer has marked the form as
                                     ' handled. Any message the OK button raises is then answered
                                     ' by the next queued answer on a later tick.
                                     d.BeginInvoke(Sub() d.btnOK.PerformClick())
                                 End Sub)
    End Sub

    ''' <summary>Lat/lon of a screen point of pane 0.</summary>
    Private Shared Function LatLonAt(f As Form1, p As Point) As strLatLon
        ' Pane 0's Screen_info maps the pane pixel to map coordinates, and Get_Reverse_XY turns
        ' these back into lat/lon through the map projection. The tests use this to check where a
        ' mark was placed.
        Dim s As Screen_info = CType(UI.GetField(f, "ScrData"), Screen_info())(0)
        Dim md As clsMapData = CType(UI.GetField(f, "MapData"), clsMapData)
        Return New strLatLon(spatial.Get_Reverse_XY(s.getSRXY(p), md.Map))
    End Function

    ''' <summary>A right click on pane 0 at p, as the user opens the mark menu.</summary>
    Private Shared Sub RightClick(f As Form1, p As Point)
        Dim pic As PictureBox = CType(UI.GetField(f, "picMap"), PictureBox())(0)
        ' The private handler is called directly with a right-button event at p, because StartForm
        ' keeps the real pointer off the window. The handler sets the click point and the Enabled
        ' state of the mark menu items, which the tests read afterwards.
        UI.CallPrivate(f, "picMap_MouseUp", pic, New MouseEventArgs(MouseButtons.Right, 1, p.X, p.Y, 0))
        ' The menu is closed so it does not stay open during the next click; the item states set
        ' by the handler stay readable.
        f.ContextMenuStrip1.Close()
    End Sub

    ''' <summary>
    ''' The order matters: the right click fixes the position, and the answer must be queued before
    ''' PerformClick, because the modal frmMark blocks until the timer answers it.
    ''' </summary>
    Private Shared Sub AddMark(f As Form1, p As Point, name As String)
        RightClick(f, p)
        AnswerMark(name)
        f.mnuAddMark.PerformClick()
    End Sub

    Private Shared Sub SetMarks(f As Form1, ParamArray names() As String)
        ' VB array bounds make ml one element longer than names: two names give ml(0) to ml(2).
        ' Mark_n holds the real count, so the spare slot is never read.
        Dim ml(names.Length) As Mark_Info
        For i As Integer = 0 To names.Length - 1
            ml(i).name = names(i)
            ' Marks are spaced 0.01 degrees apart, so "A" sits at 35.6/139.7 and "B" at
            ' 35.61/139.71.
            ml(i).latlon = New strLatLon(35.6F + i * 0.01F, 139.7F + i * 0.01F)
        Next
        UI.SetField(f, "MarkList", ml)
        UI.SetField(f, "Mark_n", names.Length)
    End Sub

    Private Shared Function Marks(f As Form1) As Mark_Info()
        Dim n As Integer = CInt(UI.GetField(f, "Mark_n"))
        ' Only the first Mark_n entries count, so spare slots past the count are dropped.
        Return CType(UI.GetField(f, "MarkList"), Mark_Info()).Take(n).ToArray()
    End Function

    ''' <summary>The flag of a mark at p is filled red a few pixels up and right of p.</summary>
    Private Shared Function FlagAt(f As Form1, p As Point) As Boolean
        Dim pic As PictureBox = CType(UI.GetField(f, "picMap"), PictureBox())(0)
        ' Reads pane 0's Bitmap and compares ARGB values, so a pixel that is red but has a
        ' different alpha would not match.
        Return CType(pic.Image, Bitmap).GetPixel(p.X + 3, p.Y - 15).ToArgb = Color.Red.ToArgb
    End Function

    <Fact>
    Public Sub AddTwo_Drawn_EditRenames_DeleteKeepsTheOther()
        UI.Run(Sub()
                   Dim f = UI.StartForm()
                   Dim pic As PictureBox = CType(UI.GetField(f, "picMap"), PictureBox())(0)
                   Dim pA As New Point(pic.Width \ 2, pic.Height \ 2)
                   ' pB is 80 px left of and 60 px below pA, far enough that a click near one mark
                   ' never picks the other.
                   Dim pB As New Point(pic.Width \ 2 - 80, pic.Height \ 2 + 60)
                   Assert.False(FlagAt(f, pA))
                   Assert.False(FlagAt(f, pB))

                   ' The name has a comma and non-ASCII text, which must be kept exactly as typed.
                   AddMark(f, pA, "東口, 1番")
                   AddMark(f, pB, "西口")
                   Assert.Equal({"東口, 1番", "西口"}, Marks(f).Select(Function(m) m.name))
                   Assert.True(FlagAt(f, pA))
                   Assert.True(FlagAt(f, pB))

                   ' Edit and delete are offered only when a mark lies a few pixels from the click.
                   RightClick(f, New Point(pA.X + 40, pA.Y))
                   Assert.False(f.mnuEditMark.Enabled)
                   Assert.False(f.mnuDeleteMark.Enabled)
                   ' (pA.X+3, pA.Y-2) lies within a few pixels of pA, so the edit and delete items
                   ' become enabled.
                   RightClick(f, New Point(pA.X + 3, pA.Y - 2))
                   Assert.True(f.mnuEditMark.Enabled)
                   AnswerMark("東口広場")
                   f.mnuEditMark.PerformClick()
                   Assert.Equal("東口広場", Marks(f)(0).name)
                   ' The edit renames the mark but keeps its position, which still matches the
                   ' lat/lon under pA.
                   Assert.Equal(LatLonAt(f, pA).Latitude, Marks(f)(0).latlon.Latitude)

                   Assert.True(f.mnuDeleteMark.Enabled)
                   ' Yes answers the delete confirmation.
                   UI.Answer(DialogResult.Yes)
                   f.mnuDeleteMark.PerformClick()
                   Assert.Equal({"西口"}, Marks(f).Select(Function(m) m.name))
                   Assert.False(FlagAt(f, pA))
                   Assert.True(FlagAt(f, pB))
                   f.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub EmptyName_KeepsMarkDialogOpen()
        UI.Run(Sub()
                   Dim f = UI.StartForm()
                   ' d is captured by the first answer so the second answer can reach the
                   ' still-open frmMark.
                   Dim d As frmMark = Nothing
                   UI.DialogAnswers.Enqueue(Sub(frm)
                                                d = CType(frm, frmMark)
                                                d.txtName.Text = ""
                                                d.BeginInvoke(Sub() d.btnOK.PerformClick())
                                            End Sub)
                   ' The message is answered, then the still open dialog gets a name.
                   UI.DialogAnswers.Enqueue(Sub(frm)
                                                ' This answer closes the "enter a name" message. The
                                                ' name and the second OK are posted to frmMark,
                                                ' which is still open.
                                                frm.DialogResult = DialogResult.OK
                                                d.BeginInvoke(Sub()
                                                                  d.txtName.Text = "名前"
                                                                  d.btnOK.PerformClick()
                                                              End Sub)
                                            End Sub)
                   ' ClickLatLon is set directly in place of a right click, giving the add command
                   ' its position.
                   UI.SetField(f, "ClickLatLon", New strLatLon(35.6F, 139.7F))
                   f.mnuAddMark.PerformClick()
                   ' The message text is recorded even though the form closes, because
                   ' AnswerDialogs adds to DialogTexts before it answers.
                   Assert.Contains(UI.DialogTexts, Function(t) t.Contains("名前を入力してください"))
                   Assert.Equal({"名前"}, Marks(f).Select(Function(m) m.name))
                   f.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub Jump_NeedsMarksAndSelection_MovesViewToChosenMark()
        UI.Run(Sub()
                   Dim f = UI.StartForm()
                   ' With no marks and no queued answer, the message is recorded and then
                   ' cancelled.
                   f.mnuMarkJump.PerformClick()
                   Assert.Contains(UI.DialogTexts, Function(t) t.Contains("目印が設定されていません"))

                   SetMarks(f, "A", "B")
                   Dim d As frmMarkJump = Nothing
                   UI.DialogAnswers.Enqueue(Sub(frm)
                                                d = CType(frm, frmMarkJump)
                                                ' OK with nothing selected raises the "select a
                                                ' mark" message, which the next answer takes.
                                                d.BeginInvoke(Sub() d.btnOK.PerformClick())
                                            End Sub)
                   UI.DialogAnswers.Enqueue(Sub(frm)
                                                frm.DialogResult = DialogResult.OK
                                                d.BeginInvoke(Sub()
                                                                  ' Index 1 picks "B", the second mark.
                                                                  d.lstMark.SelectedIndex = 1
                                                                  d.btnOK.PerformClick()
                                                              End Sub)
                                            End Sub)
                   f.mnuMarkJump.PerformClick()
                   Assert.Contains(UI.DialogTexts, Function(t) t.Contains("目印を選択してください"))
                   Assert.Equal({"A", "B"}, d.lstMark.Items.Cast(Of String))

                   Dim md As clsMapData = CType(UI.GetField(f, "MapData"), clsMapData)
                   Dim target As PointF = spatial.Get_Converted_XY(Marks(f)(1).latlon.toPointF, md.Map)
                   ' The screen data of the selected tab is read, because the jump moves that
                   ' pane's view.
                   Dim s As Screen_info = CType(UI.GetField(f, "ScrData"), Screen_info())(f.TabControl.SelectedIndex)
                   Dim c As PointF = s.Get_CenterPoint
                   ' The tolerance is 1% of the view size: a view 2000 units wide allows the
                   ' centre to lie within 20 units of the target.
                   Assert.InRange(c.X, target.X - s.ScrView.Width / 100, target.X + s.ScrView.Width / 100)
                   Assert.InRange(c.Y, target.Y - s.ScrView.Height / 100, target.Y + s.ScrView.Height / 100)
                   f.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub DeleteSeveral_KeepsUncheckedInOrder()
        UI.Run(Sub()
                   Dim f = UI.StartForm()
                   SetMarks(f, "A", "B", "C", "D")
                   Dim before = Marks(f)
                   UI.DialogAnswers.Enqueue(Sub(frm)
                                                Dim d As frmMarkDelete = CType(frm, frmMarkDelete)
                                                ' Items 1 and 3 ("B" and "D") are checked. Setting
                                                ' DialogResult directly closes the modal form.
                                                d.chkMark.SetItemChecked(1, True)
                                                d.chkMark.SetItemChecked(3, True)
                                                d.DialogResult = DialogResult.OK
                                            End Sub)
                   f.目印削除DToolStripMenuItem.PerformClick()
                   ' Whole structs are compared, so the kept marks "A" and "C" must also keep
                   ' their lat/lon and their order.
                   Assert.Equal({before(0), before(2)}, Marks(f))
                   f.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub SaveThenOpen_RestoresMarks_BrokenFileKeepsThem()
        UI.Run(Sub()
                   Dim f = UI.StartForm()
                   ' A unique temp folder keeps runs from sharing files.
                   Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "marktest" & Guid.NewGuid().ToString("N"))
                   IO.Directory.CreateDirectory(dir)
                   Dim path As String = IO.Path.Combine(dir, "m.kmk")
                   SetMarks(f, "駅, 北口", "寺")
                   Dim saved = Marks(f)
                   AnswerFile(path)
                   f.mnuSaveMarkFile.PerformClick()
                   ' Each mark gives one line, even a name that contains a comma.
                   Assert.Equal(2, IO.File.ReadAllLines(path).Length)

                   ' The marks are overwritten with "X", so only a real load can bring back the
                   ' saved ones.
                   SetMarks(f, "X")
                   AnswerFile(path)
                   f.mnuOpenMarkFile.PerformClick()
                   ' The lat/lon values must survive the round trip through the text file
                   ' unchanged.
                   Assert.Equal(saved, Marks(f))

                   ' A bad line after a good one: the marks stay as they were.
                   Dim bad As String = IO.Path.Combine(dir, "bad.kmk")
                   IO.File.WriteAllText(bad, "甲" & vbTab & "35.1" & vbTab & "139.1" & vbLf & "乙" & vbTab & "北" & vbTab & "139.2" & vbLf)
                   AnswerFile(bad)
                   f.mnuOpenMarkFile.PerformClick()
                   Assert.Contains(UI.DialogTexts, Function(t) t.Contains("2行目"))
                   ' The good first line was not applied either; the whole load is dropped.
                   Assert.Equal(saved, Marks(f))

                   ' The file menus' dialogs refuse a missing folder, so the failed write is called directly.
                   Assert.False(CBool(UI.CallPrivate(f, "saveMarkFile", IO.Path.Combine(dir, "none", "m.kmk"))))
                   Assert.Contains(UI.DialogTexts, Function(t) t.Contains("保存できませんでした"))
                   IO.Directory.Delete(dir, True)
                   f.Close()
               End Sub)
    End Sub
End Class
