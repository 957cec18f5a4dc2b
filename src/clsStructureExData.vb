''' <summary>
''' 緯度経度表現
''' </summary>
Public Structure strLatLon
    ''' <summary>
    ''' 緯度
    ''' </summary>
    Public Latitude As Single
    ''' <summary>
    ''' 経度
    ''' </summary>
    Public Longitude As Single

    Public Sub New(ByVal _latitude As Single, ByVal _Longitude As Single)
        Me.Latitude = _latitude
        Me.Longitude = _Longitude
    End Sub

    Sub New(ByVal LatLonDMS As strLatLonDegreeMinuteSecond)
        Call Me.fromDegreeMinuteSecond(LatLonDMS)
    End Sub

    ''' <summary>
    ''' PointF is read as X = longitude and Y = latitude, the same mapping that toPointF writes
    ''' back.
    ''' </summary>
    Sub New(Point As PointF)
        Me.Latitude = Point.Y
        Me.Longitude = Point.X
    End Sub

    Public Sub fromDegreeMinuteSecond(ByVal LatLonDMS As strLatLonDegreeMinuteSecond)
        ' Decimal degrees are degree + minute/60 + second/3600, so 35°30′36″ gives 35 + 0.5 + 0.01
        ' = 35.51; the parts are added as given, which matches the split in
        ' toDegreeMinuteSecond_sub, where degrees are floored and minutes stay non-negative.
        Me.Latitude = CSng(LatLonDMS.LatitudeDMS.Degree + LatLonDMS.LatitudeDMS.Minute / 60 + LatLonDMS.LatitudeDMS.Second / 3600)
        Me.Longitude = CSng(LatLonDMS.LongitudeDMS.Degree + LatLonDMS.LongitudeDMS.Minute / 60 + LatLonDMS.LongitudeDMS.Second / 3600)
    End Sub

    Public Function toDegreeMinuteSecond() As strLatLonDegreeMinuteSecond
        ' The function name serves as the implicit return variable, and each axis is split on its
        ' own by toDegreeMinuteSecond_sub.
        toDegreeMinuteSecond.LatitudeDMS = Me.toDegreeMinuteSecond_sub(Me.Latitude)
        toDegreeMinuteSecond.LongitudeDMS = Me.toDegreeMinuteSecond_sub(Me.Longitude)
    End Function

    Private Function toDegreeMinuteSecond_sub(V As Single) As strDegreeMinuteSeconde
        With toDegreeMinuteSecond_sub
            ' Int floors, so 35.51 gives Degree 35, then (0.51 × 60) = 30.6 gives Minute 30 and
            ' 0.6 × 60 gives Second of about 36; for -1.5 the floor is -2 and Minute is 30, and -2
            ' + 30/60 brings back -1.5.
            .Degree = CInt(Int(V))
            Dim i As Single = CSng((CDec(V) - .Degree) * 60)
            .Minute = CInt(Int(i))
            .Second = CSng((CDec(i) - .Minute) * 60)
        End With
    End Function


    Public Function toPointF() As PointF
        toPointF.X = Me.Longitude
        toPointF.Y = Me.Latitude
    End Function
End Structure
''' <summary>
''' 緯度経度で矩形指定
''' </summary>
''' <remarks>座標位置で指定。DMS分解不可</remarks>
Public Structure strLatLonBox
    ''' <summary>
    ''' 北西または北東
    ''' </summary>
    Public NorthWest As strLatLon
    ''' <summary>
    ''' 南西または南東
    ''' </summary>
    Public SouthEast As strLatLon

    Public Function toRectangleF() As RectangleF
        ' Top comes from the south latitude and bottom from the north one, so Y grows northward:
        ' NorthWest (lat 10, lon 20) with SouthEast (lat 5, lon 30) gives left 20, top 5, width
        ' 10, height 5.
        Return RectangleF.FromLTRB(Me.NorthWest.Longitude, Me.SouthEast.Latitude, Me.SouthEast.Longitude, Me.NorthWest.Latitude)
    End Function

    Public Overloads Sub Offset(LonOffset As Single, LatOffset As Single)
        ' Both corners move by the same amounts, so the box keeps its size.
        Me.NorthWest.Longitude += LonOffset
        Me.SouthEast.Longitude += LonOffset
        Me.NorthWest.Latitude += LatOffset
        Me.SouthEast.Latitude += LatOffset
    End Sub

    Public Sub New(ByVal _NorthWest As strLatLon, ByVal _SouthEast As strLatLon)
        Me.NorthWest = _NorthWest
        Me.SouthEast = _SouthEast
    End Sub

    Public Sub New(Rect As RectangleF)
        ' This is the inverse of toRectangleF: Rect.Bottom becomes the northern latitude and
        ' Rect.Top the southern one, so a box comes back unchanged from the round trip.
        Me.NorthWest.Longitude = Rect.Left
        Me.NorthWest.Latitude = Rect.Bottom
        Me.SouthEast.Longitude = Rect.Right
        Me.SouthEast.Latitude = Rect.Top
    End Sub

    Public ReadOnly Property CenterPoint As strLatLon
        Get
            ' The strLatLon constructor takes latitude first, so the averaged latitudes are passed
            ' first; the example corners above give lat 7.5, lon 25.
            Return New strLatLon((Me.SouthEast.Latitude + Me.NorthWest.Latitude) / 2, (Me.SouthEast.Longitude + Me.NorthWest.Longitude) / 2)
        End Get
    End Property
    ''' <summary>
    ''' Width is signed, while Height ignores the corner order.
    ''' </summary>
    Public ReadOnly Property Width
        Get
            Return Me.SouthEast.Longitude - Me.NorthWest.Longitude
        End Get
    End Property
    Public ReadOnly Property Height
        Get
            Return Math.Abs(Me.SouthEast.Latitude - Me.NorthWest.Latitude)
        End Get
    End Property
    Public ReadOnly Property NorthEast As strLatLon
        Get
            ' Takes the north latitude from NorthWest and the east longitude from SouthEast;
            ' SouthWest below mirrors this.
            Return (New strLatLon(Me.NorthWest.Latitude, Me.SouthEast.Longitude))
        End Get
    End Property
    Public ReadOnly Property SouthWest As strLatLon
        Get
            Return (New strLatLon(Me.SouthEast.Latitude, Me.NorthWest.Longitude))
        End Get
    End Property

