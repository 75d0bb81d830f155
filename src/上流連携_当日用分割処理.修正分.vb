' Backs a same-day split screen with a table selection grid, a revision mode that locks the grid
' and fixes the output name, revision records written to 前日補正情報, and a test/production flag kept
' in 汎用マスタ. The revision inserts use the connection held in mdbDatabase, while the flag is read
' and written through AppGlobal.DB. mSaveSystemTime must be set before initializeRevision runs,
' because it becomes the revision start text. Option Compare Text makes the = and <> string
' operators case-insensitive, but the .Equals and Contains calls below still compare
' case-sensitively.
Option Compare Text

Imports System
Imports System.IO
Imports Mirenia.CommonClass
Imports System.Data.OleDb
Imports System.Data.SqlClient

Partial Public Class 上流連携_当日用分割処理
    Inherits 上流連携_Basis

#Region " メンバー変数 "
    ''' <summary>
    ''' 選挙人Databaseクラス
    ''' </summary>
    Private mdbDatabase As clsOperateMDB
    ''' <summary>
    ''' システム時刻を保持する
    ''' </summary>
    ''' <remarks></remarks>
    Private mSaveSystemTime As DateTime
#End Region

#Region " フィールド "

    ''' <summary>
    ''' The selected item here is the execute date from which initializeRevision derives the
    ''' revision end.
    ''' </summary>
    Public WithEvents ExecuteDateCombobox As ControlBasisCombobox
    Friend WithEvents PrmDBNameTextbox As ControlBasisTextbox
    Protected WithEvents TableSelectDGV As System.Windows.Forms.DataGridView
    Friend WithEvents chSelectTable As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents col_TableName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PnlRevision As System.Windows.Forms.Panel
    Friend WithEvents ChkRevision As System.Windows.Forms.CheckBox
    Friend WithEvents TxtRevisionStart As ControlBasisTextboxDate
    Friend WithEvents TxtRevisionEnd As ControlBasisTextboxDate
    Friend WithEvents ChkForTest As System.Windows.Forms.CheckBox

#End Region

#Region " private/protected メソッド "

#Region "テーブルリストの表示"
    ''' <summary>
    ''' 選択リストにテーブル名を表示するメソッド
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub showTables()
        ' Counts only the rows this loop has added, and serves as the index of the row just added.
        ' This works only if the grid has no data rows when the method starts.
        Dim rowCount As Integer = 0
        '変更不可にしたいテーブル名(index)を格納する配列
        Dim mChangeCheckboxStatus() As String =
            {"選挙人台帳",
             "選挙人台帳付帯情報",
             "選挙人異動情報",
             "入場券返送情報",
             "選挙情報",
             "投票者数情報",
             "投票情報",
             "ユーザー情報",
             "グループ情報",
             "汎用マスタ",
             "メッセージマスタ",
             "TORMEDEX",
             "投票区情報",
             "開票区情報",
             "選挙区情報",
             "受付場所情報",
             "選挙区内開票区情報",
             "受付可能開票区情報",
             "行政区情報",
             "行政区内開票区情報",
             "共通投票所情報"}

        ' A name gets a grid row only when checkTable accepts it. Skipped names do not advance
        ' rowCount.
        For index As Integer = 0 To tableName.Count - 1

            ' Listed names become read-only and grey, so the user cannot uncheck them. Because
            ' none of them is KEN_ADD or KEN_ADD2, they always end up checked.
            If checkTable(tableName(index)) Then

                '表示するテーブルは最初から選択
                TableSelectDGV.Rows.Add()

                'チェック済み
                If mChangeCheckboxStatus.Contains(tableName(index)) Then
                    ' Contains compares ordinally, so a name that differs only in case from a
                    ' listed name stays editable.
                    TableSelectDGV.Rows(rowCount).ReadOnly = True
                    TableSelectDGV.Rows(rowCount).DefaultCellStyle.BackColor = Color.LightGray
                    TableSelectDGV.Rows(rowCount).DefaultCellStyle.SelectionBackColor = Color.LightGray
                End If

                '投票区特別連番は、選択しない
                If tableName(index).Equals("KEN_ADD") Or tableName(index).Equals("KEN_ADD2") Then
                    ' KEN_ADD and KEN_ADD2 start unchecked. They stay editable unless they also
                    ' appear in the read-only list.
                    TableSelectDGV.Rows(rowCount).Cells("chSelectTable").Value = False
                Else
                    TableSelectDGV.Rows(rowCount).Cells("chSelectTable").Value = True
                End If

                ' The trimmed name is stored, so dgvRowCount finds a table only when it is given
                ' the trimmed name.
                TableSelectDGV.Rows(rowCount).Cells("col_TableName").Value = tableName(index).Trim()

                rowCount += 1
            End If
        Next

        TableSelectDGV.VirtualMode = True
        TableSelectDGV.VirtualMode = False

    End Sub
#End Region

#Region " テーブル名の添字を返す "
    ''' <summary>
    ''' テーブル名の添字を返す
    ''' </summary>
    ''' <param name="tableName">テーブル名</param>
    ''' <returns>正常：TableSelectDGVの添字（選択リスト）、異常：Integer.MinValue</returns>
    ''' <remarks></remarks>
    Private Function dgvRowCount(ByVal tableName As String) As Integer
        ' Integer.MinValue is returned when no row matches. Callers must test for it before using
        ' the result as a row index.
        Dim rtnValue As Integer = Integer.MinValue
        ' The search stops at Count - 2, so the last grid row is never compared.
        For row As Integer = 0 To TableSelectDGV.Rows.Count - 2
            ' String.Equals(Object) returns False when the cell value is not a String. The
            ' comparison is ordinal and case-sensitive.
            If tableName.Equals(TableSelectDGV.Rows(row).Cells("col_TableName").Value) Then
                rtnValue = row
                Exit For
            End If
        Next
        Return rtnValue
    End Function
#End Region

#Region "修正分追加により画面の初期入力項目を生成する"
    ''' <summary>
    ''' 修正分追加により画面の初期入力項目を生成する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub initializeRevision()
        '***** 処理範囲パネル（pnlRevision）を無効化する *****
        PnlRevision.Enabled = False

        ' With no execute dates, the panel stays disabled and both date texts keep their previous
        ' values.
        If ExecuteDateCombobox.Items.Count > 0 Then
            '処理範囲パネル使用可
            PnlRevision.Enabled = True

            '***** 処理範囲を設定するテキストを初期化する *****
            '【項目開始】今回のシステム時刻
            TxtRevisionStart.Text = AppGlobal.Format.ToJP(mSaveSystemTime)
            '【項目終了】対象日の24時間前（※修正情報）
            TxtRevisionEnd.Text = AppGlobal.Format.ToJP(CDate(AppGlobal.Format.ToGG(ExecuteDateCombobox.SelectedItem.ToString())).AddHours(-1 * 24))

            '処理範囲のテキストを使用不可に変更
            TxtRevisionStart.Enabled = False
            ' End is the selected execute date minus 24 hours. For example, a selection of a given
            ' day at 00:00 yields the previous day at 00:00. Both boxes stay disabled until
            ' ChkRevision is checked.
            TxtRevisionEnd.Enabled = False
        End If

        ' Visibility follows the system setting only, independent of the Enabled state set above.
        PnlRevision.Visible = AppGlobal.System.Revision
    End Sub
#End Region

#Region "修正分追加選択時のチェックイベント"
    ''' <summary>
    ''' 修正分追加チェック時の処理を行うイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ChkRevision_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkRevision.CheckedChanged
        ' An Indeterminate state matches neither branch and leaves every control as it is.
        If ChkRevision.CheckState = CheckState.Checked Then
            '***** 処理範囲(開始・終了)の入力欄を使用可にする *****
            TxtRevisionStart.Enabled = True
            TxtRevisionEnd.Enabled = True

            '***** テーブル選択チェックリストを使用不可にする *****
            TableSelectDGV.Enabled = False
            ' In revision mode, table selection is frozen and the output name is forced to 前日補正.
            ' Unchecking restores DivideDefaultName1 and discards any name the user typed.
            TableSelectDGV.ForeColor = Color.Gray

            '***** 出力DB名をデフォルト値にする（前日補正） *****
            PrmDBNameTextbox.Text = "前日補正"

            '***** 出力DB名を使用者が変更できないようにする *****
            PrmDBNameTextbox.Enabled = False
        ElseIf ChkRevision.CheckState = CheckState.Unchecked Then
            '***** 処理範囲(開始・終了)の入力欄を使用不可にする *****
            TxtRevisionStart.Enabled = False
            TxtRevisionEnd.Enabled = False

            '***** テーブル選択チェックリストを使用可にする *****
            TableSelectDGV.Enabled = True
            TableSelectDGV.ForeColor = Color.Black

            '***** 出力DB名をデフォルト値にする（開票区） *****
            PrmDBNameTextbox.Text = AppGlobal.System.DivideDefaultName1

            '***** 出力DB名を使用者が変更できるようにする *****
            PrmDBNameTextbox.Enabled = True
        End If
    End Sub

#End Region

#Region " 修正情報を登録します "
    ''' <summary>
    ''' 修正情報を登録します
    ''' </summary>
    ''' <param name="tohyoKu">投票区</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function insertRevisionDB(ByVal tohyoKu As String) As Boolean

        ' Without a created global DB, the method returns False and never touches the MDB
        ' connection.
        If AppGlobal.DB Is Nothing Then
            Return False
        Else

            If Not AppGlobal.DB.IsCreated() Then
                Return False

            End If

        End If

        Dim con As New Constituency
        ' Loads constituency data so GetPollsName can resolve the name stored in 項目2.
        con.GetData(AppGlobal.DB)
        Dim bpKind As DatabaseKind = AppGlobal.DB.GetSettingDatabaseKind(False)
        Dim sql As String
        Dim cmd As OleDbCommand
        Try
            cmd = New OleDbCommand
            ' The insert runs on the MDB connection in mdbDatabase, not on AppGlobal.DB. That
            ' connection must already be open.
            cmd.Connection = mdbDatabase.mConnection

            'SQL文にIDを設定
            'IDは01、項目1に投票区、項目2に名称をセット
            sql = "INSERT INTO 前日補正情報 (ID,項目1,項目2,UpdateTime,UpdateUser) "
            ' OleDb binds ? markers by position. The values must therefore be added in the order
            ' tohyoKu, polls name, user ID. The timestamp is inlined SQL and takes no slot. A
            ' Nothing value becomes an empty string instead of DBNull.
            cmd.Parameters.AddWithValue("@tohyoKu", If(tohyoKu, String.Empty))
            cmd.Parameters.AddWithValue("@pollsName", If(con.GetPollsName(tohyoKu), String.Empty))
            sql &= "VALUES('01',?,?," & AppGlobal.DB.GetServerNowSql(DatabaseKind.MdbJet) & ",?)"
            cmd.Parameters.AddWithValue("@userId", If(AppGlobal.User.UserID, String.Empty))

            ' A timeout of 0 makes the command wait with no time limit.
            cmd.CommandTimeout = 0
            cmd.CommandText = sql
            Dim n As Integer
            n = cmd.ExecuteNonQuery()

        Catch ex As Exception
            ' Any failure is shown to the user and reported as False. Success means only that
            ' ExecuteNonQuery did not throw.
            ShowErrorBox(AppGlobal.User, "作成処理中にエラーが発生しました。", ex)
            Return False
        End Try
        Return True
    End Function
#End Region

#Region " 修正出力パスを登録します "
    ''' <summary>
    ''' 修正出力パスを登録します
    ''' </summary>
    ''' <param name="wPath">出力パス</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function insertRevisionPath(ByVal wPath As String) As Boolean

        If AppGlobal.DB Is Nothing Then
            Return False
        Else

            If Not AppGlobal.DB.IsCreated() Then
                Return False

            End If

        End If

        Dim con As New Constituency
        con.GetData(AppGlobal.DB)
        Dim bpKind As DatabaseKind = AppGlobal.DB.GetSettingDatabaseKind(False)
        Dim sql As String
        Dim cmd As OleDbCommand
        Try
            cmd = New OleDbCommand
            cmd.Connection = mdbDatabase.mConnection

            'SQL文にIDを設定
            'IDは03、項目3に出力パスをセット
            sql = "INSERT INTO 前日補正情報 (ID,項目1,項目2,項目3,UpdateTime,UpdateUser) "
            ' The bound values are the path, then the user ID. This row is ID '03' with empty 項目1
            ' and 項目2, unlike the '01' rows from insertRevisionDB.
            cmd.Parameters.AddWithValue("@path", If(wPath, String.Empty))
            sql &= "VALUES('03','','',?," & AppGlobal.DB.GetServerNowSql(DatabaseKind.MdbJet) & ",?)"
            cmd.Parameters.AddWithValue("@userId", If(AppGlobal.User.UserID, String.Empty))

            cmd.CommandTimeout = 0
            cmd.CommandText = sql
            Dim n As Integer
            n = cmd.ExecuteNonQuery()

        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "作成処理中にエラーが発生しました。", ex)
            Return False
        End Try
        Return True
    End Function
#End Region

#Region " テストフラグを取得します "
    ''' <summary>
    ''' テストフラグを取得します
    ''' </summary>
    ''' <param name="pShowMessage">True:データ取得処理でエラーが発生した場合に
    '''                            エラーメッセージを表示する
    '''                            False:データ取得処理でエラーが発生した場合に
    '''                            例外をスローする</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function GetTestInfo(Optional pShowMessage As Boolean = True) As Integer

        ' With no matching row, the default 0 is returned, which equals CID24_VALUE.HONBAN.
        Dim retValue As Integer = 0
        Dim sql As String = String.Empty

        sql = "SELECT DataI FROM 汎用マスタ"
        sql += " WHERE ID = 'WKU00' AND CodeI = 24;"

        Dim dt As DataTable = Nothing

        Try
            ' This reads through AppGlobal.DB, not the MDB connection used for the revision
            ' inserts.
            dt = AppGlobal.DB.GetDataTable(sql)

            If dt.Rows.Count > 0 Then
                retValue = GetInteger(dt.Rows(0).Item("DataI"))
            End If
        Catch ex As Exception

            If dt IsNot Nothing Then
                dt.Dispose()
                dt = Nothing
            End If

            ' On failure, the result becomes -1 (CID24_VALUE._ERROR) when the error is shown
            ' instead of thrown.
            retValue = CID24_VALUE._ERROR

            If pShowMessage Then
                ShowErrorBox(AppGlobal.User, "当日分割テスト用識別情報の取得中にエラーが発生しました。", ex, sql)
            Else
                ' A bare Throw rethrows the original exception with its stack trace intact.
                Throw
            End If
        End Try

        Return retValue

    End Function
