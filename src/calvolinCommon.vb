' Collects helpers for master lookups, Excel file paths and save dialogs, and month arithmetic on
' dates held as yyyyMMdd integers. GET_SEN_COM looks up a single row and returns its fields
' through ByRef parameters. For dates, GetEraceDate moves a date back four months through the
' DateTime overload of CalcAfterMonth and converts the result with DateToInteger. The integer
' overload parses its input into a date, delegates to the DateTime overload and converts back.
' Integer.MinValue and Integer.MaxValue stand for Nothing and Date.MaxValue across these
' conversions.
Option Compare Text

Module calvolinCommon

    ''' --------------------------------------------------
    ''' <summary>
    '''     議員名・政党名を取得する</summary>
    ''' --------------------------------------------------
    Public Function GET_SEN_COM(ByVal CD1 As String, ByRef CD2 As String, ByRef CD3 As String, ByRef MS1 As String, ByRef MS2 As String, ByRef MS3 As String) As Boolean

        Dim sSQL As String
        Dim dtData As DataTable = Nothing

        ' 投票区かどうか
        If CD1 = "02" Then
            ' 投票区情報から取得
            sSQL = "SELECT * FROM 投票区情報"
            ' When CD1 is "02", 投票区情報 is read by 投票区コード. Single quotes are doubled so the value
            ' stays inside the SQL literal.
            sSQL += " WHERE 投票区コード = '" + Replace(CD2, "'", "''") + "'"

        Else
            sSQL = "SELECT * FROM tormedex"
            sSQL += " WHERE c_id = '" + Replace(CD1, "'", "''") + "'"
            ' A blank CD2 or CD3 drops that condition, so the query can match several rows; only
            ' the first row is used below.
            If CD2 <> "" Then
                sSQL += " AND c_key = '" + Replace(CD2, "'", "''") + "'"
            End If
            If CD3 <> "" Then
                sSQL += " AND c_skey = '" + Replace(CD3, "'", "''") + "'"
            End If

        End If

        sSQL += ";"

        dtData = AppGlobal.DB.GetDataTable(sSQL)

        ' 該当レコードなし
        If dtData.Rows.Count < 1 Then
            ' When nothing matches, only MS1 is cleared. MS2, MS3, CD2 and CD3 keep the values the
            ' caller passed in.
            MS1 = ""
            GET_SEN_COM = False
        Else
            ' 投票区
            If CD1 = "02" Then
                MS1 = DispString(dtData.Rows(0).Item("投票区名"), 1, 0)
                MS2 = DispString(dtData.Rows(0).Item("開設時間帯"), 1, 0)

                ' A blank CD2 is filled back from the row, so the caller gets the code it did not
                ' specify.
                If Trim(CD2) = "" Then
                    CD2 = DispString(dtData.Rows(0).Item("投票区コード"), 1, 0)
                End If

                ' MS3 receives CD2 only when 指定投票区 is "1"; otherwise it is emptied.
                If DispString(dtData.Rows(0).Item("指定投票区"), 1, 0) = "1" Then
                    MS3 = CD2
                Else
                    MS3 = ""
                End If

                ' 選挙区選択
            Else
                ' For any other CD1, the row's c_data, c_ad and c_ad1 go to MS1, MS2 and MS3 in
                ' that order.
                MS1 = DispString(dtData.Rows(0).Item("c_data"), 1, 0)
                MS2 = DispString(dtData.Rows(0).Item("c_ad"), 1, 0)
                MS3 = DispString(dtData.Rows(0).Item("c_ad1"), 1, 0)

                If Trim(CD2) = "" Then
                    CD2 = DispString(dtData.Rows(0).Item("c_key"), 1, 0)
                End If

                If Trim(CD3) = "" Then
                    CD3 = DispString(dtData.Rows(0).Item("c_skey"), 1, 0)
                End If

            End If

            GET_SEN_COM = True
        End If

        dtData.Dispose()

    End Function

    Public Function GetTempXLSName(ByVal rep_name As String, Optional ByVal ext As String = ".xlsx") As String

        Dim tmp_path As String
        ' The file goes in a Work folder next to the executable, and the folder is created if it
        ' is missing.
        tmp_path = IO.Path.Combine(My.Application.Info.DirectoryPath, "Work")
        If Not IO.Directory.Exists(tmp_path) Then
            Try
                ' Errors while creating the folder are swallowed, and the path is returned anyway.
                IO.Directory.CreateDirectory(tmp_path)
            Catch ex As Exception

            End Try
        End If

        ' The name is made per user. Example: rep_name "R1", user ID "U1" and the default
        ' extension give Work\R1_U1.xlsx.
        GetTempXLSName = IO.Path.Combine(tmp_path, rep_name & "_" & AppGlobal.User.UserID & ext)

    End Function

    Public Function GetTemplateXlsxName(ByVal rep_name As String) As String
        Dim XlsDirectory As String = GetXlsDirectoryPath()
        ' The template is the report name plus .xlsx, inside the xlsx folder beside the
        ' executable.
        GetTemplateXlsxName = IO.Path.Combine(XlsDirectory, rep_name & ".xlsx")
    End Function

    Public Function GetXlsDirectoryPath() As String
        GetXlsDirectoryPath = IO.Path.Combine(My.Application.Info.DirectoryPath, "xlsx")
    End Function


    Public Function ShowSaveExcel(ByVal this As Windows.Forms.Form, ByVal SaveDlg As SaveFileDialog, ByVal rep_name As String, Optional ByVal title As String = "ファイル出力先の選択") As Windows.Forms.DialogResult
        SaveDlg.Title = title

        Dim ext As String = "xlsx"
        ' A DefaultExt already set on the dialog replaces xlsx in both the filter and the
        ' suggested name. Example: "xlsm" gives a first filter of *.xlsm and a name of
        ' rep_name.xlsm.
        If Not String.IsNullOrEmpty(SaveDlg.DefaultExt) Then
            ext = SaveDlg.DefaultExt
        End If


        SaveDlg.Filter = "Excelファイル(*." & ext & ")|*." & ext & "|すべてのファイル(*.*)|*.*"
        ' FilterIndex is 1-based, so 1 selects the extension-specific filter rather than all
        ' files.
        SaveDlg.FilterIndex = 1
        SaveDlg.FileName = rep_name & "." & ext
        Return SaveDlg.ShowDialog(this)

    End Function

    ''' <summary>
    ''' 消去日付を、消去基準月数より計算する
    ''' </summary>
    ''' <param name="datDate">基準日付値</param>
    ''' <returns>月数計算後の日付値</returns>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    '''     <revision date="2009/03/28">
    '''     </revision>
    ''' </history>
    Friend Function GetEraceDate(ByVal datDate As Date) As Integer
        ' A Date argument resolves to the DateTime overload. The -4 moves the date four months
        ' back and keeps month-end dates at month end.
        Dim datTa As Date = CalcAfterMonth(datDate, -4)
        ' Date.MinValue equals Nothing, so the minimum date skips the extra day and later becomes
        ' Integer.MinValue.
        If AppGlobal.System.ForMnthErsn = True AndAlso datTa <> Nothing Then
            ' With ForMnthErsn set, the result moves back one more day.
            datTa = datTa.AddDays(-1)
        End If
        Return DateToInteger(datTa)
    End Function

    ''' --------------------------------------------------
    ''' <summary>
    '''     月数計算後の日付を返す </summary>
    ''' <param name="intBaseDate">  [in]基準年月日</param>
    ''' <param name="intMonth">     [in]月</param>
    ''' <returns>
    '''     intBaseDate = int.minvalue | intBaseDate = int.maxvalue の場合、
    '''     引数.intBaseDate を返す</returns>
    ''' <remarks>
    '''     </remarks>
    ''' <history>
    ''' <revision date="2014/07/28">
    '''     西暦8桁に対応(和暦に戻す機能を組み込みました)
    ''' </revision>
    ''' <revision date="2013/03/19">
    '''     基準日が月の終わりで、計算後の月の日付が基準日の日付より小さい場合、<br/>
    '''     計算後の月の末日を計算結果とする処理を削除。<br/>
    ''' </revision>
    ''' <revision date="2012/11/09">
    '''     引数.intBaseDate が int.MinValue または int.MaxValue の場合に、
    '''     引数.intBaseDate を返す処理を追加</revision>
    ''' <revision date="2010/06/29">
    '''     基準日が月の終わりで、計算後の月の日付が基準日の日付より小さい場合、
    '''     計算後の月の末日を計算結果とする処理を追加</revision>
    ''' <revision date="2009/03/28">
    '''     作成</revision>
    '''     </history>
    ''' --------------------------------------------------
    Friend Function CalcAfterMonth(ByRef intBaseDate As Integer, ByRef intMonth As Integer) As Integer

        ' These values are passed through unchanged, so a missing or open-ended date stays
        ' recognisable to callers.
        If intBaseDate = Integer.MinValue _
        Or intBaseDate = Integer.MaxValue Then
            ' 基準日がint.Minvalueもしくはint.Maxvalueの場合、そのまま返す
            Return intBaseDate
        End If

        Dim intYear As Integer
        Dim intMonth2 As Integer
        Dim intDay As Integer

        ' Splits yyyyMMdd with integer division. Example: 20241115 gives year 2024, month 11 and
        ' day 15.
        intYear = intBaseDate \ 10000
        intMonth2 = (intBaseDate \ 100) Mod 100
        intDay = intBaseDate Mod 100

        Dim datBaseDate As DateTime = DateTime.MinValue
        ' The parts are joined with the format's date separator so that TryParseDate can check
        ' they form a real date.
        Dim sBaseDate As String = intYear.ToString() & AppGlobal.Format.FormatGG.DateSeparator _
         & intMonth2.ToString() & AppGlobal.Format.FormatGG.DateSeparator & intDay.ToString()
        If AppGlobal.Format.TryParseDate(sBaseDate, datBaseDate) Then
            ' A valid date goes through the DateTime overload, which handles month lengths and
            ' month ends.
            datBaseDate = CalcAfterMonth(datBaseDate, intMonth)
            Return DateToInteger(datBaseDate)
        End If

        ' When the parts are not a valid date, plain arithmetic is used and the day is kept.
        ' Example: month 11 plus 2 gives 13, so the year rises by 1 and the month becomes 1.
        intMonth2 += intMonth
        intYear += intMonth2 \ 12
        intMonth2 = intMonth2 Mod 12

        Return ((intYear) * 10000) + (intMonth2 * 100) + intDay

    End Function
    Friend Function CalcAfterMonth(ByRef baseDate As DateTime, ByRef intMonth As Integer) As DateTime
        ' Date.MaxValue must return here because AddDays(1) below would go past the last date
        ' DateTime can represent.
        If baseDate = Date.MinValue _
        Or baseDate = Date.MaxValue Then
            Return baseDate
        End If
        ' A date before its month's end moves by AddMonths alone, which gives the shorter month's
        ' last day when the day is missing there. Example: 30 January plus 1 month gives 28
        ' February, and 15 March plus 2 gives 15 May.
        If baseDate.AddDays(1).Day <> 1 Then Return baseDate.AddMonths(intMonth)
        ' baseDateが末を示している場合は、
        ' 月末日の翌日に基準日を移し、
        ' 戻り値計算後 前日に移す
        Dim baseDate2 As DateTime = baseDate
        ' Shifting to the next day first keeps month-end dates at month end. Example: 30 April
        ' plus 1 month becomes 1 May, then 1 June, then 31 May, where AddMonths alone gives 30
        ' May.
        baseDate2 = baseDate2.AddDays(1)
        baseDate2 = baseDate2.AddMonths(intMonth)
        baseDate2 = baseDate2.AddDays(-1)
        Return baseDate2
    End Function
    ''' <summary>
    ''' 日付を整数値へ変換する
    ''' </summary>
    ''' <param name="datDate">変換対象</param>
    ''' <returns>変換した整数値</returns>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    '''     <revision date="2009/03/28">
    '''         作成
    '''     </revision>
    ''' </history>
    Private Function DateToInteger(ByRef datDate As Date) As Integer
        ' Nothing for a Date is Date.MinValue, so the minimum date maps to the Integer.MinValue
        ' value that CalcAfterMonth passes through.
        If datDate = Nothing Then
            Return Integer.MinValue
        End If
        If datDate = Date.MaxValue Then
            Return Integer.MaxValue
        End If

        Dim numDate As Integer = Integer.MinValue

        ' The date is formatted through AppGlobal.Format.ToGG as yyyyMMdd and then parsed as an
        ' integer. If parsing fails, the result is Integer.MinValue.
        If AppGlobal.Format.TryParseInteger(AppGlobal.Format.ToGG(datDate, "yyyyMMdd"), numDate) Then
            Return numDate
        End If

        Return Integer.MinValue
    End Function

End Module
