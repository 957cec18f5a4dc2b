''' <summary>
''' Shows map legend images picked from a downloaded list. On load, ReadMapLegenedList makes sure
''' LegendFolder exists, fetches maplegend_list.txt into it and parses each line into a title and a
''' file name. The titles fill the combo box, and choosing one downloads that legend image on first
''' use and displays it. The owner Form1's menu check is cleared when the form closes, and the shown
''' image can be copied to the clipboard.
''' </summary>
Public Class frmMapLegend
    Private Structure schema_info
        Dim filename As String
        Dim title As String
    End Structure

    Dim mapschema() As schema_info

    ''' <summary>
    ''' Must be set by the caller before the form loads, since loading reads it.
    ''' </summary>
    Public LegendFolder As String
    Private Function ReadMapLegenedList() As Boolean

        If System.IO.Directory.Exists(LegendFolder) = False Then
            If clsGeneric.MakeFolder(LegendFolder) = False Then
                Return False
            End If
        End If

        Dim MapLegendFileN As String = LegendFolder & "\" & "maplegend_list.txt"

        If clsGeneric.Check_and_Download_File(MapLegendFileN, "http://maps.example/legend/maplegend_list.txt", True) = False Then
            Return False
        End If

        Dim objReader As System.IO.StreamReader = New System.IO.StreamReader(MapLegendFileN, System.Text.Encoding.GetEncoding("utf-8"))
        Dim i As Integer = 0
        ReDim mapschema(20)
        Try
            While objReader.EndOfStream <> True
                ' Each line is expected as title,filename; a line without a comma makes buf(1)
                ' fail, which the Catch reports and turns into False.
                Dim buf() As String = Split(objReader.ReadLine, ",")
                ' The array starts with 21 slots and grows by 20 at a time; for example, reaching
                ' the 22nd line (i = 21) resizes it to 42 slots.
                If mapschema.Length - 1 < i Then
                    'リストを拡大する
                    ReDim Preserve mapschema(i + 20)
                End If
                With mapschema(i)
                    .filename = buf(1)
                    .title = buf(0)
                End With
                i += 1
            End While

            ' Trims the unused tail so Length equals the number of lines read.
            ReDim Preserve mapschema(i - 1)
        Catch ex As Exception
            MsgBox(ex.Message, vbExclamation)
            Return False
        Finally
            objReader.Close()
        End Try
        Return True
    End Function

    Private Sub frmMapLegend_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Dim frm As Form1 = CType(Me.Owner, Form1)
        frm.mnuMapLegend.Checked = False
    End Sub

    Private Sub frmMapLegend_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If ReadMapLegenedList() = False Then
            Me.Close()
            Exit Sub
        End If

        With ComboBoxEx1
            Dim i As Integer
            For i = 0 To mapschema.Length - 1
                .Items.Add(mapschema(i).title)
            Next
            ' Setting SelectedIndex raises SelectedIndexChanged, so the first legend is loaded
            ' right away.
            .SelectedIndex = 0
        End With

    End Sub

    Private Sub ComboBoxEx1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxEx1.SelectedIndexChanged
        Dim idx As Integer = ComboBoxEx1.SelectedIndex
        Dim DownloadURL As String = "http://maps.example/legend/" & mapschema(idx).filename
        Dim LocalFilename As String = IO.Path.Combine(LegendFolder, mapschema(idx).filename)
        ' File names come from the downloaded list, so any that resolve outside LegendFolder, such
        ' as ..\x.png, are refused before anything is fetched or shown.
        If IsInLegendFolder(LocalFilename) = False Then
            Exit Sub
        End If
        ' Legends already downloaded are reused from the folder without a network request.
        If IO.File.Exists(LocalFilename) = False Then
            Me.Cursor = Cursors.WaitCursor
            If clsGeneric.Check_and_Download_File(LocalFilename, DownloadURL, False) = False Then
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            Me.Cursor = Cursors.Default
        End If

        PictureBox1.ImageLocation = LocalFilename
    End Sub

    Private Function IsInLegendFolder(ByVal path As String) As Boolean
        Try
            Dim baseFull As String = IO.Path.GetFullPath(LegendFolder)
            ' The trailing separator keeps a sibling such as C:\legend2 from passing as inside
            ' C:\legend.
            If baseFull.EndsWith(IO.Path.DirectorySeparatorChar.ToString) = False Then
                baseFull &= IO.Path.DirectorySeparatorChar
            End If
            Return IO.Path.GetFullPath(path).StartsWith(baseFull, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub btnCopy_Click(sender As Object, e As EventArgs) Handles btnCopy.Click
        Clipboard.SetImage(Me.PictureBox1.Image)
    End Sub
End Class