End Structure
''' <summary>
''' 年月日
''' </summary>
Public Structure strYMD
    ''' <summary>
    ''' 年
    ''' </summary>
    Public Year As Short
    ''' <summary>
    ''' 月
    ''' </summary>
    Public Month As Byte
    ''' <summary>
    ''' 日
    ''' </summary>
    Public Day As Byte

    Public Sub New(ByVal Year As Short, ByVal Month As Byte, ByVal Day As Byte)
        Me.Year = Year
        Me.Month = Month
        Me.Day = Day
    End Sub

    Public Sub New(DateTime As DateTime)
        ' The DateTime parts are narrowed into the Short and Byte fields, and the time of day is
        ' dropped.
        Me.Year = DateTime.Year
        Me.Month = DateTime.Month
        Me.Day = DateTime.Day
    End Sub

    ''' <summary>
    ''' 旧形式(下4桁：年間通算日、それより上：年)
    ''' </summary>
    Public Sub New(ByVal oldTimeValue As Integer)
        ' Days per month, indexed by month number: index 0 is unused (Nothing is 0 for Integer),
        ' index 2 is filled by the leap-year test, and index 13 holds the length of the year.
        Dim MonthDayOfDay() As Integer = {Nothing, 31, Nothing, 31, 30, 31, 30, 31, 31, 30, 31, 30, 31, Nothing}
        ' -1 marks an empty date: all fields become 0, which nullFlag reports as empty, and
        ' getTomorrow and getYesterday use this to return an empty value.
        If oldTimeValue = -1 Then
            Me.Year = 0
            Me.Month = 0
            Me.Day = 0
        Else
            ' Integer division drops the four low digits, which hold the day of the year, so
            ' Y*10000 + 45 gives year Y and day-of-year 45.
            Me.Year = CShort(oldTimeValue \ 10000)
            If DateTime.IsLeapYear(Me.Year) Then
                MonthDayOfDay(2) = 29
                MonthDayOfDay(13) = 366
            Else
                MonthDayOfDay(2) = 28
                MonthDayOfDay(13) = 365
            End If
            Dim ss As Integer
            Dim dayOfYear As Integer = oldTimeValue Mod 10000
            Dim iMonth As Integer = 1
            ss = 0
            ' Adds month lengths until the running total reaches the day of the year, leaving
            ' iMonth one past the month that holds it; for day 45 in a common year the totals are
            ' 31 < 45, then 59 ≥ 45, so Month = 2 and Day = 45 − (59 − 28) = 14.
            Do
                ss += MonthDayOfDay(iMonth)
                iMonth += 1
            Loop While ss < dayOfYear
            Me.Month = CByte(iMonth - 1)
            Me.Day = CByte(dayOfYear - (ss - MonthDayOfDay(iMonth - 1)))
        End If
    End Sub

    ''' <summary>
    ''' 空データ判定（日が0なら空データとする）
    ''' </summary>
    Public Property nullFlag As Boolean
        Get
            ' Only Day is tested, so a value with Year and Month set but Day 0 still counts as
            ' empty.
            If Me.Day = 0 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(value As Boolean)
            If value Then
                Me.Year = 0
                Me.Month = 0
                Me.Day = 0
            Else
                ' Clearing the flag fills in today's date, which makes the value non-empty.
                Me.Year = Date.Today.Year
                Me.Month = Date.Today.Month
                Me.Day = Date.Today.Day
            End If
        End Set
    End Property

    Public Sub Reset()
        Me.Year = 0
        Me.Month = 0
        Me.Day = 0
    End Sub

    ''' <summary>
    ''' 値設定
    ''' </summary>
    ''' <param name="Year">年</param>
    ''' <param name="Month">月</param>
    ''' <param name="Day">日</param>
    Public Sub setYMD(ByVal Year As Short, ByVal Month As Byte, ByVal Day As Byte)
        Me.Year = Year
        Me.Month = Month
        Me.Day = Day
    End Sub

    Public Sub setYMD(DateTime As DateTime)
        Me.Year = DateTime.Year
        Me.Month = DateTime.Month
        Me.Day = DateTime.Day
    End Sub

    ''' <summary>
    ''' dateに変換
    ''' </summary>
    Public Function getDateTime() As Date
        ' The Date constructor throws for fields that do not form a valid date, the empty 0/0/0
        ' value among them, which is why the methods below check nullFlag before building a Date.
        Return New Date(Me.Year, Me.Month, Me.Day)
    End Function

    Public Function getTomorrow() As strYMD
        ' AddDays carries over month and year ends; an empty value gives back another empty value
        ' through the -1 constructor.
        If Not (Me.nullFlag) Then
            Dim d As New Date(Me.Year, Me.Month, Me.Day)
            With d
                Dim tmr As Date = .AddDays(1)
                Return New strYMD(tmr)
            End With
        Else
            Return New strYMD(-1)
        End If
    End Function
    Public Function getYesterday() As strYMD
        If Not (Me.nullFlag) Then
            Dim d As New Date(Me.Year, Me.Month, Me.Day)
            With d
                Dim tmr As Date = .AddDays(-1)
                Return New strYMD(tmr)
            End With
        Else
            Return New strYMD(-1)
        End If
    End Function
    Public Function checkTwoTimesIsSeries(Time As strYMD) As Boolean
        If Time.nullFlag Or Me.nullFlag Then Return False
        Dim y1, tm As Date
        ' The result is True only when this date is exactly one day before or after Time; equal
        ' dates return False, and so does an empty date on either side.
        y1 = New Date(Time.Year, Time.Month, Time.Day).AddDays(-1)
        tm = New Date(Time.Year, Time.Month, Time.Day).AddDays(1)
        Dim i As Date = Me.getDateTime
        If (i.Equals(y1) Or i.Equals(tm)) Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Overrides Function ToString() As String
        If Me.nullFlag Then Return "未設定"
        Return Me.getDateTime.ToString("yyyy/MM/dd")
    End Function

    Public Overloads Function ToString(format As String) As String
        If Me.nullFlag Then Return "未設定"
        Return Me.getDateTime.ToString(format)
    End Function

    Public Function toValue() As Integer
        ' Packs the date into a yyyymmdd integer so that comparing values orders dates; a reset
        ' date gives 0.
        Return Me.Day + Me.Month * 100 + Me.Year * 10000
    End Function
    Public Overloads Sub fromString(Value As String)
        ' "未設定" is the text ToString writes for an empty date, so reading it back gives a reset
        ' value.
        If Value = "未設定" Then
            Me.reset()
            Exit Sub
        End If
        ' The digits are read at fixed positions 0, 5 and 8, which fit the yyyy/MM/dd text from
        ' ToString whatever one-character separator it uses; Val reads the leading digits of each
        ' slice.
        Me.Year = CShort(Val(Value.Substring(0, 4)))
        Me.Month = CByte(Val(Value.Substring(5, 2)))
        Me.Day = CByte(Val(Value.Substring(8, 2)))
    End Sub
    Public Overloads Sub fromValue(value As Integer)
        ' Left-padding to eight digits lets short values still split as yyyymmdd: 1231 becomes
        ' "00001231", which gives Year 0, Month 12, Day 31.
        Dim s As String = Right("00000000" & value.ToString(), 8)
        Me.Year = CShort(Val(s.Substring(0, 4)))
        Me.Month = CByte(Val(s.Substring(4, 2)))
        Me.Day = CByte(Val(s.Substring(6, 2)))
    End Sub

    Public Function checkDurationIn(duration As Start_End_Time_data) As Boolean
        ' An empty date, or a duration with both ends empty, counts as inside; an empty end is
        ' open, and both bounds are inclusive.
        If Me.nullFlag Or (duration.StartTime.nullFlag And duration.EndTime.nullFlag) Then Return True
        Dim t As Date = Me.getDateTime
        If duration.StartTime.nullFlag = False Then
            Dim s As Date = duration.StartTime.getDateTime
            If duration.EndTime.nullFlag = True Then
                If s <= t Then Return True
                Return False
            Else
                Dim e As Date = duration.EndTime.getDateTime
                If s <= t And t <= e Then Return True
                Return False
            End If
        ElseIf duration.EndTime.nullFlag = False Then
            Dim e As Date = duration.EndTime.getDateTime
            If t <= e Then Return True
            Return False
        End If
    End Function
    Public Shared Function checkDurationOverlapped(duration1 As Start_End_Time_data, duration2 As Start_End_Time_data) As Boolean
        ' Two durations are apart only when one ends strictly before the other starts; a
        ' comparison that involves an empty bound is skipped, so the result falls through to True,
        ' and ending and starting on the same day counts as overlapping.
        If Not (duration1.EndTime.nullFlag) And Not (duration2.StartTime.nullFlag) Then
            If duration1.EndTime.getDateTime < duration2.StartTime.getDateTime Then Return False
        End If
        If Not (duration2.EndTime.nullFlag) And Not (duration1.StartTime.nullFlag) Then
            If duration2.EndTime.getDateTime < duration1.StartTime.getDateTime Then Return False
        End If
        Return True
    End Function
    Public Shared Function checkDurationInclusion(duration1 As Start_End_Time_data, duration2 As Start_End_Time_data) As Boolean
        ' Tests whether duration1 lies inside duration2: when duration2 has a start, duration1
        ' needs a start strictly after it; then an empty end on duration2 accepts any end, and
        ' otherwise duration1's end must be set and on or before duration2's end.
        If duration2.StartTime.nullFlag = False Then
            If duration1.StartTime.nullFlag Then Return False
            If duration1.StartTime.getDateTime <= duration2.StartTime.getDateTime Then Return False
            If duration2.EndTime.nullFlag Then Return True
            If duration1.EndTime.nullFlag Then Return False
            If duration1.EndTime.getDateTime <= duration2.EndTime.getDateTime Then Return True
            Return False
        Else
            ' When duration2 has no start, only the end is checked, and an empty end on duration1
            ' fails unless duration2's end is also empty.
            If duration2.EndTime.nullFlag Then Return True
            If duration1.EndTime.nullFlag Then Return False
            If duration1.EndTime.getDateTime <= duration2.EndTime.getDateTime Then Return True
            Return False
        End If
    End Function

    Public Shared Function getEarlier(YMD1 As strYMD, YMD2 As strYMD) As strYMD
        ' Compares the packed yyyymmdd values and returns YMD2 on a tie; a reset date, with value
        ' 0, counts as earlier than any set date with a positive year.
        If YMD1.toValue < YMD2.toValue Then
            Return YMD1
        Else
            Return YMD2
        End If
    End Function
    Public Shared Function getLatter(YMD1 As strYMD, YMD2 As strYMD) As strYMD
        If YMD1.toValue > YMD2.toValue Then
            Return YMD1
        Else
            Return YMD2
        End If
    End Function

    Public Shared Function DaysInMonth(year As Integer, month As Integer) As Integer
        ' Passes the work to DateTime.DaysInMonth, which throws for a month outside 1 to 12.
        Return DateTime.DaysInMonth(year, month)
    End Function
End Structure
''' <summary>
''' 年月日データ
''' </summary>
Public Structure Start_End_Time_data
    ''' <summary>
    ''' 開始年月日
    ''' </summary>
    Public StartTime As strYMD
    ''' <summary>
    ''' 終了年月
    ''' </summary>
    Public EndTime As strYMD

    Public Sub New(ByVal StartTime As strYMD, ByVal EndTime As strYMD)
        Me.StartTime = StartTime
        Me.EndTime = EndTime
    End Sub
    Public Sub Reset()
        Call Me.StartTime.Reset()
        Call Me.EndTime.Reset()
    End Sub

    Public Overrides Function ToString() As String
        Dim rtn As String = ""
        ' An empty start prints as "開始" followed by ToString's "未設定", which gives "開始未設定", the
        ' marker that fromString checks for; the end gets "終了" in the same way.
        If Me.StartTime.nullFlag Then rtn = "開始"
        rtn &= Me.StartTime.ToString & "-"
        If Me.EndTime.nullFlag Then rtn &= "終了"
        rtn &= Me.EndTime.ToString
        Return rtn
    End Function
    Public Overloads Sub fromString(Value As String)
        ' Splits on '-', so the text must contain a dash and the dates themselves must not.
        Dim s() As String = Value.Split("-"c)
        If s(0) = "開始未設定" Then
            Me.StartTime.reset()
        Else
            Me.StartTime.fromString(s(0))
        End If
        If s(1) = "終了未設定" Then
            Me.EndTime.reset()
        Else
            Me.EndTime.fromString(s(1))
        End If
    End Sub
    Public Overloads Sub fromString(Value As String, Separater As String)
        Dim p As Integer = Value.IndexOf(Separater)
        ' Drops everything up to and including the first Separater before parsing, or parses the
        ' whole string when Separater is absent; for "label:start-end" with ":" only "start-end"
        ' is passed on.
        fromString(Value.Substring(If(p = -1, 0, p + Separater.Length)))
    End Sub

    ''' <summary>
    ''' 入力値が大小関係を保っているかのチェック　空の場合はTrue
    ''' </summary>
    Public Function checkStartEndTime() As Boolean
        If Me.StartTime.nullFlag Or Me.EndTime.nullFlag Then Return True
        ' The comparison is strict, so equal start and end dates return False.
        If Me.StartTime.toValue < Me.EndTime.toValue Then Return True
        Return False
    End Function
End Structure
''' <summary>
''' ARGBカラー情報
''' </summary>
Public Structure colorARGB
    ''' <summary>
    ''' Alphaブレンド設定値
    ''' </summary>
    Public a As Byte
    ''' <summary>
    ''' RedColor
    ''' </summary>
    Public r As Byte
    ''' <summary>
    ''' GreenColor
    ''' </summary>
    Public g As Byte
    ''' <summary>
    ''' BlueColor
    ''' </summary>
    Public b As Byte

    Public Sub New(ByVal a As Byte, ByVal r As Byte, ByVal g As Byte, ByVal b As Byte)
        Me.a = a
        Me.r = r
        Me.g = g
        Me.b = b
    End Sub

    Public Sub New(ByVal colorValue As Integer)
        ' Color.FromArgb(Integer) takes alpha from the top byte, so &HFF0000 gives a = 0, r = 255,
        ' g = 0, b = 0, a fully transparent red.
        setColor(colorValue)
    End Sub

    Public Sub New(alphaValue As Byte, RGBcolorValue As Integer)
        ' Only the RGB bytes of RGBcolorValue are kept and alpha comes from alphaValue, so (128,
        ' &HFF0000) gives a = 128, r = 255, g = 0, b = 0.
        Dim c As System.Drawing.Color = System.Drawing.Color.FromArgb(RGBcolorValue)
        Me.a = alphaValue
        Me.r = c.R
        Me.g = c.G
        Me.b = c.B
    End Sub

    Public Sub New(col As System.Drawing.Color)
        Me.a = col.A
        Me.r = col.R
        Me.g = col.G
        Me.b = col.B

    End Sub

    Public Sub setColor(ByVal col As System.Drawing.Color)
        Me.a = col.A
        Me.r = col.R
        Me.g = col.G
        Me.b = col.B
    End Sub

    Public Sub setColor(ByVal colorValue As Integer)
        Dim c As System.Drawing.Color = System.Drawing.Color.FromArgb(colorValue)
        Me.a = c.A
        Me.r = c.R
        Me.g = c.G
        Me.b = c.B
    End Sub

    Public Function getColor() As System.Drawing.Color
        Return System.Drawing.Color.FromArgb(Me.a, Me.r, Me.g, Me.b)
    End Function

End Structure

''' <summary>
''' パソコンのフォントリスト
''' </summary>
Public Class clsFontList_inPC
    Public Shared FontFamilyList() As System.Drawing.FontFamily
    ''' <summary>
    ''' The shared constructor runs once, before the class is first used, so the list is a snapshot
    ''' and fonts installed later are not seen.
    ''' </summary>
    Shared Sub New()
        Dim oFont As New System.Drawing.Text.InstalledFontCollection()
        FontFamilyList = oFont.Families()
    End Sub

    ''' <summary>
    ''' パソコンに、指定されたフォントがあるか？（フォント名のみ）
    ''' </summary>
    Public Shared Function checkFontExist(FontName As String) As Boolean
        ' Compares FontName with each family's Name using = and returns at the first match; an
        ' empty list returns False.
        For i As Integer = 0 To FontFamilyList.GetLength(0) - 1
            If FontName = FontFamilyList(i).Name Then Return True
        Next
        Return False
    End Function
End Class
