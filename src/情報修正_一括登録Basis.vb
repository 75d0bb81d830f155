' Registers, or undoes, a deletion-type movement for voters whose out-transfer movement falls on
' or before a chosen cutoff date. The user enters the cutoff date and ticks movement-reason
' checkboxes. ExecutionButton_Click then validates the input, counts matching voters through 件数取得,
' asks for confirmation, and calls 更新メイン. 更新メイン reads the targets into mobj処理対象, then inserts or
' deletes one 選挙人異動情報 row per voter and stamps 選挙人台帳, with commit or rollback decided by whether
' every step succeeded. Holding Ctrl or Ctrl+Alt sets the shared mode fields mbln更新処理, mbln誤載解除
' and mstr処理対象異動事由コード, which every SQL builder reads, so the mode must be set before the count and
' the update run.
Option Compare Text
Imports System.Data.Common
Public Class 情報修正_一括登録Basis
    Inherits 情報修正_Basis

    ''' <summary>
    ''' Reason code written with movement kind 1 and matched by the undo conditions. It is "33" in
    ''' the register and undo modes and "31" in the Ctrl+Alt mode, and SetExecutionButton keeps it
    ''' in step with mbln誤載解除.
    ''' </summary>
    Protected mstr処理対象異動事由コード As String = "33"
    ''' <summary>
    ''' Months between an out-transfer and its deletion date. 抹消異動日取得 uses it forward, while
    ''' 抹消対象異動日最大 and the double-click check use it backward.
    ''' </summary>
    Protected mint抹消基準月数 As Integer = 4
    ''' <summary>
    ''' True means register (insert rows), False means undo (delete rows); it is passed as bln更新 to
    ''' both the count and the update.
    ''' </summary>
    Private mbln更新処理 As Boolean = True
    ''' <summary>
    ''' When True, the reason-checkbox condition is left out of the WHERE clause and the click
    ''' handler does not require any checkbox.
    ''' </summary>
    Private mbln誤載解除 As Boolean = False
    ''' <summary>
    ''' Filled by 更新メイン one row at a time; the processing loop reads only indexes 0 to the row count
    ''' of the current read.
    ''' </summary>
    Private mobj処理対象() As st処理対象
    ''' <summary>
    ''' Loaded at form load and passed to SearchVoterRefineWardSql to narrow every query on alias
    ''' "s".
    ''' </summary>
    Private mMstConstituency As Constituency

#Region " 処理対象 構造体 "
    ''' <summary>
    ''' One target voter's key. int異動日 holds the earliest matching movement date as a yyyyMMdd
    ''' integer and is filled only when the 4-month option is on.
    ''' </summary>
    Private Structure st処理対象
        Dim str個人番号 As String
        Dim dat執行日 As Date
        Dim str名簿区分 As String
        Dim int異動日 As Integer
    End Structure
#End Region

    ''' <summary>
    ''' Ctrl+Alt is tested first because e.Control is also true in that case; reversing the order
    ''' would make the 誤載解除 mode unreachable.
    ''' </summary>
    Private Sub 情報修正_一括登録Basis_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If e.Control AndAlso e.Alt Then
            SetExecutionButton(False, True)

        ElseIf e.Control Then
            SetExecutionButton(False)

        End If

    End Sub

    ''' <summary>
    ''' Only releasing Ctrl returns to register mode; releasing Alt alone leaves the undo label
    ''' showing.
    ''' </summary>
    Private Sub 情報修正_一括登録Basis_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp

        If e.KeyCode = Keys.ControlKey Then
            SetExecutionButton(True)

        End If

    End Sub

    ''' <summary>
    ''' Three states: (True) gives "実 行" with code 33 and the 4-month checkbox enabled; (False)
    ''' gives "解 除" with code 33; (False, True) gives "誤載解除" with code 31. Both non-register states
    ''' disable the 4-month checkbox, which makes 更新メイン's blnSeido4 False.
    ''' </summary>
    Private Sub SetExecutionButton(ByVal blnExecute As Boolean, Optional ByVal blnDismiss As Boolean = False)

        mbln更新処理 = blnExecute

        With Me.ExecutionButton

            If (blnExecute) Then

                .Text = "実 行"
                .ForeColor = Color.Black
                mbln誤載解除 = False
                mstr処理対象異動事由コード = "33"
                chk異動日転出後4ヶ月.Enabled = True
            Else
                chk異動日転出後4ヶ月.Enabled = False
                If blnDismiss Then

                    .Text = "誤載解除"
                    .ForeColor = Color.Red
                    mbln誤載解除 = True
                    mstr処理対象異動事由コード = "31"

                Else
                    .Text = "解 除"
                    .ForeColor = Color.Red
                    mbln誤載解除 = False
                    mstr処理対象異動事由コード = "33"
                End If

            End If

        End With

    End Sub

    Private Sub 情報修正_一括登録Basis_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim blnLoaded As Boolean = False

        ' The error box must be initialised before getMasterData below can report a failure.
        Me.InitializeErrorBox(Me, AppGlobal.System)

        Me.TodayDateTextboxDate.Text = AppGlobal.Format.ToJP(Date.Now, "gy年M月d日")               ' 本日の日付設定
        ' Default cutoff is the latest movement date whose deletion date still falls on or before
        ' today.
        Dim dat対象日付 As Date = Me.抹消対象異動日最大(Date.Now)
        ' With ForMnthErsn on, 抹消異動日取得 places the deletion date one day later, so the default
        ' cutoff is moved one day earlier to match.
        If AppGlobal.System.ForMnthErsn = True Then
            dat対象日付 = dat対象日付.AddDays(-1)
        End If
        Me.BlottingOutDayTextboxDate.Text = AppGlobal.Format.ToJP(dat対象日付, "gy年M月d日")       ' 抹消の対象日付設定

        ' 県内（外）チェックボックス
        Dim str市町村名 As String = AppGlobal.System.PrefectureName.Trim
        ' The checkbox labels use the last character of PrefectureName; for example, a name ending
        ' in 県 gives "県内転出" and "県外転出".
        If str市町村名.Length <> 0 Then
            Dim str市町村名末尾字 As String = Microsoft.VisualBasic.Right(str市町村名, 1)
            PrefectureTransferCheckBox.Text = str市町村名末尾字 & "内転出"
            TransferOutsidePrefectureCheckBox.Text = str市町村名末尾字 & "外転出"
        End If

        ' Any load failure has already been shown inside getMasterData.
        blnLoaded = getMasterData()

    End Sub

    Private Sub ExecutionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExecutionButton.Click
        ' Label "【更新】" or "【解除】" is reused in every message below so the user sees which mode ran.
        Dim str更新処理 = IIf(mbln更新処理, "【更新】", "【解除】").ToString

        Dim str抹消の対象日付 As String = ""
        Dim dat抹消の対象日付 As Date       ' 抹消の対象日付
        Dim str対象者なし As String = ""
        Dim str件数 As String = ""
        Dim blnCommitted As Boolean = False     ' コミットしたか？
        Dim int登録件数 As Integer

        ' 抹消の対象日付の入力チェック
        str抹消の対象日付 = Me.BlottingOutDayTextboxDate.Text.Trim
        ' Errors are collected in str対象者なし and joined with CRLF, so a bad date and a missing
        ' reason are reported together in one box.
        If str抹消の対象日付.Length = 0 Then
            str対象者なし = "抹消の対象日付を入力してください。"
        ElseIf Not AppGlobal.Format.TryParseDate(str抹消の対象日付, dat抹消の対象日付) Then
            str対象者なし = "抹消の対象日付に日付として使用できない値が入力されています。"
            Me.BlottingOutDayTextboxDate.Select()
        End If

        ' いずれかのチェックボックスにチェックが掛かっている事
        If Not mbln誤載解除 Then
            If Not (Me.PrefectureTransferCheckBox.Checked OrElse Me.TransferOutsidePrefectureCheckBox.Checked _
                OrElse Me.ForeignCountriesTransferCheckBox.Checked OrElse Me.OfficialPowerDeletionCheckBox.Checked) Then

                If str対象者なし.Length > 0 Then str対象者なし &= vbCrLf
                str対象者なし &= "ひとつ以上の事由を指定してください。"
            End If
        End If

        ' エラーの有無チェック
        If str対象者なし <> "" Then
            Me.ShowInformationBox(Me, str対象者なし)
        Else
            ' 件数取得
            int登録件数 = Me.件数取得(dat抹消の対象日付, Me.mbln更新処理)

            ' A negative count means 件数取得 failed and has already shown its own error box.
            Select Case int登録件数
                Case Is < 0
                    ' 取得エラー時はメッセージ表示済み
                Case 0
                    Me.ShowInformationBox(Me, str更新処理 & "対象者はおりません。")
                Case Else
                    ' 件数確認
                    str件数 = StrConv(int登録件数.ToString, VbStrConv.Wide, 0) & "件 が" & str更新処理 & "対象となります。" & vbCrLf & "宜しいですか？"

                    If Not Me.ShowQuestionBox(Me, str件数, True) Then       ' いいえ
                        Me.ShowInformationBox(Me, "処理を中止します。")
                    Else
                        ' 台帳更新
                        blnCommitted = Me.更新メイン(dat抹消の対象日付, Me.mbln更新処理)

                        ' 結果の表示
                        If blnCommitted = True Then
                            Me.ShowInformationBox(Me, "正常に" & str更新処理 & "されました。")
                        End If
                    End If
            End Select
        End If

        ' Returns to register mode after every outcome, so a held Ctrl or Ctrl+Alt must be pressed
        ' again before the next undo.
        Me.SetExecutionButton(True)

    End Sub

    ''' <summary>
    ''' Builds its WHERE clause from the same condition methods as 処理対象取得SQL, so the confirmed count
    ''' reflects the same voters the update will select.
    ''' </summary>
    Private Function 件数取得(ByVal dat対象日付 As Date, ByVal bln更新 As Boolean) As Integer

        Dim dt件数 As DataTable = Nothing
        Dim str件数Sql As String = ""
        ' Keeps "-1" when the query throws, which the caller reads as an already-reported error.
        Dim int件数 As String = "-1"
        Dim exReason As MessageDialogErrorException = Nothing

        str件数Sql = "SELECT COUNT(*) AS 件数"
        str件数Sql &= " FROM 選挙人台帳 AS s"
        str件数Sql &= " WHERE"
        ' "AND" is appended only when a reason condition precedes it, so the WHERE clause never
        ' starts with AND.
        If Not Me.mbln誤載解除 Then
            str件数Sql &= Me.処理対象異動条件(dat対象日付)      ' 処理対象異動条件
            str件数Sql &= " AND "
        End If
        If bln更新 Then
            str件数Sql &= Me.異動無効条件()           ' 異動無効条件
        Else
            str件数Sql &= Me.解除有効条件()           ' 解除有効条件
        End If
        str件数Sql = Me.SearchVoterRefineWardSql(str件数Sql, Me.mMstConstituency, "s")

        Try
            dt件数 = AppGlobal.DB.GetDataTable(str件数Sql)

            If dt件数.Rows.Count > 0 Then
                Dim dr件数 As DataRow = dt件数.Rows(0)
                int件数 = Me.GetString(dr件数("件数"))
            End If
        Catch exOrg As MessageDialogErrorException
            exReason = exOrg
        Catch exOrg As Exception
            exReason = New ExceptionDbSelect(exOrg.Message, exOrg)
        Finally
            ' Disposal happens in Finally so the table is released whether or not the query
            ' failed.
            If dt件数 IsNot Nothing Then
                dt件数.Dispose()
                dt件数 = Nothing
            End If
        End Try

        ' The error is shown after cleanup and includes the SQL text.
        If exReason IsNot Nothing Then
            Me.ShowErrorBox(AppGlobal.User, "該当件数データの取得中にエラーが発生しました。", exReason, str件数Sql)
        End If

        Return CInt(int件数)        ' 処理対象件数

    End Function

    ''' <summary>
    ''' Selects the target voters. With the 4-month option it LEFT JOINs the matching out-transfer
    ''' movements and takes MIN(i.異動日) per voter, so each voter's own earliest movement date can
    ''' drive its deletion date.
    ''' </summary>
    Private Function 処理対象取得SQL(ByVal dat対象日付 As Date, ByVal bln更新 As Boolean, ByVal bln異動日転出後4ヶ月 As Boolean) As String
        Dim str処理対象取得SQL As String = ""
        Dim strWhere更新後 As String = ""

        ' Comma list such as "13,11", used in the join so it matches the same reasons as the
        ' EXISTS condition.
        Dim str異動事由コード As String = Me.対象異動事由コード取得()

        str処理対象取得SQL = "SELECT s.個人番号,s.名簿区分,s.執行日"
        If bln異動日転出後4ヶ月 Then
            str処理対象取得SQL = str処理対象取得SQL & ",MIN(i.異動日) AS 異動日"
        End If
        str処理対象取得SQL = str処理対象取得SQL & " FROM 選挙人台帳 AS s"
        If bln異動日転出後4ヶ月 Then
            '選挙人異動情報の最も古い転出日
            str処理対象取得SQL = str処理対象取得SQL & " LEFT JOIN 選挙人異動情報 AS i"
            str処理対象取得SQL = str処理対象取得SQL & " ON i.個人番号 = s.個人番号"
            str処理対象取得SQL = str処理対象取得SQL & " AND i.名簿区分 = s.名簿区分"
            str処理対象取得SQL = str処理対象取得SQL & " AND i.執行日 = s.執行日"
            str処理対象取得SQL = str処理対象取得SQL & " AND i.異動事由種別 = 0"
            str処理対象取得SQL = str処理対象取得SQL & " AND i.異動事由コード IN (" & str異動事由コード & ")"
            ' Movement dates are stored as yyyyMMdd integers, so BETWEEN Int32.MinValue and the
            ' cutoff matches every date up to and including the cutoff.
            str処理対象取得SQL = str処理対象取得SQL & " AND i.異動日 BETWEEN " & Int32.MinValue.ToString
            str処理対象取得SQL = str処理対象取得SQL & " AND " & AppGlobal.Format.ToGG(dat対象日付, "yyyyMMdd")
            ' GROUP BY is required by the MIN aggregate and is appended last, after the WHERE
            ' clause and the ward narrowing, so it ends the statement.
            strWhere更新後 = " GROUP BY s.個人番号,s.名簿区分,s.執行日"
        End If
        str処理対象取得SQL = str処理対象取得SQL & " WHERE"
        If Not Me.mbln誤載解除 Then
            str処理対象取得SQL = str処理対象取得SQL & Me.処理対象異動条件(dat対象日付)      ' 処理対象異動条件
            str処理対象取得SQL = str処理対象取得SQL & " AND "
        End If
        If bln更新 Then
            str処理対象取得SQL = str処理対象取得SQL & Me.異動無効条件()           ' 異動無効条件
        Else
            str処理対象取得SQL = str処理対象取得SQL & Me.解除有効条件()           ' 解除有効条件
        End If

        str処理対象取得SQL = Me.SearchVoterRefineWardSql(str処理対象取得SQL, Me.mMstConstituency, "s")

        str処理対象取得SQL = str処理対象取得SQL & strWhere更新後

        Return str処理対象取得SQL

    End Function

    ''' <summary>
    ''' Inserts a kind-1 movement row carrying the current mode's reason code. The report date is
    ''' the Int32.MinValue sentinel, the movement date is the computed deletion date, and both the
    ''' processing time and the update time come from the server clock.
    ''' </summary>
    Private Function 選挙人異動情登録SQL(ByVal str個人番号 As String, ByVal str名簿区分 As String, ByVal dat執行日 As Date, ByVal int異動日 As Integer) As String

        Dim 選挙人異動情報作成SQL As String = ""

        選挙人異動情報作成SQL = "INSERT INTO 選挙人異動情報"       ' 選挙人異動情報情報INSERT
        選挙人異動情報作成SQL &= "("
        選挙人異動情報作成SQL &= " 個人番号"
        選挙人異動情報作成SQL &= ",名簿区分"
        選挙人異動情報作成SQL &= ",執行日"
        選挙人異動情報作成SQL &= ",異動事由種別"
        選挙人異動情報作成SQL &= ",異動事由コード"
        選挙人異動情報作成SQL &= ",異動届出日"
        選挙人異動情報作成SQL &= ",異動日"
        選挙人異動情報作成SQL &= ",異動処理日"
        選挙人異動情報作成SQL &= ",異動修正区分"
        選挙人異動情報作成SQL &= ",UpdateTime"
        選挙人異動情報作成SQL &= ",UpdateUser"
        選挙人異動情報作成SQL &= ")"
        選挙人異動情報作成SQL &= " VALUES "
        選挙人異動情報作成SQL &= "("
        選挙人異動情報作成SQL &= str個人番号
        選挙人異動情報作成SQL &= "," & Me.GetSqlStringValue(str名簿区分)
        選挙人異動情報作成SQL &= "," & Me.GetSqlDayValue(dat執行日)
        選挙人異動情報作成SQL &= "," & 1                        ' 異動事由種別
        選挙人異動情報作成SQL &= "," & mstr処理対象異動事由コード  ' 異動事由コード
        選挙人異動情報作成SQL &= "," & Int32.MinValue.ToString   ' 異動届出日
        選挙人異動情報作成SQL &= "," & int異動日.ToString        ' 異動日
        選挙人異動情報作成SQL &= "," & AppGlobal.DB.GetServerNowSql     ' 異動処理日
        選挙人異動情報作成SQL &= "," & 1                        ' 異動修正区分
        選挙人異動情報作成SQL &= "," & AppGlobal.DB.GetServerNowSql     ' 更新日時
        選挙人異動情報作成SQL &= "," & Me.GetSqlStringValue(AppGlobal.User.UserID)   ' 更新者
        選挙人異動情報作成SQL &= ")"

        Return 選挙人異動情報作成SQL

    End Function

    ''' <summary>
    ''' Deletes the kind-1 row with the current mode's code for one voter. 更新メイン counts anything
    ''' other than exactly one deleted row as a failure.
    ''' </summary>
    Private Function 選挙人異動情削除SQL(ByVal str個人番号 As String, ByVal str名簿区分 As String, ByVal dat執行日 As Date) As String

        Dim 選挙人異動情報削除SQL As String = ""

        選挙人異動情報削除SQL = "DELETE FROM 選挙人異動情報"       ' 選挙人異動情報情報DELETE
        選挙人異動情報削除SQL &= " WHERE "
        選挙人異動情報削除SQL &= "     個人番号 = " & str個人番号
        選挙人異動情報削除SQL &= " AND 名簿区分 = " & Me.GetSqlStringValue(str名簿区分)
        選挙人異動情報削除SQL &= " AND 執行日 = " & Me.GetSqlDayValue(dat執行日)
        選挙人異動情報削除SQL &= " AND 異動事由種別 = " & 1
        選挙人異動情報削除SQL &= " AND 異動事由コード = " & mstr処理対象異動事由コード

        Return 選挙人異動情報削除SQL

    End Function

    Private Function ValueServerDate() As String
        ' SQL Server style 111 formats as yyyy/mm/dd, so converting back gives today's date at
        ' midnight.
        Return "CONVERT(datetime, CONVERT(varchar, GETDATE(), 111))"
    End Function

    ''' <summary>
    ''' Runs after the movement row has been inserted or deleted; it must hit exactly one ledger row
    ''' or 更新メイン stops and rolls back.
    ''' </summary>
    Private Function 選挙人台帳更新SQL(ByVal str個人番号 As String, ByVal str名簿区分 As String, ByVal dat執行日 As Date) As String

        Dim str選挙人台帳更新SQL As String = ""

        str選挙人台帳更新SQL = "UPDATE 選挙人台帳"       ' 選挙人台帳帳UPDATE
        str選挙人台帳更新SQL &= " SET "
        str選挙人台帳更新SQL &= " 修正日 = " & AppGlobal.DB.GetServerDateSql        ' 修正日
        str選挙人台帳更新SQL &= ",修正理由 = '3'"               ' 職権削除
        str選挙人台帳更新SQL &= ",UpdateTime = " & AppGlobal.DB.GetServerNowSql        ' 更新日時
        str選挙人台帳更新SQL &= ",UpdateUser = " & Me.GetSqlStringValue(AppGlobal.User.UserID)        ' 更新者
        str選挙人台帳更新SQL &= " WHERE "
        str選挙人台帳更新SQL &= "     個人番号 = " & str個人番号
        str選挙人台帳更新SQL &= " AND 名簿区分 = " & Me.GetSqlStringValue(str名簿区分)
        str選挙人台帳更新SQL &= " AND 執行日 = " & Me.GetSqlDayValue(dat執行日)

        Return str選挙人台帳更新SQL

    End Function

    ''' <summary>
    ''' Codes are appended in a fixed checkbox order with commas between them; for example, ticking
    ''' only the in-prefecture and foreign boxes gives "13,11". The result is empty when nothing is
    ''' ticked.
    ''' </summary>
    Private Function 対象異動事由コード取得() As String

        Dim str異動事由コード As String = ""

        If Me.PrefectureTransferCheckBox.Checked Then
            str異動事由コード = "13"
        End If

        If Me.TransferOutsidePrefectureCheckBox.Checked Then
            str異動事由コード &= IIf(str異動事由コード = "", "", ",").ToString
            str異動事由コード &= "12"
        End If

        If Me.ForeignCountriesTransferCheckBox.Checked Then
            str異動事由コード &= IIf(str異動事由コード = "", "", ",").ToString
            str異動事由コード &= "11"
        End If

        If Me.OfficialPowerDeletionCheckBox.Checked Then
            str異動事由コード &= IIf(str異動事由コード = "", "", ",").ToString
            str異動事由コード &= "51"
        End If

        Return str異動事由コード

    End Function

    ''' <summary>
    ''' The voter qualifies when there is a kind-0 movement with a selected reason, dated up to the
    ''' cutoff, on roll division '0' for the same voter, roll division and election date.
    ''' </summary>
    Private Function 処理対象異動条件(ByVal dat異動日 As Date) As String

        Dim str処理対象異動条件 As String = ""
        Dim str異動事由コード As String = ""

        str異動事由コード = Me.対象異動事由コード取得()

        str処理対象異動条件 = ""
        str処理対象異動条件 = " Exists (SELECT 1 FROM 選挙人異動情報 AS i WHERE "
        str処理対象異動条件 = str処理対象異動条件 & " i.個人番号 = s.個人番号"                  ' 個人番号
        str処理対象異動条件 = str処理対象異動条件 & " AND i.名簿区分 = s.名簿区分"               ' 名簿区分
        str処理対象異動条件 = str処理対象異動条件 & " AND i.執行日 = s.執行日"                   ' 執行日
        str処理対象異動条件 = str処理対象異動条件 & " AND i.名簿区分 = '0'"                      ' 定時登録
        str処理対象異動条件 = str処理対象異動条件 & " AND i.異動事由種別 = 0"                    ' 種別
        str処理対象異動条件 = str処理対象異動条件 & " AND i.異動事由コード IN (" & str異動事由コード & ")"       ' 異動事由コード
        str処理対象異動条件 = str処理対象異動条件 & " AND i.異動日 BETWEEN " & Int32.MinValue.ToString      ' 異動日 下限
        str処理対象異動条件 = str処理対象異動条件 & " AND " & AppGlobal.Format.ToGG(dat異動日, "yyyyMMdd")     ' 異動日 上限
        str処理対象異動条件 = str処理対象異動条件 & " )"

        Return str処理対象異動条件

    End Function

    ''' <summary>
    ''' Excludes voters who already carry a kind-0 code-14 row, a kind-1 row with code 31 or the
    ''' current mode's code, or a row with the optional Omit codes. Re-running the register
    ''' therefore does not insert a second row for the same voter.
    ''' </summary>
    Private Function 異動無効条件() As String

        Dim s異動無効条件 As String = ""

        ' ===================
        ' Exists節
        ' ===================
        s異動無効条件 = ""
        s異動無効条件 = " Not Exists (SELECT 1 FROM 選挙人異動情報 AS i WHERE "
        s異動無効条件 = s異動無効条件 & " i.個人番号 = s.個人番号"                  ' 個人番号
        s異動無効条件 = s異動無効条件 & " AND i.名簿区分 = s.名簿区分"               ' 名簿区分
        s異動無効条件 = s異動無効条件 & " AND i.執行日 = s.執行日"                   ' 執行日
        s異動無効条件 = s異動無効条件 & " AND i.名簿区分 = '0'"                      ' 定時登録
        s異動無効条件 = s異動無効条件 & " AND ("                                    ' AND

        ' -------------------
        ' 無効化
        ' -------------------
        s異動無効条件 &= " (   i.異動事由種別 = 0"                    ' 種別
        s異動無効条件 &= " AND i.異動事由コード IN (14))"      ' 異動事由コード

        ' -------------------
        ' 有効化
        ' -------------------
        s異動無効条件 &= " OR "

        s異動無効条件 &= " (   i.異動事由種別 = 1"                    ' 種別
        ' In 誤載解除 mode this becomes "IN (31,31)", which is still valid SQL.
        s異動無効条件 = s異動無効条件 & " AND i.異動事由コード IN (31," & mstr処理対象異動事由コード & "))"       ' 異動事由コード

        ' 二重登録を無効と判定する場合はOR条件を加える
        If Me.OmitCheckBox.Visible AndAlso Me.OmitCheckBox.Checked Then
            Dim str異動事由コード As String = Me.OmitCheckBox.Tag
            If str異動事由コード.Length > 0 Then
                s異動無効条件 &= " OR "

                s異動無効条件 &= " (   i.異動事由種別 = 1"                    ' 種別
                s異動無効条件 = s異動無効条件 & " AND i.異動事由コード IN (" & str異動事由コード & "))"       ' 異動事由コード
            End If
        End If

        ' ===================
        ' Exists節終端
        ' ===================
        s異動無効条件 &= " )"
        s異動無効条件 &= " )"

        Return s異動無効条件

    End Function

    ''' <summary>
    ''' Selects voters that have a kind-1 row with the current mode's code, which are the only rows
    ''' the undo delete can remove.
    ''' </summary>
    Private Function 解除有効条件() As String

        Dim s解除有効条件 As String = ""

        ' ===================
        ' Exists節
        ' ===================
        s解除有効条件 = ""
        s解除有効条件 = " Exists (SELECT 1 FROM 選挙人異動情報 AS i WHERE "
        s解除有効条件 = s解除有効条件 & " i.個人番号 = s.個人番号"                  ' 個人番号
        s解除有効条件 = s解除有効条件 & " AND i.名簿区分 = s.名簿区分"               ' 名簿区分
        s解除有効条件 = s解除有効条件 & " AND i.執行日 = s.執行日"                   ' 執行日
        s解除有効条件 = s解除有効条件 & " AND i.名簿区分 = '0'"                      ' 定時登録
        s解除有効条件 = s解除有効条件 & " AND ("                                    ' AND
        s解除有効条件 &= "     i.異動事由種別 = 1"                    ' 種別
        s解除有効条件 = s解除有効条件 & " AND i.異動事由コード = " & mstr処理対象異動事由コード & ")"       ' 異動事由コード

        ' ===================
        ' Exists節終端
        ' ===================
        s解除有効条件 &= " )"

        Return s解除有効条件

    End Function

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Transactions are opened at Serializable isolation. GetDataTransaction returns an array,
    ''' command k is bound to transaction k, and the full select-and-update pass runs once per pair.
    ''' Commit happens only when every statement affected exactly one row.
    ''' </summary>
    Private Function 更新メイン(ByVal dat異動日 As Date, ByVal bln更新 As Boolean) As Boolean

        Dim aryTrnsctn As DbTransaction() = Nothing
        Dim cmdSelect As DbCommand() = Nothing
        Dim str更新SQL As String = ""
        Dim bln正常更新 As Boolean = False
        Dim str動作 As String = ""
        Dim exReason As Exception = Nothing
        Dim strエラーSQL As String = ""
        Dim dr As DbDataReader
        Dim intCnt As Integer
        Dim intRow As Integer
        Dim int更新件数 As Integer
        Dim obj選挙人は As New C投票情報管理

        Dim intCntAll As Integer
        Dim int不在Id As Integer = Int32.MinValue
        Dim int異動日 As Integer = Int32.MinValue
        Dim dat執行日 As DateTime = DateTime.MinValue
        ' The checkbox is enabled only in register mode, so blnSeido4 is always False for an undo.
        Dim blnSeido4 As Boolean = (Me.chk異動日転出後4ヶ月.Enabled And Me.chk異動日転出後4ヶ月.Checked)
        Try
            AppGlobal.DB.OpenConnection(False)

            str動作 = "トランザクションの開始でエラーが発生しました。"
            aryTrnsctn = AppGlobal.DB.GetDataTransaction(IsolationLevel.Serializable)
            cmdSelect = AppGlobal.DB.GetDataCommand

            For intCntAll = 0 To aryTrnsctn.Length - 1
                cmdSelect(intCntAll).Transaction = aryTrnsctn(intCntAll)
            Next
            For intCntAll = 0 To aryTrnsctn.Length - 1

                '処理対象者取得
                str動作 = "処理対象の抽出でエラーが発生しました。"
                str更新SQL = Me.処理対象取得SQL(dat異動日, bln更新, blnSeido4)
                cmdSelect(intCntAll).CommandText = str更新SQL

                ' The reader is closed before the same command runs the update statements, since
                ' the command cannot issue them while a reader is still open.
                dr = cmdSelect(intCntAll).ExecuteReader
                ' Starting at -1 means an empty result makes the loop below run "0 To -1" and
                ' skip.
                intCnt = -1
                With dr
                    Do While .Read

                        intCnt = intCnt + 1

                        ReDim Preserve Me.mobj処理対象(intCnt)
                        Me.mobj処理対象(intCnt).str個人番号 = .Item("個人番号").ToString
                        Me.mobj処理対象(intCnt).dat執行日 = Me.GetDate(.Item("執行日"))
                        Me.mobj処理対象(intCnt).str名簿区分 = .Item("名簿区分").ToString
                        If blnSeido4 Then
                            Me.mobj処理対象(intCnt).int異動日 = Me.GetInteger(.Item("異動日"), Int32.MinValue)
                        End If
                    Loop
                    .Close()
                End With
                '処理
                str動作 = "更新処理中にエラーが発生しました。"
                For intRow = 0 To intCnt
                    If bln更新 Then
                        ' The default deletion date is derived from the cutoff. With the 4-month
                        ' option, each voter's own earliest movement date replaces it, unless that
                        ' date was missing and 抹消異動日取得 returned Int32.MinValue.
                        int異動日 = Me.抹消異動日取得(Me.DateToInteger(dat異動日))
                        If blnSeido4 Then
                            Dim int4month As Integer = Me.抹消異動日取得(Me.mobj処理対象(intRow).int異動日)
                            If int4month <> Int32.MinValue Then
                                int異動日 = int4month
                            End If
                        End If

                        str更新SQL = Me.選挙人異動情登録SQL(Me.mobj処理対象(intRow).str個人番号, _
                                                             Me.mobj処理対象(intRow).str名簿区分, _
                                                             Me.mobj処理対象(intRow).dat執行日, _
                                                             int異動日)
                        cmdSelect(intCntAll).CommandText = str更新SQL
                        int更新件数 = cmdSelect(intCntAll).ExecuteNonQuery()
                        ' Any count other than one is treated as a failure and stops the loop
                        ' below.
                        bln正常更新 = (int更新件数 = 1)

                        If bln正常更新 Then
                            ' Absentee-vote invalidation uses the same command and therefore the
                            ' same transaction, so rolling back undoes it together with the
                            ' inserted row.
                            If AppGlobal.System.InvalidProcess Then
                                Try
                                    int不在Id = obj選挙人は.不在投票無効化更新(Me.mobj処理対象(intRow).dat執行日, _
                                                                    Me.mobj処理対象(intRow).str名簿区分, _
                                                                    Me.mobj処理対象(intRow).str個人番号, _
                                                                    Me.mstr処理対象異動事由コード, _
                                                                    int異動日, cmdSelect(intCntAll), True)
                                Catch exInner As Exception
                                    str更新SQL = obj選挙人は(vbCrLf)
                                    ' Rethrows so the outer Catch records the error and all
                                    ' transactions roll back.
                                    Throw
                                End Try
                            End If
                        End If

                    Else
                        ' On undo, absentee votes are revalidated before the movement row is
                        ' deleted, with 0 passed as the movement date.
                        If AppGlobal.System.InvalidProcess Then
                            Try
                                int不在Id = obj選挙人は.不在投票有効化更新(Me.mobj処理対象(intRow).dat執行日, _
                                                                Me.mobj処理対象(intRow).str名簿区分, _
                                                                Me.mobj処理対象(intRow).str個人番号, _
                                                                Me.mstr処理対象異動事由コード, _
                                                                0, cmdSelect(intCntAll), True)
                            Catch exInner As Exception
                                str更新SQL = obj選挙人は(vbCrLf)
                                Throw
                            End Try
                        End If
                        str更新SQL = Me.選挙人異動情削除SQL(Me.mobj処理対象(intRow).str個人番号, _
                                                             Me.mobj処理対象(intRow).str名簿区分, _
                                                             Me.mobj処理対象(intRow).dat執行日)
                        cmdSelect(intCntAll).CommandText = str更新SQL
                        int更新件数 = cmdSelect(intCntAll).ExecuteNonQuery()
                        bln正常更新 = (int更新件数 = 1)
                    End If

                    ' The ledger is stamped only after the movement row step succeeded.
                    If bln正常更新 Then
                        '  選挙人台帳更新
                        str更新SQL = Me.選挙人台帳更新SQL(Me.mobj処理対象(intRow).str個人番号, _
                                                            Me.mobj処理対象(intRow).str名簿区分, _
                                                            Me.mobj処理対象(intRow).dat執行日)
                        cmdSelect(intCntAll).CommandText = str更新SQL
                        int更新件数 = cmdSelect(intCntAll).ExecuteNonQuery()
                        bln正常更新 = (int更新件数 = 1)

                    End If
                    ' The first failing statement is kept for the error box and all further work
                    ' stops.
                    If Not bln正常更新 Then
                        strエラーSQL = str更新SQL
                        Exit For
                    End If
                Next
                If Not bln正常更新 Then
                    Exit For
                End If
            Next
        Catch ex As Exception
            ' str更新SQL holds the statement that was running when the exception occurred.
            strエラーSQL = str更新SQL
            exReason = ex
            bln正常更新 = False
        End Try

        Try
            If Not (aryTrnsctn Is Nothing) Then
                For intCntAll = 0 To aryTrnsctn.Length - 1
                    ' Every transaction commits or every transaction rolls back, based on the
                    ' single bln正常更新 flag.
                    If bln正常更新 Then
                        aryTrnsctn(intCntAll).Commit()
                    Else
                        aryTrnsctn(intCntAll).Rollback()
                    End If
                Next
            End If
        Catch ex As Exception
            ' The first error is kept; a commit or rollback failure replaces the message only when
            ' nothing failed earlier.
            If exReason Is Nothing Then
                exReason = ex
                str動作 = "トランザクションの終了でエラーが発生しました。"
            End If
            bln正常更新 = False
        End Try

        ' 後始末
        If AppGlobal.DB.IsOpened Then AppGlobal.DB.CloseConnection(False)

        ' コマンドオブジェクトを閉じる
        If Not (cmdSelect Is Nothing) Then
            For intCntAll = 0 To cmdSelect.Length - 1
                cmdSelect(intCntAll).Dispose()
                cmdSelect(intCntAll) = Nothing
            Next
            cmdSelect = Nothing
        End If

        ' トランザクションオブジェクトを閉じる
        If Not (aryTrnsctn Is Nothing) Then
            For intCntAll = 0 To aryTrnsctn.Length - 1
                aryTrnsctn(intCntAll).Dispose()
                aryTrnsctn(intCntAll) = Nothing
            Next
            aryTrnsctn = Nothing
        End If

        ' Errors are reported only after all resources have been released.
        If Not bln正常更新 Then
            Me.ShowErrorBox(AppGlobal.User, str動作, exReason, strエラーSQL)
        End If

        Return bln正常更新
    End Function

    ''' <summary>
    ''' Also used with negative months, for example -4: June 30 becomes July 1, then March 1, then
    ''' the last day of February.
    ''' </summary>
    Private Function Ｎヵ月後(ByVal dat基準日 As Date, ByVal int月数 As Integer) As Date

        ' 基準日の翌日にＮ月足した後、１日減じると同等である。
        ' （YYYY年  1月31日 ⇒ 翌日 YYYY年  2月 1日 ⇒ +1月 YYYY年  3月 1日 ⇒ -1日 YYYY年  2月28日)
        ' （YYYY年  1月30日 ⇒ 翌日 YYYY年  1月31日 ⇒ +1月 YYYY年  2月28日 ⇒ -1日 YYYY年  2月27日)
        dat基準日 = dat基準日.AddDays(1)
        dat基準日 = dat基準日.AddMonths(int月数)
        dat基準日 = dat基準日.AddDays(-1)

        Return dat基準日

    End Function

    Private Sub BlottingOutDayTextboxDate_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles BlottingOutDayTextboxDate.GotFocus
        ' Both focus events reformat the text through OnFocus.
        Me.OnFocus(BlottingOutDayTextboxDate)
    End Sub

    Private Sub BlottingOutDayTextboxDate_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles BlottingOutDayTextboxDate.LostFocus
        Me.OnFocus(BlottingOutDayTextboxDate)
    End Sub

    Private Sub BlottingOutDayTextboxDate_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BlottingOutDayTextboxDate.DoubleClick
        ' After the calendar dialog closes, the chosen date is compared with today minus
        ' mint抹消基準月数 months. A later date only triggers a warning and the value is kept.
        Dim objAccept As New AcceptCalendar(Me.BlottingOutDayTextboxDate, Me)
        objAccept.ShowDialog(Me)
        Dim dat対象 As Date = Date.MinValue
        Dim dat基準 As Date = Date.MinValue
        dat対象 = AppGlobal.Format.ParseDate(AppGlobal.Format.ToGG(Me.BlottingOutDayTextboxDate.Text))
        dat基準 = AppGlobal.Format.ParseDate(AppGlobal.Format.ToGG(Date.Now.AddMonths(Me.mint抹消基準月数 * -1)))
        If dat対象 > dat基準 Then
            Me.ShowInformationBox(Me, "設定された日付が先の日付になっています。")
        End If
    End Sub

    ''' <summary>
    ''' Read-only or empty boxes are left unchanged; otherwise the text is replaced by the output of
    ''' ActionDateControlLostFocus.
    ''' </summary>
    Private Sub OnFocus(ByRef txtDateInput As ControlBasisTextbox)

        Dim str日付文字 As String = Nothing
        If AppGlobal.Format IsNot Nothing AndAlso Not txtDateInput.ReadOnly Then

            str日付文字 = txtDateInput.Text.Trim
            If str日付文字.Length < 1 Then str日付文字 = Nothing
        End If

        If str日付文字 Is Nothing Then Exit Sub

        txtDateInput.Text = AppGlobal.Format.ActionDateControlLostFocus(str日付文字)
    End Sub
    ''' <summary>
    ''' Turns a yyyyMMdd out-transfer date into the deletion movement date: N months later, minus
    ''' one day when ForMnthErsn is off, then plus one day. With N=4, January 31 becomes May 31,
    ''' giving June 1 when ForMnthErsn is on and May 31 when it is off. A sentinel or unparseable
    ''' input returns Int32.MinValue.
    ''' </summary>
    Friend Function 抹消異動日取得(ByVal int転出等異動日 As Integer) As Integer

        Dim dat異動日 As DateTime
        Dim dat基準日 As DateTime
        Dim int対象異動日 As Integer = Int32.MinValue
        dat基準日 = DateTime.MinValue
        If int転出等異動日 <> Int32.MinValue Then

            If AppGlobal.Format.TryParseDate(AppGlobal.Format.IntDateSprit(int転出等異動日), dat異動日) = True Then

                dat基準日 = Me.Ｎヵ月後(dat異動日, Me.mint抹消基準月数)
                If AppGlobal.System.ForMnthErsn = False Then
                    dat基準日 = dat基準日.AddDays(-1)
                End If

                int対象異動日 = Me.DateToInteger(dat基準日.AddDays(1))

            End If

        End If

        Return int対象異動日

    End Function
    Friend Function DateToInteger(ByRef datDate As DateTime) As Integer

        ' DateTime.MinValue and DateTime.MaxValue map to the Int32 sentinels used throughout the
        ' SQL, rather than to yyyyMMdd numbers.
        If datDate = DateTime.MinValue Then Return Int32.MinValue
        If datDate = DateTime.MaxValue Then Return Int32.MaxValue
        Dim dat日付 As Integer = Int32.MinValue
        If Not AppGlobal.Format.TryParseInteger(AppGlobal.Format.ToGG(datDate, "yyyyMMdd"), dat日付) Then
            Return Int32.MinValue
        End If

        Return dat日付

    End Function

    ''' <summary>
    ''' Returns the latest movement date whose N-month-later date does not pass dat抹消日. The search
    ''' starts N months back and steps forward one day at a time, because going back and forward by
    ''' months does not round-trip at month ends. If the starting day already overshoots, that
    ''' starting day is returned.
    ''' </summary>
    Private Function 抹消対象異動日最大(ByVal dat抹消日 As Date) As Date

        Dim datLoop As Date = Me.Ｎヵ月後(dat抹消日, mint抹消基準月数 * -1)
        Dim datMax As Date = datLoop
        Dim dat異動日 As Date

        Do
            dat異動日 = Me.Ｎヵ月後(datLoop, mint抹消基準月数)
            If dat異動日 > dat抹消日 Then Exit Do
            datMax = datLoop
            datLoop = datLoop.AddDays(1)
        Loop While dat異動日 <= dat抹消日

        Return datMax

    End Function
    ''' <summary>
    ''' Loads the constituency master; returns False when there is no DB object or the load fails.
    ''' </summary>
    Private Function getMasterData() As Boolean

        If AppGlobal.DB Is Nothing Then Return False

        Dim exReason As MessageDialogErrorException = Nothing

        ' 選挙区
        If exReason Is Nothing Then
            Try
                Me.mMstConstituency = New Constituency
                Me.mMstConstituency.GetData(AppGlobal.DB)
            Catch exOrg As MessageDialogErrorException
                exReason = exOrg
            Catch exOrg As Exception
                exReason = New ExceptionCommon(exOrg.Message, exOrg)
            End Try
        End If

        ' An error box is shown only when the DB object has been created; otherwise the failure is
        ' only reflected in the return value.
        If exReason IsNot Nothing AndAlso AppGlobal.DB.IsCreated Then
            Me.ShowErrorBox(AppGlobal.User, "情報の取得中にエラーが発生しました。", exReason)
        End If

        Return exReason Is Nothing

    End Function

End Class
