' Converts between Gregorian dates and Japanese era notation for the eras held in EraInfo, using
' the supplied DateTimeFormatInfo for all other formatting. Formatting first calls IsEra2019Date,
' which picks the matching era and copies it into the Era2019 fields, then toJpEra2019Sub, which
' swaps era and year markers for that era's name and year; the lookup must come first. Parsing
' goes the other way: dateNewEraToAd tries each era until dateJPtoAD turns an era-prefixed string
' into a Gregorian year plus the remaining text. Option Compare Text makes the string = and Like
' tests here case-insensitive.
Option Compare Text

Imports System.Globalization
Imports System.Text.RegularExpressions

Public Class JapaneseCulture

    ''' <summary>
    ''' One era entry. FirstDate is compared by year, month and day only, and Number must parse as
    ''' an integer because the EraInfo setter sorts by it.
    ''' </summary>
    Public Structure stEraInfo
        '----------
        '元号情報
        '----------
        '例　平成 22/4/1（22/4/1～）
        Public Number As String          '番号　例：1・2
        Public Japanese As String        '日本語書式　例：平成
        Public FirstDate As DateTime     '初日　例：2010/4/1
        Public Alphabetical As String    '英語書式　例：H
    End Structure


    '----------
    '元号リスト
    '----------
    Private _eraInfo As New List(Of stEraInfo)
    Public Property EraInfo() As List(Of stEraInfo)
        Get
            Return _eraInfo
        End Get
        Set(ByVal listEra As List(Of stEraInfo))
            '----------
            '降順に順序を変更
            '----------
            'Sort関数を使用しないのは、
            '新しい元号・元号リストを見た人に障害となると予測されるため。
            Dim sDicEra As New SortedDictionary(Of Integer, stEraInfo)
            For Each wEraInfo As stEraInfo In listEra
                ' Entries whose Number is below 5 are dropped. Keys are the negated numbers, so
                ' the SortedDictionary yields the entries from highest number to lowest; for
                ' example, 5 and 6 come out as 6 then 5. A non-numeric Number, or two entries with
                ' the same Number, makes this setter throw.
                If Integer.Parse(wEraInfo.Number) >= 5 Then
                    sDicEra.Add(Integer.Parse(wEraInfo.Number) * -1, wEraInfo)
                End If
            Next
            _eraInfo = New List(Of stEraInfo)
            For Each pair As KeyValuePair(Of Integer, stEraInfo) In sDicEra
                _eraInfo.Add(pair.Value)
            Next
        End Set
    End Property

    '--------------------------------------------------------------
    '和暦変換用変数（平成23年1月1日）
    '--------------------------------------------------------------
    Private Era2019Japanese As String = "" '元号日本語表現  "" = 不定
    ''' <summary>
    ''' State shared by IsEra2019Date and toJpEra2019Sub: it holds the era last matched, and stays
    ''' empty (zero for the date parts) until a match happens.
    ''' </summary>
    Private Era2019Alphabetical As String = "" '元号英語表現
    Private Era2019Number As String = ""  '元号番号
    Private Era2019FirstYear As Integer '初年
    Private Era2019FirstMonth As Integer '初月
    Private Era2019FirstDay As Integer '初日

    '.NET和暦変換用
    Private myFormatJP As DateTimeFormatInfo

    '----------
    '定数
    '----------
    Private Const markEraJP As String = "元号漢字"
    Private Const markYearJP2 As String = "和暦年２"
    Private Const markYearJP1 As String = "和暦年１"

    Public Sub New(ByVal formatInfo As DateTimeFormatInfo)
        myFormatJP = formatInfo
    End Sub


    '---------------------------------------------------------------------------
    '・　日付変換関数
    '　　日付文字列から日付に変換する
    '---------------------------------------------------------------------------
    Public Function ParseEra2019(ByVal strDate As String) As DateTime
        Dim datTemp As String = dateNewEraToAd(strDate)
        ' Comparing Length with Nothing is a comparison with zero. An empty conversion result
        ' returns DateTime.MinValue; any other string goes to DateTime.Parse, which throws if it
        ' cannot read it.
        If datTemp.Length <> Nothing Then
            Return DateTime.Parse(datTemp)
        Else
            Return DateTime.MinValue
        End If

    End Function

    '---------------------------------------------------------------------------
    '・　日付変換関数
    '　　日付文字列から日付に変換する
    '　　戻り値にて変換の成否を返す
    '---------------------------------------------------------------------------
    Public Function TryParseEra2019(ByVal strDate As String, ByRef datDate As DateTime) As Boolean
        Dim bRet As Boolean = False
        Dim datTemp As String = dateNewEraToAd(strDate)
        ' When no era produced text, False is returned and datDate is left as the caller passed
        ' it.
        If datTemp.Length <> Nothing Then
            bRet = DateTime.TryParse(datTemp, datDate)
        End If
        Return bRet

    End Function


    '---------------------------------------------------------------------------
    '・　日付変換関数
    '　　日付を和暦に変換する
    '　　和暦に変換される日付は列挙された元号情報のみ
    '---------------------------------------------------------------------------
    Public Function ToJpEra2019(ByVal wDate As DateTime, ByVal strFormat As String) As String
        Dim strRet As String = Nothing
        ' IsEra2019Date both tests the date and loads the matching era into the fields that
        ' toJpEra2019Sub reads. Dates before every listed era fall back to plain formatting with
        ' the original format.
        If IsEra2019Date(wDate) Then
            '和暦に変換
            strRet = toJpEra2019Sub(wDate, strFormat)
        Else
            '西暦に変換
            strRet = wDate.ToString(strFormat, Me.myFormatJP)
        End If
        Return strRet
    End Function

    Public Function IsEra2019Date(ByVal wDate As DateTime) As Boolean
        '2019プロジェクトの新しい元号による和暦に該当すればTrue
        '「元号漢字」と「和暦年１」「和暦年２」のフォーマットを使用できる日付ならok

        Dim bRet As Boolean = False

        '初日に合致するか
        For index As Integer = 0 To Me.EraInfo.Count - 1
            Dim stFirstDate As stEraInfo = EraInfo(index)
            Dim dtFirstDate As DateTime = stFirstDate.FirstDate
            ' The first era in list order whose start date is on or before wDate is taken (highest
            ' Number first when the list was set through EraInfo). Example: an era starting
            ' 2019/5/1 matches 2019/5/1 but not 2019/4/30.
            If (wDate.Year > dtFirstDate.Year) OrElse _
            (wDate.Year = dtFirstDate.Year AndAlso wDate.Month > dtFirstDate.Month) OrElse _
            (wDate.Year = dtFirstDate.Year AndAlso wDate.Month = dtFirstDate.Month AndAlso wDate.Day >= dtFirstDate.Day) Then
                bRet = True
                eraInfoValues = EraInfo(index)
                Exit For
            End If
        Next

        Return bRet

    End Function

    Public Function IsEra2019Date(ByVal pDate As DateTime, ByRef pEraInfo As stEraInfo) As Boolean
        If IsEra2019Date(pDate) Then
            ' eraInfoValues rebuilds the era from the fields the match just set; read before any
            ' match, it would build a DateTime from year 0 and throw.
            pEraInfo = eraInfoValues
            Return True
        End If
        Return False
    End Function

    '----------------------------------------------
    '      　使用中の元号情報をセット・取得する
    '----------------------------------------------
    Private Property eraInfoValues() As stEraInfo
        Get
            Dim wEraInfo As New stEraInfo
            wEraInfo.Japanese = Era2019Japanese
            wEraInfo.Alphabetical = Era2019Alphabetical
            wEraInfo.Number = Era2019Number
            wEraInfo.FirstDate = New DateTime(Era2019FirstYear, Era2019FirstMonth, Era2019FirstDay)
            Return wEraInfo
        End Get
        Set(ByVal value As stEraInfo)
            Era2019Japanese = value.Japanese
            Era2019Alphabetical = value.Alphabetical
            Era2019Number = value.Number
            Era2019FirstYear = value.FirstDate.Year
            Era2019FirstMonth = value.FirstDate.Month
            Era2019FirstDay = value.FirstDate.Day
        End Set
    End Property


    Public Function ReplaceEra2019NameJpToAlpha(ByVal strWareki As String) As String
        '和暦を新元号のアルファベット表記に置換する
        For i As Integer = 0 To Me.EraInfo.Count - 1
            ' Only the first era name found, in list order, is replaced, though every occurrence
            ' of that name in the string is replaced.
            If Not (strWareki.IndexOf(Me.EraInfo(i).Japanese) < 0) Then
                strWareki = strWareki.Replace(Me.EraInfo(i).Japanese, Me.EraInfo(i).Alphabetical)
                Exit For
            End If
        Next
        Return strWareki
    End Function

    '-----------------------------------------------------
    '平成プロジェクト用 和暦に変換
    '-----------------------------------------------------
    Private Function toJpEra2019Sub(ByVal pDate As DateTime, ByVal pFormat As String) As String
        Dim strRet As String = String.Empty
        Dim dateFormat As String = String.Empty
        ' Example: "ggyy/MM/dd" becomes era marker plus two-digit year marker, is formatted
        ' through myFormatJP, and the markers are then replaced by Era2019Japanese and the era
        ' year padded to two digits. For 2020 in an era whose first year is 2019, the year prints
        ' as 02.
        Dim yearFormat As String = String.Empty

        '書式mark化
        dateFormat = formatJpToMark(pFormat)

        '和暦化　平成（開始日以降＆終了日以前）
        If dateFormat <> String.Empty Then
            '初期　西暦
            strRet = pDate.ToString(dateFormat, Me.myFormatJP)
            '元号
            strRet = Replace(strRet, markEraJP, Era2019Japanese)
            '和暦の数　西暦対応
            yearFormat = yearADtoJP(Year(pDate), Era2019FirstYear)
            '-----------------------------
            '※　H22/4/1 元号文字がないが使用
            '-----------------------------
            '和暦の数　西暦対応　文字長が２文字
            strRet = Replace(strRet, markYearJP2, yearFormat.PadLeft(2, "0"c))
            '和暦の数　西暦対応
            strRet = Replace(strRet, markYearJP1, yearFormat)
        Else
            '和暦化できない場合は西暦返し
            strRet = pDate.ToString(pFormat, Me.myFormatJP)
        End If
        Return strRet
    End Function

    Private Function yearADtoJP(ByVal pYearAD As Integer, _
                                ByVal pFirstYear As Integer) As String
        '西暦数字→和暦数字に変換
        Dim strRet As String = String.Empty
        ' The era year counts from 1 in the era's first Gregorian year: 2020 - 2019 + 1 = 2.
        strRet = CStr(pYearAD - pFirstYear + 1)

        Return strRet
    End Function

    '-----------------------------------------------------
    '日付フォーマットの元号・年の書式をmark化
    '-----------------------------------------------------
    Private Function formatJpToMark(ByVal pFormat As String) As String
        Dim strRet As String = String.Empty
        Dim bolEra As Boolean = (pFormat.IndexOf("\g") >= 0)
        Dim bolYear As Boolean = (pFormat.IndexOf("\y") >= 0)
        ' Escaped \g and \y are parked under full-width placeholders, which the ASCII g and y
        ' searches below do not match. They are restored afterwards so DateTime formatting prints
        ' them literally.
        Const tempEra As String = "エスケープｇ"
        Const tempYear As String = "エスケープｙ"

        ' A format shorter than two characters, or one with no unescaped g or y, returns empty,
        ' which tells toJpEra2019Sub to format in Gregorian.
        If pFormat.Length >= 2 Then
            If bolEra Then
                pFormat = pFormat.Replace("\g", tempEra)
            End If
            If bolYear Then
                pFormat = pFormat.Replace("\y", tempYear)
            End If
            ' Each run of g becomes the era marker, each run of two or more y becomes the
            ' two-digit year marker, and each remaining single y becomes the one-digit marker.
            If pFormat.IndexOf("g"c) >= 0 OrElse pFormat.IndexOf("y"c) >= 0 Then
                '元号、年月日有り
                strRet = System.Text.RegularExpressions.Regex.Replace(pFormat, "g+", JapaneseCulture.markEraJP)
                strRet = System.Text.RegularExpressions.Regex.Replace(strRet, "y{2,}", JapaneseCulture.markYearJP2)
                strRet = strRet.Replace("y", JapaneseCulture.markYearJP1)

                If bolEra Then
                    strRet = strRet.Replace(tempEra, "\g")
                End If
                If bolYear Then
                    strRet = strRet.Replace(tempYear, "\y")
                End If
            End If
        End If
        Return strRet
    End Function

    '----------------------------------------
    '和暦日付文字列→西暦日付文字列
    '----------------------------------------
    Private Function dateNewEraToAd(ByVal pDateStr As String) As String
        Dim bolRet As Boolean = False
        Dim datRet As String = String.Empty

        ' Stops at the first era for which dateJPtoAD returns any text. The single space returned
        ' for an unreadable year also stops the search, and it trims to empty.
        For index As Integer = 0 To EraInfo.Count - 1
            datRet = dateJPtoAD(pDateStr, EraInfo(index))
            If datRet.Length <> Nothing Then Exit For
        Next

        Return datRet.Trim


    End Function

    Private Function dateJPtoAD(ByVal pDateStr As String, _
                                ByVal pEraInfo As stEraInfo) As String

        Dim datRet As String = String.Empty
        Dim strEraJpFirst As String = String.Empty

        Dim strTemp As String
        Dim intStart As Integer
        Dim strEra As String = String.Empty
        Dim strYear As String = String.Empty
        Dim strMonth As String = String.Empty

        intStart = 0
        '日付文字列の初めの空白・全角空白は消しておく
        pDateStr = pDateStr.Trim

        ' 今後最終の文字以外の場所だった場合、Client側でコードの修正が必要になる。
        strEraJpFirst = Left(pEraInfo.Japanese, 1) + pEraInfo.Alphabetical.ToUpper + pEraInfo.Alphabetical.ToLower
        ' The character class holds the era name's first character and both cases of its
        ' alphabetical form. The first matching character splits any prefix off into strEra.
        ' Digits start after the full name when the next two characters equal it, otherwise right
        ' after the matched character.
        For intLoop As Integer = 0 To Len(pDateStr) - 1
            If pDateStr.Chars(intLoop) Like "[" & strEraJpFirst & "]" Then
                If intLoop >= 1 Then
                    strEra = pDateStr.Substring(0, intLoop)
                End If
                If intLoop < (pDateStr.Length - 1) AndAlso pDateStr.Substring(intLoop, 2) = pEraInfo.Japanese Then
                    intStart = intLoop + 2
                    Exit For
                Else
                    intStart = intLoop + 1
                    Exit For
                End If
            End If
        Next intLoop

        ' Example: an era with alphabetical form X and first year 2019, given "X2.5.1", yields
        ' prefix "", digits "2", remainder ".5.1" and the result " 2020 .5.1". Half- and
        ' full-width spaces before the first digit are skipped.
        If intStart >= 1 Then
            Dim strYearJP As String = String.Empty

            '年月日（日本語）の抽出
            For i As Integer = intStart To Len(pDateStr) - 1
                strTemp = pDateStr.Substring(i, 1)
                If strTemp Like "[0-9]" Then
                    strYearJP += strTemp
                ElseIf strYearJP.Length = 0 AndAlso (strTemp = " " Or strTemp = "　") Then
                    '何もしない。
                    ' 上記にて、年月日は排除されている。"空白など不要な文字"として、読み飛ばすことも可能。
                    ' 文字列の長さがゼロなら、初めてその文字が出現する場合なので、問題なし。
                Else
                    strMonth = pDateStr.Substring(i)
                    Exit For
                End If
            Next
            '年月日（西暦＆数字）の抽出
            ' 入力された数字をそのまま利用
            strYear = YearJPtoAD(strYearJP, pEraInfo.FirstDate.Year)

            If strYear.Length <> Nothing Then
                datRet = strEra & " " & strYear & " " & strMonth
            Else
                datRet = " "
            End If
        End If

        Return datRet

    End Function

    Private Function YearJPtoAD(ByVal pYearJP As String, ByVal pFirstYear As Integer) As String
        Dim strYearParseAD As String = ""

        ' Non-numeric or empty digit text gives an empty string, which dateJPtoAD turns into a
        ' single space.
        If IsNumeric(pYearJP) Then
            strYearParseAD = CStr(pFirstYear + CInt(pYearJP) - 1)
        End If

        Return strYearParseAD

    End Function


End Class
