''' <summary>
''' 日付・数値の書式変換（西暦・和暦）
''' 元号の一覧は和暦マスタから読み込み（GetFormatData）、それまでは標準の元号を使います。
''' </summary>
Public Class FormatValue

    '既定の書式
    Private Const FORMAT_GG As String = "yyyy/MM/dd"
    ''' <summary>
    ''' Display form for dates, for example 令和05年04月09日; ToJP and ActionDateControlLostFocus use it
    ''' by default.
    ''' </summary>
    Private Const FORMAT_JP As String = "ggyy年MM月dd日"
    ''' <summary>
    ''' Compact input form: g is replaced by the era letter in ActionDateControlGotFocus, so
    ''' 2023-04-09 becomes R050409, which TryParseDate reads back.
    ''' </summary>
    Private Const FORMAT_JP_INPUT As String = "gyyMMdd"

    '標準の元号（番号,初日,日本語,英字）　和暦マスタの初期値と同じ
    Private Shared ReadOnly ERA_DEFAULT As String() = {"1,18680125,明治,M", "2,19120730,大正,T", "3,19261225,昭和,S", "4,19890108,平成,H", "5,20190501,令和,R"}

    ''' <summary>
    ''' Gregorian ja-JP format info, used for every Western parse and format in this class.
    ''' </summary>
    Private mFormatGG As System.Globalization.DateTimeFormatInfo
    ''' <summary>
    ''' The same culture switched to JapaneseCalendar; it is kept as a separate object because
    ''' setting Calendar on the Gregorian one would change mFormatGG too.
    ''' </summary>
    Private mFormatJP As System.Globalization.DateTimeFormatInfo
    Private mCulture As JapaneseCulture
    '元号一覧（初日の昇順）
    Private mEras As List(Of JapaneseCulture.stEraInfo)
    ''' <summary>
    ''' Pairs of era number and first day as an integer, rebuilt by setEras, for example {5,
    ''' 20190501}.
    ''' </summary>
    Private mFormatDataJPI As List(Of Integer())

    ' Era text: the era name or its first character, or its letter, then year, month and day
    ' (元年 is turned into 1年 before matching). The optional tail is a time.
    Private Shared ReadOnly mEraPattern As New System.Text.RegularExpressions.Regex(
        "^(?<era>[^\d\s./:年月日]+)\s*(?<y>\d{1,2})\s*[年./]?\s*(?<m>\d{1,2})\s*[月./]?\s*(?<d>\d{1,2})\s*日?(?<t>\s+\S.*)?$")
    ''' <summary>
    ''' Shape check only for IsMatchDate: eight digits, yyyy/M/d with /, . or - as separators, or
    ''' yyyy年M月d日, with no inner spaces.
    ''' </summary>
    Private Shared ReadOnly mDatePattern As New System.Text.RegularExpressions.Regex(
        "^(\d{8}|\d{4}[/.\-]\d{1,2}[/.\-]\d{1,2}|\d{4}年\d{1,2}月\d{1,2}日)$")

    Public Sub New()
        ' useUserOverride False keeps user changes to the regional settings out of parsing and
        ' formatting.
        Dim culture As New System.Globalization.CultureInfo("ja-JP", False)
        mFormatGG = culture.DateTimeFormat
        Dim cultureJP As New System.Globalization.CultureInfo("ja-JP", False)
        cultureJP.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()
        mFormatJP = cultureJP.DateTimeFormat
        ' mCulture must exist before setEras runs, because setEras assigns mCulture.EraInfo.
        mCulture = New JapaneseCulture(mFormatJP)

        Dim eras As New List(Of JapaneseCulture.stEraInfo)
        For Each strEra As String In ERA_DEFAULT
            Dim items As String() = strEra.Split(","c)
            ' Items are number, first day (yyyyMMdd), Japanese name and letter, in the same order
            ' as ERA_DEFAULT.
            eras.Add(newEra(items(0), items(1), items(2), items(3)))
        Next
        setEras(eras)
    End Sub

#Region "設定"
    ''' <summary>
    ''' 和暦マスタから元号の一覧を読み込みます。日付にならない行は使いません。
    ''' </summary>
    Public Sub GetFormatData(ByVal dbOperate As Database)
        Dim eras As New List(Of JapaneseCulture.stEraInfo)
        ' Columns map to newEra as c_key to number, c_skey to first day, c_data to name and c_wk
        ' to letter.
        Dim tbl As DataTable = dbOperate.GetDataTable("SELECT [c_key],[c_skey],[c_data],[c_wk] FROM [和暦マスタ]")
        Try
            For Each row As DataRow In tbl.Rows
                Dim datFirst As Date
                Dim strFirst As String = System.Convert.ToString(row("c_skey")).Trim
                ' Rows whose c_skey is not a yyyyMMdd date are skipped here, so newEra's
                ' ParseExact cannot throw for them.
                If Date.TryParseExact(strFirst, "yyyyMMdd", mFormatGG, System.Globalization.DateTimeStyles.None, datFirst) Then
                    eras.Add(newEra(System.Convert.ToString(row("c_key")).Trim, strFirst,
                                    System.Convert.ToString(row("c_data")).Trim, System.Convert.ToString(row("c_wk")).Trim))
                End If
            Next
        Finally
            ' The table is disposed in Finally, so it is released even if reading a row throws.
            tbl.Dispose()
        End Try
        ' If no row is usable, the previous era list stays in place rather than being emptied.
        If eras.Count > 0 Then setEras(eras)
    End Sub

    ''' <summary>
    ''' 西暦の書式情報
    ''' </summary>
    Public ReadOnly Property FormatGG() As System.Globalization.DateTimeFormatInfo
        Get
            Return mFormatGG
        End Get
    End Property

    ''' <summary>
    ''' 元号ごとの {番号, 初日(yyyyMMdd)}（初日の昇順）
    ''' </summary>
    Public ReadOnly Property FormatDataJPI() As List(Of Integer())
        Get
            Return mFormatDataJPI
        End Get
    End Property

    ''' <summary>
    ''' VB の Format 関数と同じです。（Format が AppGlobal.Format を指す場所で Format(値, 書式) と書けるように）
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Expression As Object, Optional ByVal Style As String = "") As String
        Get
            ' Forwards to the VB Format function with the current culture, for example Item(1234,
            ' "#,##0") gives 1,234.
            Return Strings.Format(Expression, Style)
        End Get
    End Property

    Private Function newEra(ByVal strNumber As String, ByVal strFirst As String, ByVal strJapanese As String, ByVal strAlphabetical As String) As JapaneseCulture.stEraInfo
        Dim era As New JapaneseCulture.stEraInfo
        era.Number = strNumber
        ' Throws FormatException on a bad date; both callers pass only valid yyyyMMdd text.
        era.FirstDate = Date.ParseExact(strFirst, "yyyyMMdd", mFormatGG)
        era.Japanese = strJapanese
        era.Alphabetical = strAlphabetical
        Return era
    End Function

    Private Sub setEras(ByVal eras As List(Of JapaneseCulture.stEraInfo))
        ' Ascending order is required: findEra by date scans from the end and takes the first era
        ' that has already begun.
        eras.Sort(Function(a, b) a.FirstDate.CompareTo(b.FirstDate))
        mEras = eras
        '令和以降の元号は JapaneseCulture で変換する
        mCulture.EraInfo = eras
        mFormatDataJPI = New List(Of Integer())
        For Each era As JapaneseCulture.stEraInfo In eras
            ' Era numbers must be integer text, or Integer.Parse throws here.
            mFormatDataJPI.Add(New Integer() {Integer.Parse(era.Number), Integer.Parse(era.FirstDate.ToString("yyyyMMdd", mFormatGG))})
        Next
    End Sub

    Private Function findEra(ByVal datValue As Date, ByRef era As JapaneseCulture.stEraInfo) As Boolean
        ' Example: 2023-04-09 passes 令和 (2019-05-01) first. A date before the first era's first
        ' day returns False.
        For index As Integer = mEras.Count - 1 To 0 Step -1
            If mEras(index).FirstDate <= datValue.Date Then
                era = mEras(index)
                Return True
            End If
        Next
        Return False
    End Function

    Private Function findEra(ByVal strEra As String, ByRef era As JapaneseCulture.stEraInfo) As Boolean
        For Each wEra As JapaneseCulture.stEraInfo In mEras
            ' 令和, 令, R and r all match 令和; if two eras share a first character, the earlier era
            ' wins.
            If strEra = wEra.Japanese OrElse strEra = Strings.Left(wEra.Japanese, 1) _
            OrElse String.Equals(strEra, wEra.Alphabetical, StringComparison.OrdinalIgnoreCase) Then
                era = wEra
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' 元号の英字ならTrue
    ''' </summary>
    Public Function IsEraNameAlphabetical(ByVal chrValue As Char) As Boolean
        ' Case-insensitive, so 'r' and 'R' both return True with the standard eras.
        Return mEras.Exists(Function(era) String.Equals(era.Alphabetical, chrValue.ToString, StringComparison.OrdinalIgnoreCase))
    End Function
#End Region

#Region "日付変換"
    ''' <summary>
    ''' 文字列（西暦・和暦・yyyyMMdd）を日付に変換します。変換できなければFalse。
    ''' </summary>
    Public Function TryParseDate(ByVal objValue As Object, ByRef datResult As Date) As Boolean
        ' Callers get Date.MinValue whenever the result is False.
        datResult = Nothing
        If objValue Is Nothing OrElse IsDBNull(objValue) Then Return False
        If TypeOf objValue Is Date Then
            datResult = CDate(objValue)
            Return True
        End If

        ' 令和元年5月1日 becomes 令和1年5月1日, so the digit groups of mEraPattern can match it.
        Dim strValue As String = objValue.ToString.Trim.Replace("元年", "1年")
        If strValue.Length = 0 Then Return False

        Dim match As System.Text.RegularExpressions.Match = mEraPattern.Match(strValue)
        If match.Success Then
            Dim era As JapaneseCulture.stEraInfo = Nothing
            ' An unknown era prefix, for example X5.4.9, falls through to the yyyyMMdd and general
            ' parses below.
            If findEra(match.Groups("era").Value, era) Then
                Dim datTime As Date = Nothing
                ' A time tail that does not parse fails the whole value instead of falling
                ' through. NoCurrentDateDefault leaves the date part at its minimum, so only
                ' TimeOfDay is used.
                If match.Groups("t").Success AndAlso Not Date.TryParse(match.Groups("t").Value.Trim, mFormatGG, System.Globalization.DateTimeStyles.NoCurrentDateDefault, datTime) Then
                    Return False
                End If
                Try
                    ' The year is the era's first year plus y minus 1: R5.4.9 gives 2019+5-1 =
                    ' 2023, so 2023-04-09. The year is not checked against the next era, so
                    ' H31.5.1 gives 2019-05-01.
                    datResult = New Date(era.FirstDate.Year + CInt(match.Groups("y").Value) - 1, CInt(match.Groups("m").Value), CInt(match.Groups("d").Value)).Add(datTime.TimeOfDay)
                    Return True
                Catch ex As ArgumentOutOfRangeException
                    ' Impossible days such as R5.2.30 end here as False.
                    Return False
                End Try
            End If
        End If

        ' Example: 20230409 becomes 2023-04-09.
        If strValue.Length = 8 AndAlso Date.TryParseExact(strValue, "yyyyMMdd", mFormatGG, System.Globalization.DateTimeStyles.None, datResult) Then
            Return True
        End If
        ' CStr of a Date is written in the current culture, so that is tried last.
        Return Date.TryParse(strValue, mFormatGG, System.Globalization.DateTimeStyles.AllowWhiteSpaces, datResult) _
            OrElse Date.TryParse(strValue, datResult)
    End Function

    Public Function ParseDate(ByVal objValue As Object) As Date
        Dim datResult As Date
        If Not TryParseDate(objValue, datResult) Then
            ' The message includes the rejected value; Nothing shows as empty.
            Throw New FormatException("日付に変換できません。(" & System.Convert.ToString(objValue) & ")")
        End If
        Return datResult
    End Function

    ''' <summary>
    ''' 日付の入力らしい文字列（元号+年月日、yyyyMMdd、yyyy/M/d）ならTrue（日付として正しいかは見ない）
    ''' </summary>
    Public Function IsMatchDate(ByVal strValue As String) As Boolean
        If strValue Is Nothing Then Return False
        strValue = strValue.Trim.Replace("元年", "1年")
        Dim match As System.Text.RegularExpressions.Match = mEraPattern.Match(strValue)
        Dim era As JapaneseCulture.stEraInfo = Nothing
        Return (match.Success AndAlso findEra(match.Groups("era").Value, era)) OrElse mDatePattern.IsMatch(strValue)
    End Function

    ''' <summary>
    ''' 西暦の文字列に変換します。
    ''' </summary>
    Public Function ToGG(ByVal datValue As Date, Optional ByVal strFormat As String = FORMAT_GG) As String
        ' Uses Gregorian ja-JP rules, so yyyy/MM/dd gives 2023/04/09.
        Return datValue.ToString(strFormat, mFormatGG)
    End Function

    ''' <summary>
    ''' 日付・日付文字列・yyyyMMdd の数値を西暦の文字列に変換します。変換できなければ空文字。
    ''' </summary>
    Public Function ToGG(ByVal objValue As Object, Optional ByVal strFormat As String = FORMAT_GG) As String
        Dim datValue As Date
        ' The integer 20230409 becomes 2023/04/09 before parsing; integers that are not 8 digits
        ' go to TryParseDate as they are.
        If TypeOf objValue Is Integer OrElse TypeOf objValue Is Long Then
            objValue = IntDateSprit(objValue.ToString)
        End If
        If TryParseDate(objValue, datValue) Then
            Return ToGG(datValue, strFormat)
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' 和暦の文字列に変換します。g は元号（enmKind の表記）、y は元号の年。
    ''' JapaneseCalendar の範囲外（明治より前）は西暦で返します。日付なし（Date.MinValue）は空文字。
    ''' </summary>
    Public Function ToJP(ByVal datValue As Date, Optional ByVal strFormat As String = FORMAT_JP, Optional ByVal enmKind As EraNameTextKind = EraNameTextKind.NORMAL) As String
        ' Nothing is Date.MinValue in VB, the "no date" value.
        If datValue = Nothing Then Return String.Empty
        Try
            Return toJPText(datValue, strFormat, enmKind)
        Catch ex As ArgumentOutOfRangeException
            ' The fallback formats with the same pattern on the Gregorian format info.
            Return datValue.ToString(strFormat, mFormatGG)
        End Try
    End Function

    ''' <summary>
    ''' 日付・日付文字列を和暦の文字列に変換します。DBNull は空文字、変換できない文字列はそのまま返します。
    ''' </summary>
    Public Function ToJP(ByVal objValue As Object, Optional ByVal strFormat As String = FORMAT_JP, Optional ByVal enmKind As EraNameTextKind = EraNameTextKind.NORMAL) As String
        ' Nothing and DBNull give an empty string, not the object's text.
        If objValue Is Nothing OrElse IsDBNull(objValue) Then Return String.Empty
        Dim datValue As Date
        If TryParseDate(objValue, datValue) Then
            Try
                Return toJPText(datValue, strFormat, enmKind)
            Catch ex As ArgumentOutOfRangeException
            End Try
        End If
        ' Non-date text such as 未定 is returned unchanged, as is a date that cannot be shown in
        ' Japanese era form.
        Return objValue.ToString
    End Function

    Private Function toJPText(ByVal datValue As Date, ByVal strFormat As String, ByVal enmKind As EraNameTextKind) As String
        Dim strResult As String = mCulture.ToJpEra2019(datValue, strFormat)
        Dim era As JapaneseCulture.stEraInfo = Nothing
        ' NORMAL keeps the full era name; a date before every era also returns the text unchanged.
        If enmKind = EraNameTextKind.NORMAL OrElse Not findEra(datValue, era) Then Return strResult

        ' The full Japanese name is searched for in the text; if the format produced no era name,
        ' the text is returned unchanged.
        Dim index As Integer = strResult.IndexOf(era.Japanese)
        If index < 0 Then Return strResult
        Dim strEra As String
        Select Case enmKind
            Case EraNameTextKind.UPPER
                strEra = era.Alphabetical.ToUpper
            Case EraNameTextKind.NUMBER
                strEra = era.Number
            Case Else
                strEra = Strings.Left(era.Japanese, 1)
        End Select
        ' Swaps the name for the chosen form: for 2023-04-09 with gyyMMdd, UPPER gives R050409,
        ' NUMBER gives 5050409, and any other kind gives 令050409.
        Return strResult.Remove(index, era.Japanese.Length).Insert(index, strEra)
    End Function

    ''' <summary>
    ''' yyyyMMdd の数値を yyyy/MM/dd にします。8桁でなければそのまま返します。
    ''' </summary>
    Public Function IntDateSprit(ByVal intValue As Integer) As String
        Return IntDateSprit(intValue.ToString)
    End Function

    Public Function IntDateSprit(ByVal strValue As String) As String
        If strValue Is Nothing OrElse strValue.Length <> 8 Then Return strValue
        ' Only the length is checked, so 20231340 becomes 2023/13/40; the separator comes from the
        ' Gregorian format info.
        Return strValue.Substring(0, 4) & mFormatGG.DateSeparator & strValue.Substring(4, 2) & mFormatGG.DateSeparator & strValue.Substring(6, 2)
    End Function

    ''' <summary>
    ''' strFrom の書式の文字列を strTo の書式にします。変換できなければそのまま返します。
    ''' </summary>
    Public Function Convert(ByVal strValue As String, ByVal strFrom As String, ByVal strTo As String) As String
        Dim datValue As Date
        ' Example: Convert("20230409", "yyyyMMdd", "yyyy/MM/dd") gives 2023/04/09; a mismatch
        ' returns the input unchanged.
        If Date.TryParseExact(strValue, strFrom, mFormatGG, System.Globalization.DateTimeStyles.None, datValue) Then
            Return datValue.ToString(strTo, mFormatGG)
        End If
        Return strValue
    End Function

    ''' <summary>
    ''' 日付入力欄に入るとき：日付なら入力しやすい形（例 R050409）にします。
    ''' </summary>
    Public Function ActionDateControlGotFocus(ByVal strValue As String) As String
        Dim datValue As Date
        If TryParseDate(strValue, datValue) Then
            ' 令和05年04月09日 becomes R050409. Text that is not a date is left as typed.
            Return ToJP(datValue, FORMAT_JP_INPUT, EraNameTextKind.UPPER)
        End If
        Return strValue
    End Function

    ''' <summary>
    ''' 日付入力欄を離れるとき：日付なら和暦の表示形（例 令和05年04月09日）にします。
    ''' </summary>
    Public Function ActionDateControlLostFocus(ByVal strValue As String) As String
        Dim datValue As Date
        If TryParseDate(strValue, datValue) Then
            ' R050409 is parsed by mEraPattern as R, 05, 04, 09 and shown as 令和05年04月09日.
            Return ToJP(datValue)
        End If
        Return strValue
    End Function
