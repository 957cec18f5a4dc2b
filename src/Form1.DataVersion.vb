Partial Public Class Form1
    ''' <summary>
    ''' データフォルダの dataversion.txt に書かれたデータバージョン。ファイルがないか数値でなければ0。
    ''' </summary>
    Private Function ReadDataVersion() As Integer
        Dim FileN As String = DataFolder & "\dataversion.txt"
        If System.IO.File.Exists(FileN) = False Then Return 0
        Dim Vn As Integer
        ' Surrounding whitespace, such as a trailing newline, is trimmed first. Text that still
        ' fails to parse, like "3a", gives 0.
        If Integer.TryParse(Trim(System.IO.File.ReadAllText(FileN)), Vn) = False Then Return 0
        Return Vn
    End Function

    'データバージョンを dataversion.txt に書き込む
    Private Sub WriteDataVersion(ByVal Version As Integer)
        ' Overwrites the whole file with only the number, which is the form ReadDataVersion reads
        ' back.
        System.IO.File.WriteAllText(DataFolder & "\dataversion.txt", Version.ToString)
    End Sub
End Class
