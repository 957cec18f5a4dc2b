''' <summary>
''' Settings dialog that copies My.Settings into its controls when it loads and writes them back
''' when OK is clicked. The OK handler first checks the typed size boxes. On a failure it raises the
''' CloseCancelF flag, which the FormClosing handler consumes to cancel the next close whose reason
''' is None, so the dialog stays open. Three color swatches share one click handler that edits their
''' background color, and those colors are what OK saves.
''' </summary>
Public Class frmSettings
    ''' <summary>
    ''' Set by the OK handler when a size check fails and cleared by FormClosing once it has
    ''' cancelled one close, so it blocks only a single close attempt.
    ''' </summary>
    Private CloseCancelF As Boolean

    Private Sub frmSettings_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Select Case e.CloseReason
            ' Closes with any other reason, such as the user closing the window, are left alone
            ' and the flag keeps its value.
            Case CloseReason.None
                If CloseCancelF = True Then
                    CloseCancelF = False
                    e.Cancel = True
                Else
                    e.Cancel = False
                End If
        End Select

    End Sub

    'フォームが閉じられれるときに設定項目を保存する
    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click

        ' The size boxes accept typed text: one that is not a number keeps the dialog open and
        ' nothing is saved.
        For Each cbo As ComboBox In {cboScaleFontSize, cboYearFontSize, cboMapInformationFontSize, cboOuterMapFontSize, cboMarkFontSize, cbPointSize}
            ' IsNumeric also accepts decimals, so a point size of "12.5" passes here and is later
            ' rounded by CInt to 12 (round half to even).
            If Not IsNumeric(cbo.Text) Then
                MsgBox("サイズには数値を入力して下さい。", vbExclamation)
                CloseCancelF = True
                Exit Sub
            End If
        Next

        ' Reached only when every size box held a number, so the CSng and CInt conversions below
        ' get numeric text.
        With My.Settings
            .CacheFLag = cbFolderChache.Checked

            .resolution = TrackBarResolution.Value

            .Font = cboFont.Text

            .ScaleFontSize = CSng(cboScaleFontSize.Text)
            .YearFontSize = CSng(cboYearFontSize.Text)
            .MapInformationFontSize = CSng(cboMapInformationFontSize.Text)
            .OutMapInformationFontSize = CSng(cboOuterMapFontSize.Text)
            .MarkFontSize = CSng(cboMarkFontSize.Text)

            If rbAD.Checked Then
                .EraPrintType = enmEraPrinting.AD
            Else
                .EraPrintType = enmEraPrinting.Japanese
            End If

            ' The width lists hold 0 to 5 in order, so the selected index equals the width itself;
            ' with nothing selected, -1 is stored.
            .kmlPointFrameWidth = cbPointLineWidth.SelectedIndex
            .kmlPointSize = CInt(cbPointSize.Text)
            .kmlPointShape = cbPointShape.SelectedIndex
            .kmlPointFrameColor = picPointFrameColor.BackColor
            .kmlPointInnerColor = picPointInnerColor.BackColor

            .gpxLineColor = picGPXcolor.BackColor
            .gpxLineWidth = cboGPXLineWidth.SelectedIndex
            ' The track bar works in tenths: a value of 15 is saved as a zoom ratio of 1.5.
            .ZoomRation = CSng(TrackBarZoomRatio.Value / 10)
        End With
    End Sub


    'OPtionフォームが表示されるとき、各項目に現在の設定を表示
    Private Sub frmSettings_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        With My.Settings
            cbFolderChache.Checked = .CacheFLag
            TrackBarResolution.Value = .resolution
            Dim i, j As Integer

            With cboFont
                .Items.Clear()
                ' Font names are refilled on every load after clearing, and the saved font is then
                ' set as text, so a font missing from the list still shows.
                For i = 0 To clsFontList_inPC.FontFamilyList.GetLength(0) - 1
                    .Items.Add(clsFontList_inPC.FontFamilyList(i).Name)
                Next
                .Text = My.Settings.Font

            End With
            For j = 8 To 20
                cboScaleFontSize.Items.Add(j)
                cboOuterMapFontSize.Items.Add(j)
                cboYearFontSize.Items.Add(j)
                cboMapInformationFontSize.Items.Add(j)
                cboMarkFontSize.Items.Add(j)
            Next j


            cbPointLineWidth.Items.AddRange(New Object() {0, 1, 2, 3, 4, 5})
            cboGPXLineWidth.Items.AddRange(New Object() {0, 1, 2, 3, 4, 5})
            cbPointSize.Items.AddRange(New Object() {5, 10, 15, 20})

            With My.Settings
                cboScaleFontSize.Text = CStr(.ScaleFontSize)
                cboYearFontSize.Text = CStr(.YearFontSize)
                cboMapInformationFontSize.Text = CStr(.MapInformationFontSize)
                cboOuterMapFontSize.Text = CStr(.OutMapInformationFontSize)
                cboMarkFontSize.Text = CStr(.MarkFontSize)

                If .EraPrintType = enmEraPrinting.AD Then
                    rbAD.Checked = True
                Else
                    rbJapanese.Checked = True
                End If

                ' These indexes are valid only because the items were added just above; a stored
                ' index outside 0 to 5 would throw.
                cbPointLineWidth.SelectedIndex = .kmlPointFrameWidth
                cbPointSize.Text = CStr(.kmlPointSize)
                cbPointShape.SelectedIndex = .kmlPointShape
                picPointFrameColor.BackColor = .kmlPointFrameColor
                picPointInnerColor.BackColor = .kmlPointInnerColor

                cboGPXLineWidth.SelectedIndex = .gpxLineWidth
                picGPXcolor.BackColor = .gpxLineColor
                ' Int truncates, so a stored ratio of 1.57 gives 15.7 and the slider shows 15.
                TrackBarZoomRatio.Value = CInt(Int(.ZoomRation * 10))

            End With
        End With
    End Sub

    ''' <summary>
    ''' One handler serves all three swatches. The sender tells which picture box to recolor, and
    ''' the dialog opens on its current color; Cancel leaves it unchanged.
    ''' </summary>
    Private Sub picPointFrameColor_Click(sender As System.Object, e As System.EventArgs) Handles picPointFrameColor.Click, picPointInnerColor.Click, picGPXcolor.Click

        Dim pic As PictureBox = DirectCast(sender, PictureBox)
        Dim Cdialog As ColorDialog = New ColorDialog
        Cdialog.Color = pic.BackColor
        'OKボタンがクリックされたとき、選択された色で表示する
        If Cdialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            pic.BackColor = Cdialog.Color
        End If

    End Sub
End Class