#End Region

#Region " テストフラグを保存します "
    ''' <summary>
    ''' テストフラグを保存します
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SaveTestInfo()

        Dim sql As String = String.Empty

        ' Deleting before inserting keeps at most one WKU00/24 row from this method, however often
        ' it is saved.
        sql = "DELETE FROM 汎用マスタ"
        sql += " WHERE ID = 'WKU00' AND CodeI = 24;"
        sql += "INSERT INTO 汎用マスタ"
        sql += " (ID, CodeI, DataI, UpdateTime, UpdateUser)"
        sql += " VALUES("
        sql += "  'WKU00'"
        sql += " , 24"
        ' The placeholders are swapped textually below. ToString("d") writes the enum's number, so
        ' a checked ChkForTest stores 1 and an unchecked one stores 0.
        sql += " , " + IIf(Me.ChkForTest.Checked,
                           "@test",
                           "@honban").ToString
        sql += " , " + AppGlobal.DB.GetServerNowSql
        ' The user ID is embedded in the SQL text through GetSqlStringValue, not bound as a
        ' parameter.
        sql += " , " + GetSqlStringValue(AppGlobal.User.UserID)
        sql += " );"

        sql = sql.Replace("@test", CID24_VALUE.TEST.ToString("d"))
        sql = sql.Replace("@honban", CID24_VALUE.HONBAN.ToString("d"))

        sqlExecuteUpdate(sql)

    End Sub
#End Region

#Region " 全投票区による出力判定 "
    ''' <summary>
    ''' 選択された投票区が全投票区（ALL or 共通投票所）かを判定し返却する
    ''' </summary>
    ''' <param name="tohyoKu">投票区コード</param>
    ''' <returns>True:全投票区による出力、False:投票区選択による出力</returns>
    ''' <remarks></remarks>
    Private Function isAllOrCommonPolls(ByVal tohyoKu As String) As Boolean
        ' Under Option Compare Text, "all" also matches "ALL". For example, "ALL" returns True, a
        ' code that IsCodeFormat accepts returns True, and any other value returns False.
        If tohyoKu <> "ALL" _
                AndAlso Not CommonPollsInfo.IsCodeFormat(tohyoKu) Then

            Return False
        End If

        Return True
    End Function
#End Region

#End Region

#Region " 列挙型 "
    ''' <summary>
    ''' 当日分割テスト用識別情報の値
    ''' </summary>
    Friend Enum CID24_VALUE As Integer
        ''' <summary>
        ''' _ERROR comes only from GetTestInfo on failure. SaveTestInfo writes only TEST or HONBAN.
        ''' </summary>
        _ERROR = -1
        TEST = 1
        HONBAN = 0
    End Enum
#End Region

End Class