#End Region

#Region "数値変換"
    Public Function TryParseInteger(ByVal strValue As String, ByRef intResult As Integer) As Boolean
        ' Invariant rules allow a sign and surrounding spaces but no group separators, so 1,000
        ' fails.
        Return Integer.TryParse(strValue, System.Globalization.NumberStyles.Integer, System.Globalization.NumberFormatInfo.InvariantInfo, intResult)
    End Function

    Public Function TryParseLong(ByVal strValue As String, ByRef lngResult As Long) As Boolean
        Return Long.TryParse(strValue, System.Globalization.NumberStyles.Integer, System.Globalization.NumberFormatInfo.InvariantInfo, lngResult)
    End Function

    Public Function ParseInteger(ByVal objValue As Object) As Integer
        Dim intResult As Integer
        ' Nothing converts to an empty string and therefore throws FormatException.
        If Not TryParseInteger(System.Convert.ToString(objValue), intResult) Then
            Throw New FormatException("数値に変換できません。(" & System.Convert.ToString(objValue) & ")")
        End If
        Return intResult
    End Function

    Public Function ToStringNumber(ByVal lngValue As Long, ByVal strFormat As String) As String
        ' No format provider is passed, so the current culture's number symbols apply.
        Return lngValue.ToString(strFormat)
    End Function
#End Region

End Class
