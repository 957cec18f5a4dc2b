''' <summary>
''' 汎用の処理（フォルダ作成、ファイルのダウンロード、年次の表記）
''' </summary>
Public Class clsGeneric

    ''' <summary>
    ''' Also returns True when the folder already exists, because CreateDirectory does not fail in
    ''' that case. Any exception, such as a bad path or missing permission, becomes False.
    ''' </summary>
    Public Shared Function MakeFolder(ByVal FolderName As String) As Boolean
        Try
            System.IO.Directory.CreateDirectory(FolderName)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' URLのファイルをFileNameに保存する。OverWriteFがFalseでファイルがすでにあればダウンロードしない。
    ''' ダウンロードに失敗したときは元のファイルを残してFalseを返す。
    ''' </summary>
    Public Shared Function Check_and_Download_File(ByVal FileName As String, ByVal URL As String, ByVal OverWriteF As Boolean) As Boolean
        ' An existing file counts as success without any check of its contents.
        If OverWriteF = False AndAlso System.IO.File.Exists(FileName) Then Return True
        Dim tmpFile As String = FileName & ".download"
        Dim wc As New System.Net.WebClient
        Try
            wc.DownloadFile(URL, tmpFile)
            ' File.Move throws if the target exists, so the old file is deleted first. Between
            ' these two steps FileName briefly does not exist.
            If System.IO.File.Exists(FileName) Then System.IO.File.Delete(FileName)
            System.IO.File.Move(tmpFile, FileName)
            Return True
        Catch ex As Exception
            If System.IO.File.Exists(tmpFile) Then System.IO.File.Delete(tmpFile)
            Return False
        Finally
            wc.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' 年次の表記。My.Settings.EraPrintTypeが0なら西暦（1896-1909年）、それ以外は元号（明治29-42年）。
    ''' </summary>
    Public Shared Function get_DataYear(ByVal StartYear As Integer, ByVal EndYear As Integer) As String
        If My.Settings.EraPrintType = enmEraPrinting.AD Then
            If StartYear = EndYear Then Return StartYear & "年"
            Return StartYear & "-" & EndYear & "年"
        End If
        Dim sEra As String = get_Era(StartYear), eEra As String = get_Era(EndYear)
        If StartYear = EndYear Then Return sEra & "年"
        ' 同じ元号なら後ろの元号名を省く
        If get_Era(StartYear, False) = get_Era(EndYear, False) Then eEra = Mid(eEra, get_Era(EndYear, False).Length + 1)
        ' When the eras differ both names stay. For example, 1910 to 1915 gives "明治43-大正4年", since
        ' 1915 - 1912 + 1 = 4.
        Return sEra & "-" & eEra & "年"
    End Function

    Private Shared Function get_Era(ByVal Year As Integer, Optional ByVal WithYear As Boolean = True) As String
        Dim EraName() As String = {"明治", "大正", "昭和", "平成", "令和"}
        Dim EraStart() As Integer = {1868, 1912, 1926, 1989, 2019}
        Dim i As Integer = EraStart.Length - 1
        ' Scans from the newest era backwards and stops at index 0. A year counts as year 1 of an
        ' era from its start year on, so 1989 gives 平成1. Years before 1868 still get 明治 with a
        ' zero or negative number, for example 1860 gives 明治-7.
        Do While i > 0 AndAlso Year < EraStart(i)
            i -= 1
        Loop
        If WithYear = False Then Return EraName(i)
        Return EraName(i) & (Year - EraStart(i) + 1).ToString
    End Function

    ''' <summary>
    ''' 一時フォルダを作る。作れなかったときは""を返す。
    ''' </summary>
    Public Shared Function MakeTempFolder() As String
        ' A new GUID on every call gives a distinct folder name, so separate calls do not share a
        ' folder.
        Dim TPath As String = System.IO.Path.Combine(System.IO.Path.GetTempPath, "kjmap3_" & Guid.NewGuid.ToString("N"))
        If MakeFolder(TPath) = False Then Return ""
        Return TPath
    End Function
End Class
