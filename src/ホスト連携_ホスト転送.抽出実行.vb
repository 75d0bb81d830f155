' Runs the host transfer extraction for this form: it checks the layout settings, builds one
' SELECT over the elector ledger with nested joins for vote, movement, supplementary and
' returned-ticket data, counts the matches, then streams each qualifying row into a text file in
' the chosen encoding. The click handler for the extract button drives that path, and shares
' MySql, mobj転送ファイル, the cancel flag mbln抽出中止 and the progress interval with the helpers here. The
' count query must run before the reader opens, and 処理件数表示 must first be called with a total so
' the progress interval exists before per-row calls. The remaining handlers manage grid editing
' colours, IME mode, row numbers and the front/back extraction toggle. Option Compare Text makes
' every string comparison in this file case-insensitive, including the Tag and code checks.
Option Compare Text

Imports System.IO.Path
Imports ExcelCreator
Imports Mirenia.CDataGrid

Partial Public Class ホスト連携_ホスト転送
    Inherits ホスト連携_Basis

#Region "メンバー"
#End Region

#Region "処理件数表示"

    ''' <summary>
    ''' Shows the running count and, only when a total is passed, resets the progress bar and
    ''' derives how often it redraws. For example, a total of 50000 gives an interval of 250, so the
    ''' bar moves every 250 rows, while 5000 or fewer gives 1, so it moves on every row.
    ''' </summary>
    Private Sub 処理件数表示(ByVal int処理件数 As Integer, Optional ByVal int総件数 As Integer = 0)
        lbl処理件数.Text = int処理件数.ToString()
        lbl処理件数.Refresh()
        If int総件数 <> 0 Then
            If int総件数 > 10000 Then
                ' The / result is rounded when stored into the integer field, so 50100 / 200 =
                ' 250.5 becomes 250 by banker's rounding.
                mintプログレスバー更新件数 = int総件数 / 200
            Else
                mintプログレスバー更新件数 = 1
            End If
            With pgb取込
                .Maximum = int総件数
                .Value = 0
            End With
            ' The loading panel is reparented onto whichever tab is selected so it shows above
            ' that page's controls.
            With pnl読み込み中
                .Top = tabMain.Height \ 2
                .Left = 15
                .Parent = tabMain.TabPages(tabMain.SelectedIndex)
                .BringToFront()
                .Visible = True
            End With
            ' DoEvents lets the form repaint and handle clicks, including the stop button, while
            ' the extraction loop holds the UI thread.
            Application.DoEvents()
        End If
        If int処理件数 Mod mintプログレスバー更新件数 = 0 Then
            With pgb取込
                ' The value is set only while it fits the Maximum, because the bar rejects values
                ' above it.
                If .Maximum >= int処理件数 Then .Value = int処理件数
            End With
            Application.DoEvents()
        End If
    End Sub

#End Region

#Region "文字コード指定取得(Private Function 文字コード指定取得() As Cテキストベース.EncodingEnum)"

    ''' <summary>
    ''' Maps the two combo boxes to an encoding: index 2 is Shift JIS whatever the BOM choice, 0 is
    ''' UTF-16 little-endian, 1 is UTF-16 big-endian and any other index is UTF-8. BOM index 0
    ''' selects the with-BOM variant.
    ''' </summary>
    Private Function 文字コード指定取得() As Cテキストベース.EncodingEnum
        Dim istrBOM有り As Boolean = (cmbBOM.SelectedIndex = 0)
        Select Case cmb文字コード.SelectedIndex
            Case 2
                Return Cテキストベース.EncodingEnum.ShiftJis
            Case 0
                If istrBOM有り = True Then
                    Return Cテキストベース.EncodingEnum.Unicode
                Else
                    Return Cテキストベース.EncodingEnum.Unicode_WithoutBOM
                End If
            Case 1
                If istrBOM有り = True Then
                    Return Cテキストベース.EncodingEnum.UnicodeBigEndian
                Else
                    Return Cテキストベース.EncodingEnum.UnicodeBigEndian_WithoutBOM
                End If
            Case Else
                If istrBOM有り = True Then
                    Return Cテキストベース.EncodingEnum.UTF8
                Else
                    Return Cテキストベース.EncodingEnum.UTF8_WithoutBOM
                End If
        End Select
    End Function

#End Region

    ' 転送設定表示
    Private Sub cmbレイアウト設定_SelectedIndexChanged( _
               ByVal sender As System.Object, _
               ByVal e As System.EventArgs) _
               Handles cmbレイアウト設定.SelectedIndexChanged

        ' Ignored while the combo is disabled, so that filling it in code does not reload the
        ' settings.
        If cmbレイアウト設定.Enabled = False Then
            Exit Sub
        End If
        mstr選択レイアウト番号 = cmbレイアウト設定.SelectedValue.ToString()
        mint選択レイアウトIndex = cmbレイアウト設定.SelectedIndex

        Dim intLayoutIndex As Integer
        Dim strMsg As String

        strMsg = ""
        ' An empty layout number is passed on as index -1 instead of the combo position, so 転送設定表示
        ' gets no layout.
        If mstr選択レイアウト番号 = "" Then
            intLayoutIndex = -1
        Else
            intLayoutIndex = mint選択レイアウトIndex
        End If

        ' 転送設定表示
        転送設定表示(intLayoutIndex)

        cmbレイアウト設定.Focus()

        転送項目設定表示(mstr選択レイアウト番号, strMsg)

    End Sub

    ' セルのいんぷっとがおわた
    Private Sub dgv転送項目_CellEndEdit(ByVal sender As System.Object, _
    ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) _
    Handles dgv転送項目.CellEndEdit
        ' The value is read and written through the class's two-argument default property, indexed
        ' by column and row.
        Dim istrValue As String

        ' 現在編集中のセルからセルの値（文字列）を取得する
        istrValue = Me(e.ColumnIndex, e.RowIndex).Trim
        ' セルの値に応じて処理を行う
        Select Case e.ColumnIndex
            Case GridDefine_kai.ConvCode
                ' A conversion code that fails the check is retried in upper case and written back
                ' only if that passes. Otherwise the typed text stays as it was.
                If 変換区分チェック(istrValue) = False Then
                    istrValue = StrConv(istrValue, VbStrConv.Uppercase)
                    If 変換区分チェック(istrValue) = True Then
                        Me(GridDefine_kai.ConvCode, e.RowIndex) = istrValue
                    End If
                End If
        End Select
    End Sub


#Region "明細セルのクリックイベント（色切替え）"

    Private Sub dgv転送項目_CellEnter( _
                    ByVal sender As Object, _
                    ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) _
    Handles dgv転送項目.CellEnter
        ' The entered cell is tinted green. CellLeave clears the tint again unless the cell
        ' carries the error colour.
        dgv転送項目.CurrentCell.Style.BackColor = Color.LightGreen

        ' IME mode is switched only when the column changes, tracked in mintColumnIndexSave. The
        ' message column gets Hiragana, the listed code, length, position and name columns turn
        ' IME off, and other columns keep the previous mode.
        If mintColumnIndexSave <> e.ColumnIndex Then
            mintColumnIndexSave = e.ColumnIndex
            Select Case e.ColumnIndex
                Case GridDefine_kai.ResultMSG
                    dgv転送項目.ImeMode = Windows.Forms.ImeMode.Hiragana
                Case GridDefine_kai.ConvCode, GridDefine_kai.DispLen, GridDefine_kai.ColumnName, _
                     GridDefine_kai.StartPos, GridDefine_kai.DBValue, _
                     GridDefine_kai.ConcatNo
                    dgv転送項目.ImeMode = Windows.Forms.ImeMode.Off
            End Select
        End If
    End Sub

    'dgv転送項目_CellLeave()
    '機能：明細欄のカーソル色演出
    'IN :sender
    '   :e
    'OUT:なし
    'RET:なし
    Private Sub dgv転送項目_CellLeave( _
                ByVal sender As System.Object, _
                ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) _
                Handles dgv転送項目.CellLeave

        With Me.dgv転送項目.CurrentCell
            ' Cells marked with the error background keep it after focus leaves, so validation
            ' highlights survive navigation.
            If .Style.BackColor <> エラー背景色 Then
                .Style.BackColor = System.Drawing.Color.Empty
            End If
        End With

    End Sub

#End Region

    ' 行ヘッダーへの行No表示
    Private Sub dgv転送項目_CellPainting( _
                ByVal sender As Object, _
                ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) _
                Handles dgv転送項目.CellPainting

        ' Only row header cells (column -1) of real rows are drawn here. The default parts are
        ' painted first, then the 1-based row number is drawn right-aligned in a rectangle shrunk
        ' by 2 pixels, so row index 0 shows "1". Handled stops the grid drawing over it.
        If (e.ColumnIndex < 0) And (e.RowIndex >= 0) Then
            e.Paint(e.ClipBounds, DataGridViewPaintParts.All)
            Dim rect As Rectangle = e.CellBounds
            rect.Inflate(-2, -2)
            TextRenderer.DrawText(e.Graphics, (e.RowIndex + 1).ToString(), _
                                  e.CellStyle.Font, rect, e.CellStyle.ForeColor, _
                                  TextFormatFlags.Right Or TextFormatFlags.VerticalCenter)
            e.Handled = True
        End If

    End Sub

#Region "データグリッドビュー−DefaultValuesNeeded"

    Private Sub dgv転送項目_DefaultValuesNeeded( _
    ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) _
    Handles dgv転送項目.DefaultValuesNeeded
        With e
            ' New rows start 30 pixels high.
            .Row.Height = 30
        End With
    End Sub

#End Region

#Region "抽出実処理"

#Region "DBオブジェクト"

    ''' <summary>
    ''' "S" creates a SQL Server object and "J" a Jet object, each with its own connection string.
    ''' Any other code leaves mobjAdoDB as it was.
    ''' </summary>
    Private Sub 接続AdoDB(ByVal strDbType As String)

        Select Case strDbType
            Case "S"
                mobjAdoDB = New CDB_SqlServer
                mobjAdoDB.MyConnection.ConnectionString = DB.GetConnectionStringSql(-1).ConnectionString
            Case "J"
                mobjAdoDB = New CDB_Jet
                mobjAdoDB.MyConnection.ConnectionString = DB.GetConnectionStringMdb(0, False).ConnectionString
        End Select
        With mobjAdoDB
        End With
    End Sub

#End Region

    Private Sub dgv転送項目_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgv転送項目.KeyDown

    End Sub

    Private Sub dgv転送項目_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles dgv転送項目.KeyPress
    End Sub

    ''' <summary>
    ''' Blanks every cell of every row without removing rows.
    ''' </summary>
    Public Sub 一覧全行クリア()
        Dim idxRow As Integer
        With dgv転送項目
            For idxRow = 0 To .RowCount - 1
                一覧１行クリア(idxRow)
            Next
        End With
    End Sub

    ''' <summary>
    ''' Sets each cell of the given row to an empty string, so intRow must be a valid row index.
    ''' </summary>
    Public Sub 一覧１行クリア(ByVal intRow As Integer)

        Dim idxCell As Integer
        With dgv転送項目.Rows(intRow)
            For idxCell = 0 To .Cells.Count - 1
                .Cells(idxCell).Value = ""
            Next
        End With
    End Sub

#End Region

#Region "イベントプロシージャー"

#Region "　【修了】ボタン押下時の処理"

    Private Sub cmd戻る_Click( _
            ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles cmd戻る.Click

        ' Closing goes ahead directly when no setting has changed. After a change it goes ahead
        ' only if the user confirms leaving without saving.
        Dim bln終了OK As Boolean = True

        If bln設定変更 = True Then
            If ShowQuestionBox(Me, "設定登録をしないで終了しますか？", True) = False Then
                bln終了OK = False
            End If
        End If
        If bln終了OK = True Then
            Me.Close()
        End If
    End Sub

#End Region

    Private Sub ホスト連携_ホスト転送_KeyDown( _
                ByVal sender As Object, _
                ByVal e As System.Windows.Forms.KeyEventArgs) _
                Handles Me.KeyDown
        ' Ctrl+U toggles between front and back extraction.
        If e.Control = True AndAlso e.KeyCode = Keys.U Then
            ' 表裏抽出切替え
            抽出状態切り替え()
        End If
    End Sub

    Private Function Is裏抽出() As Boolean
        ' The panel's Tag holds the current mode. 抽出状態設定 keeps it in step with the button caption
        ' and the panel's visibility.
        Return (pnl裏抽出条件.Tag.ToString() = "裏")
    End Function

    Private Sub 抽出状態切り替え()
        If Is裏抽出() = True Then
            抽出状態設定(False)
        Else
            抽出状態設定(True)
        End If
    End Sub

    Private Sub 抽出状態設定(ByVal Is裏抽出 As Boolean)
        If Is裏抽出 = True Then
            ' Back mode shows the extra condition panel, and its conditions are appended to the
            ' WHERE clause by the extract button.
            cmd抽出実行.Text = "　裏　抽出実行"
            pnl裏抽出条件.Visible = True
            pnl裏抽出条件.Tag = "裏"
        Else
            cmd抽出実行.Text = "抽出実行"
            pnl裏抽出条件.Visible = False
            pnl裏抽出条件.Tag = "表"
        End If
    End Sub

    Private Sub ホスト連携_ホスト転送_KeyUp( _
                ByVal sender As Object, _
                ByVal e As System.Windows.Forms.KeyEventArgs) _
                Handles Me.KeyUp
    End Sub

#Region "項目コントロールイベント"

#Region "連結ファイル"

#Region "txt連結ファイル_Enter"
    'txt連結ファイル_Enter
    Private Sub txt連結ファイル_Enter( _
                ByVal sender As Object, _
                ByVal e As System.EventArgs) _
                Handles txt連結ファイル.Enter

        Set_On(txt連結ファイル)

    End Sub
#End Region

#Region "txt連結ファイル_Leave"
    'txt連結ファイル_Leave
    Private Sub txt連結ファイル_Leave( _
                ByVal sender As Object, _
                ByVal e As System.EventArgs) _
                Handles txt連結ファイル.Leave

        Set_Off(txt連結ファイル)

        ' The join start button is enabled once a join file name is present. Leaving the box empty
        ' does not disable it here.
        If txt連結ファイル.Text <> "" Then
            cmd連結開始.Enabled = True
        End If

    End Sub
#End Region

#Region "txt連結ファイル_TextChanged"
    'txt連結ファイル_TextChanged
    Private Sub txt連結ファイル_TextChanged( _
                ByVal sender As Object, _
                ByVal e As System.EventArgs) _
                Handles txt連結ファイル.TextChanged

    End Sub
#End Region

#End Region

#Region "出力ファイル"

#Region "txt出力ファイル_Enter"
    'txt出力ファイル_Enter
    Private Sub txt出力ファイル_Enter( _
                ByVal sender As Object, _
                ByVal e As System.EventArgs) _
                Handles txt出力ファイル.Enter

        Set_On(txt出力ファイル)

    End Sub
#End Region

#Region "txt出力ファイル_Leave"
    'txt出力ファイル_Leave
    Private Sub txt出力ファイル_Leave( _
                ByVal sender As Object, _
                ByVal e As System.EventArgs) _
                Handles txt出力ファイル.Leave

        Set_Off(txt出力ファイル)

    End Sub
#End Region

#Region "txt出力ファイル_TextChanged"
    'txt出力ファイル_TextChanged
    Private Sub txt出力ファイル_TextChanged( _
                ByVal sender As Object, _
                ByVal e As System.EventArgs) _
                Handles txt出力ファイル.TextChanged

    End Sub
#End Region


#End Region

#Region "日付条件(台帳)"

#Region "txt日付条件_台帳_Enter"
    'txt日付条件_台帳_Enter
    Private Sub txt日付条件_台帳_Enter( _
                ByVal sender As Object, _
                ByVal e As System.EventArgs) _
                Handles txt日付条件_台帳.Enter

        Set_On(txt日付条件_台帳)

    End Sub
#End Region

#Region "txt日付条件_台帳_Leave"
    'txt日付条件_台帳_Leave
    Private Sub txt日付条件_台帳_Leave( _
                ByVal sender As Object, _
                ByVal e As System.EventArgs) _
                Handles txt日付条件_台帳.Leave

        Set_Off(txt日付条件_台帳)

    End Sub
#End Region

#Region "txt日付条件_台帳_KeyUp"
    'txt日付条件_台帳_KeyUp
    Private Sub txt日付条件_台帳_KeyUp( _
                ByVal sender As Object, _
                ByVal e As System.Windows.Forms.KeyEventArgs) _
                Handles txt日付条件_台帳.KeyUp


    End Sub
#End Region

#End Region

#Region "日付条件(投票)"

#Region "txt日付条件_投票_Enter"
    'txt日付条件_投票_Enter
    Private Sub txt日付条件_投票_Enter( _
                ByVal sender As Object, _
                ByVal e As System.EventArgs) _
                Handles txt日付条件_投票.Enter

        Set_On(txt日付条件_投票)

    End Sub
#End Region

#Region "txt日付条件_投票_Leave"
    'txt日付条件_投票_Leave
    Private Sub txt日付条件_投票_Leave( _
                ByVal sender As Object, _
                ByVal e As System.EventArgs) _
                Handles txt日付条件_投票.Leave

        Set_Off(txt日付条件_投票)

    End Sub
#End Region

#Region "txt日付条件_投票_KeyUp"
    'txt日付条件_投票_KeyUp
    Private Sub txt日付条件_投票_KeyUp( _
                ByVal sender As Object, _
                ByVal e As System.Windows.Forms.KeyEventArgs) _
                Handles txt日付条件_投票.KeyUp

        If e.KeyCode = Keys.Enter Then

        End If

    End Sub
#End Region

#End Region

#End Region

    Private Sub cmd抽出中止_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd抽出中止.Click
        ' Only raises the flag. The extraction loop checks it after each row, and DoEvents in
        ' 処理件数表示 lets this click be processed during the loop.
        mbln抽出中止 = True
    End Sub

    Private Sub cmd抽出実行_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd抽出実行.Click
        ' 登録内容チェック
        Dim strMsg As String = ""
        Dim blnNoErro As Boolean
        ' The layout settings are checked first, and a failure there switches to the first tab.
        ' The grid rows are checked only when the settings pass, so a single message is shown.
        blnNoErro = 転送設定入力チェック(strMsg, False)
        If blnNoErro = False Then
            tabMain.SelectedIndex = 0
        Else
            blnNoErro = 一覧入力チェック(strMsg)
        End If
        If blnNoErro = False Then
            ShowErrorBox(User, strMsg)
            Exit Sub
        End If

        With lbl処理件数
            .Text = ""
        End With
        If ShowQuestionBox(Me, "抽出処理を実行します。", True) = False Then
            Exit Sub
        End If

        ' Records the time of this run.
        mdat抽出実行日 = DateTime.Now()
        Dim istSetting As New Cホスト転送管理.st転送設定
        Dim stTrans() As Cホスト転送管理.st転送項目 = Nothing
        Dim idxField As Integer
        Dim intJoinCount As Integer = 0
        Dim strExec名簿 As String = ""
        Dim str異動テーブル抽出 As String = ""
        転送設定内容取得(istSetting, stTrans)

        Dim str選挙人台帳選挙Join As String = ""
        ' Movement data is joined only when requested. fTime keeps DateTime's default value unless
        ' the ledger condition is "2", in which case the condition date is used. str異動テーブル抽出 and
        ' intJoinCount are handed to the join builder along with it.
        If istSetting.Is異動情報抽出 = True Then
            Dim fTime As DateTime = New DateTime()
            If istSetting.選挙人台帳抽出条件 = "2" Then
                fTime = istSetting.選挙人台帳抽出条件日dat
            End If
            str選挙人台帳選挙Join = 全異動データJoin(str異動テーブル抽出, fTime, intJoinCount)
        End If

        ' blnExec_投票 is true only for vote condition "1". blnExec_選挙人 is fixed to True in this
        ' method.
        Dim blnExec_投票 As Boolean = istSetting.投票台帳抽出条件 = "1"
        Dim blnExec_選挙人 As Boolean = True
        Dim str選挙人台帳SelectSQL As String = ""
        Dim blnExec_個人只有 As Boolean = False
        Dim blnExec_補正有り As Boolean = False
        Dim str選挙Join As String = ""
        Dim strID名称 As String
        If istSetting.Is投票台帳抽出 = True Then
            ' Individual-only mode applies when vote data is combined with elector or movement
            ' data and the extraction form is "1". In that mode the elector condition is ORed with
            ' the vote condition instead of ANDed, and a row is written if either side matched.
            If istSetting.Is選挙人台帳抽出 = True OrElse istSetting.Is異動情報抽出 = True Then
                If istSetting.抽出形式 = "1" Then
                    blnExec_個人只有 = True
                End If
            End If
            ' Each flagged election adds one join closed by ")" and one to the join count. When
            ' Is選挙番号０ is set, every flagged entry uses mstr全選挙抽出 as its alias instead of its own
            ' ID.
            For idxID As Integer = 0 To istSetting.選挙ID.Length - 1
                If istSetting.選挙ID抽出フラグ(idxID) = True Then
                    strID名称 = istSetting.選挙ID(idxID)
                    If istSetting.Is選挙番号０ = True Then
                        strID名称 = mstr全選挙抽出
                    End If
                    str選挙Join = str選挙Join & 投票データJoin( _
                        blnExec_選挙人, strID名称, blnExec_投票, istSetting)
                    str選挙Join = str選挙Join & ")"
                    intJoinCount += 1
                End If
            Next
        End If

        ' The select list starts with all ledger columns, then adds supplementary,
        ' returned-ticket, movement and user-defined columns in that order.
        MySql = "SELECT s.*"
        If istSetting.Is付帯情報抽出 = True Then
            MySql = MySql & "," & 付帯情報Sql(True)
            intJoinCount += 1
        End If
        If istSetting.Is入場券返送情報抽出 = True Then
            MySql = MySql & "," & 入場券返送情報Sql(True)
            intJoinCount += 1
        End If
        If str異動テーブル抽出 <> "" Then
            MySql = MySql & "," & str異動テーブル抽出
        End If
        If istSetting.抽出列 <> "" Then
            MySql = MySql & "," & istSetting.抽出列
        End If
        ' Joins are nested in the Jet/Access style: one opening parenthesis per counted join, each
        ' closed right after that join. For example, supplementary data plus one election gives a
        ' count of 2, so the clause reads "FROM ((選挙人台帳 AS s <supplementary join>) <election
        ' join>)".
        Dim str結合カッコ As New String("("c, intJoinCount)
        MySql = MySql & " FROM " & str結合カッコ & "選挙人台帳 AS s"
        If istSetting.Is付帯情報抽出 = True Then
            MySql = MySql & 付帯情報Sql(False)
            MySql = MySql & ")"
        End If
        If istSetting.Is入場券返送情報抽出 = True Then
            MySql = MySql & 入場券返送情報Sql(False)
            MySql = MySql & ")"
        End If
        If istSetting.Is異動情報抽出 = True Then
            MySql = MySql & str選挙人台帳選挙Join
        End If
        MySql = MySql & str選挙Join
        ' Every query is limited to the current register type and execution date.
        MySql = MySql & " WHERE"
        MySql = MySql & " s.名簿区分 = " & GetSqlStringValue(mstr名簿区分)
        MySql = MySql & " AND s.執行日 = " & GetSqlDayValue(mdat執行日)

        If istSetting.Is選挙人台帳抽出 = True Then
            ' Correction registrations are excluded when 補正登録分 is "1". Condition codes 1, 2, 4, 5
            ' and 9 build the elector filter, and any other code leaves it empty.
            If istSetting.補正登録分 = "1" Then
                MySql = MySql & " AND " & 補正登録分除外条件()
            End If
            Select Case istSetting.選挙人台帳抽出条件
                Case "1"    ' 修正有り
                    str選挙人台帳SelectSQL &= 修正日あり条件(istSetting.選挙人台帳抽出条件日dat)
                Case "2"    ' 異動有り
                    str選挙人台帳SelectSQL &= 異動データあり条件(istSetting.選挙人台帳抽出条件日dat)
                Case "4"    ' 修正or異動有り
                    str選挙人台帳SelectSQL &= "( " & 修正日あり条件(istSetting.選挙人台帳抽出条件日dat)
                    str選挙人台帳SelectSQL &= " OR "
                    str選挙人台帳SelectSQL &= 異動データあり条件(istSetting.選挙人台帳抽出条件日dat) & ")"
                Case "5"    ' 異動or返戻有り
                    str選挙人台帳SelectSQL &= "( " & 異動データあり条件(istSetting.選挙人台帳抽出条件日dat)
                    str選挙人台帳SelectSQL &= " OR "
                    str選挙人台帳SelectSQL &= 返戻データあり条件() & ")"
                Case "9"    ' 全てなし（新規のみ）
                    str選挙人台帳SelectSQL &= "( " & 修正日なし条件(istSetting.選挙人台帳抽出条件日dat)
                    str選挙人台帳SelectSQL &= " AND "
                    str選挙人台帳SelectSQL &= 異動データなし条件(istSetting.選挙人台帳抽出条件日dat) & ")"
            End Select
            ' In individual-only mode the elector filter is held back and used inside the vote OR
            ' group below.
            If str選挙人台帳SelectSQL <> "" AndAlso blnExec_個人只有 = False Then
                MySql = MySql & " AND " & str選挙人台帳SelectSQL
            End If
        End If

        ' Vote condition "9" selects people with no vote data. Otherwise, for vote extraction in
        ' any form but "2", a row must have a match in at least one flagged election. For example,
        ' flagged IDs A and B add " AND (tA.個人番号 IS NOT NULL OR tB.個人番号 IS NOT NULL )".
        If istSetting.投票台帳抽出条件 = "9" Then
            MySql = MySql & " AND " & 投票データなし条件()
        ElseIf istSetting.Is投票台帳抽出 = True AndAlso istSetting.抽出形式 <> "2" Then
            MySql = MySql & " AND ("
            Dim blnOR As Boolean = False
            Dim strTarget投票選挙ID As String
            For idxID As Integer = 0 To istSetting.選挙ID.Length - 1
                If istSetting.選挙ID抽出フラグ(idxID) = True Then
                    If blnOR = True Then
                        MySql = MySql & " OR "
                    End If
                    strTarget投票選挙ID = istSetting.選挙ID(idxID)
                    If istSetting.Is選挙番号０ = True Then
                        strTarget投票選挙ID = mstr全選挙抽出
                    End If
                    MySql = MySql & "t" & strTarget投票選挙ID & ".個人番号 IS NOT NULL"
                    blnOR = True
                End If
            Next
            ' Individual-only mode widens the group with the elector filter, or with any ledger
            ' person when that filter is empty.
            If blnExec_個人只有 = True Then
                If str選挙人台帳SelectSQL <> "" Then
                    MySql = MySql & " OR " & str選挙人台帳SelectSQL
                Else
                    MySql = MySql & " OR s.個人番号 IS NOT NULL"
                End If
            End If
            MySql = MySql & " )"
        End If
        If Is裏抽出() = True Then
            MySql = MySql & 裏抽出条件(mdat執行日)
        End If

        Dim intTargetCount As Integer
        Dim intWriteLine As Integer = 0

        ' 転送ファイルの削除
        Try
            ' Any old transfer file is deleted first. A failure stops the run before the database
            ' is queried.
            If Dir(istSetting.転送ファイル) <> "" Then
                Kill(istSetting.転送ファイル)
            End If
        Catch ex As Exception
            ShowErrorBox(User, "転送ファイルの削除でエラーが発生しました。", ex)
            Exit Sub
        End Try

        Dim mex As MessageDialogErrorException = Nothing
        Dim strMsgDef As String = ""
        Dim rdr As Common.DbDataReader = Nothing

        Dim strLogMsg As String = ""
        マウスポインタ設定(True)

        ' The cancel flag is reset and the controls are locked before the long run starts.
        ' ボタン設定(True) at the end unlocks them on every path that reaches it.
        mbln抽出中止 = False
        ボタン設定(False)
        Me.Refresh()
        strLogMsg = Now.ToLongTimeString

        ' 件数抽出
        intTargetCount = 抽出件数取得(MySql)
        strLogMsg = strLogMsg & vbNewLine & Now.ToLongTimeString & " 件数抽出終了"

        If intTargetCount > 0 Then

            ' 台帳一覧データ抽出
            MySql = MySql & 抽出順設定()

            ' 台帳一覧データ抽出
            If mobjホスト転送管理.転送データ抽出(MySql, rdr) = False Then
                マウスポインタ設定(False)
                ShowErrorBox(User, "抽出でエラーが発生しました。", mobjホスト転送管理.発生例外, mobjホスト転送管理.実行SQL)
            Else
                strLogMsg = strLogMsg & vbNewLine & Now.ToLongTimeString & " データ抽出終了"
                mobj転送ファイル = New Cテキスト作成
                ' If the file cannot be opened, the message is kept for later and the reader is
                ' closed at once, because the write loop will not run.
                If mobj転送ファイル.Open(istSetting.転送ファイル, 文字コード指定取得) = False Then
                    strMsgDef = "転送ファイルのＯＰＥＮでエラーが発生しました。"
                    strMsgDef = strMsgDef & vbNewLine & vbNewLine & mobj転送ファイル.エラー内容
                    rdr.Close()
                Else
                    With cmd抽出中止
                        ' The stop button takes the extract button's place while rows are written.
                        .Location = cmd抽出実行.Location
                        .Visible = True
                    End With
                    cmd抽出実行.Visible = False
                    cmd転送ﾌｧｲﾙ結合.Visible = False
                    処理件数表示(intWriteLine, intTargetCount)
                    Me.Refresh()
                    intWriteLine = 0
                    ' 台帳データを１件ずつ獲得してループ
                    With rdr
                        Dim strTextRec As String = ""
                        Dim strSep As String
                        Dim strText As String = ""
                        Dim blnWrite選挙人 As Boolean
                        Dim blnWrite異動 As Boolean
                        Dim blnWrite投票 As Boolean
                        Dim blnWrite行 As Boolean
                        Dim blnKettei As Boolean
                        Try
                            Do While (.Read())
                                strSep = ""
                                strTextRec = ""
                                blnWrite異動 = False
                                ' Each row starts as an elector row. Ledger condition "2" turns it
                                ' into a movement row instead, and the vote flag starts false only
                                ' when vote data is extracted. Tstr receives these flags, and the
                                ' write decision below reads them after every field is processed.
                                blnWrite選挙人 = True
                                If istSetting.Is異動情報抽出 = True OrElse istSetting.Is選挙人台帳抽出 = True Then
                                    If istSetting.選挙人台帳抽出条件 = "2" Then
                                        blnWrite異動 = True
                                        blnWrite選挙人 = False
                                    End If
                                End If
                                blnWrite投票 = If(istSetting.Is投票台帳抽出 = True, False, True)

                                blnKettei = False
                                strText = ""
                                ' For CSV output, a comma goes before each field after the first
                                ' one emitted. With Is最終項目改行 set, the last two fields get no
                                ' separator.
                                For idxField = 0 To stTrans.Length - 1
                                    If istSetting.ファイル形式 = "1" Then   ' CSV
                                        If blnKettei = True Then ' CSV時の初期セパレータ
                                            strSep = ","
                                        Else
                                            ' 1項目目の前には付けない
                                        End If
                                        If idxField >= stTrans.Length - 2 Then
                                            If istSetting.Is最終項目改行 = True Then
                                                ' CSVタイプ（ダブルコーツ）なら最終項目は１つ前にセパレータ（，）を付与し、改行する
                                                strSep = ""
                                            End If
                                        End If
                                    End If
                                    Dim Is転送項目指定接続 As Boolean = False
                                    Dim is次転送項目連結 As Boolean = False
                                    ' When the next field has a join width of 1 or more, this
                                    ' field's text is not emitted yet. It stays in strText and is
                                    ' passed into the next Tstr call. For example, if field 3 has
                                    ' a join width of 2, field 2's text reaches Tstr with field 3
                                    ' and both are appended once, after field 3. A TJ conversion
                                    ' code on the next field also marks the join as specified.
                                    If idxField < stTrans.Length - 1 Then
                                        If stTrans(idxField + 1).結合桁数Int >= 1 Then
                                            is次転送項目連結 = True
                                            If stTrans(idxField + 1).変換区分 = mstr変換区分_TJ Then
                                                Is転送項目指定接続 = True
                                            End If
                                        End If
                                    End If
                                    strText = Tstr(stTrans(idxField), rdr, blnWrite異動, blnWrite選挙人, blnWrite投票, Is転送項目指定接続, strText)
                                    If is次転送項目連結 = False Then
                                        strTextRec = strTextRec & strSep & strText
                                        strText = ""
                                        blnKettei = True
                                    End If

                                Next
                                ' With form "0", ledger condition "9" writes every row, and other
                                ' conditions need both the elector and vote flags. Other forms
                                ' need only the elector flag. Individual-only mode writes a row
                                ' when either flag is set.
                                blnWrite行 = False
                                If blnExec_個人只有 = False Then
                                    If istSetting.抽出形式 = "0" Then
                                        If istSetting.選挙人台帳抽出条件 = "9" Then
                                            blnWrite行 = True
                                        Else
                                            If blnWrite選挙人 = True Then
                                                ' 選挙人台帳データがあれば出力
                                                If blnWrite投票 = True Then
                                                    blnWrite行 = True
                                                End If
                                            End If
                                        End If
                                    Else
                                        If blnWrite選挙人 = True Then
                                            ' 選挙人台帳条件が無し、なら全件抽出
                                            blnWrite行 = True
                                        End If
                                    End If
                                Else
                                    If blnWrite選挙人 = True OrElse _
                                       blnWrite投票 = True Then
                                        blnWrite行 = True
                                    End If
                                End If
                                If blnWrite行 = True Then
                                    mobj転送ファイル.テキスト１行出力(strTextRec, False)
                                    intWriteLine += 1
                                    処理件数表示(intWriteLine)
                                    ' A timing entry is added to the log text every 10000 written
                                    ' lines.
                                    If intWriteLine Mod 10000 = 0 Then
                                        strLogMsg = strLogMsg & vbNewLine & Now.ToLongTimeString & " データ出力終了 " & intWriteLine.ToString
                                    End If
                                End If
                                ' Cancelling keeps the lines already written. The reader and file
                                ' are still closed, and the usual end message follows.
                                If mbln抽出中止 = True Then
                                    cmd抽出中止.Visible = False
                                    Exit Do
                                End If
                            Loop
                        Catch mx As MessageDialogErrorException
                            mex = mx
                        Catch ex As Exception
                            mex = New ExceptionDbSelect(ex.Message, ex)
                        Finally
                            strLogMsg = strLogMsg & vbNewLine & Now.ToLongTimeString & " データ出力終了 " & intWriteLine.ToString
                            .Close()
                            strLogMsg = strLogMsg & vbNewLine & Now.ToLongTimeString & " データCLOSE終了 "
                        End Try
                    End With
                    ' テキストファイルのクローズ
                    mobj転送ファイル.Close()
                    strLogMsg = strLogMsg & vbNewLine & Now.ToLongTimeString & " 転送ファイルCLOSE終了 "
                End If

                マウスポインタ設定(False)

                ' The loop error is shown first, then the file-open error, and the completion
                ' message only when neither occurred.
                pnl読み込み中.Visible = False
                If Not mex Is Nothing Then
                    ShowErrorBox(User, "転送データの抽出でエラーが発生しました。", mex)
                Else
                    If strMsgDef <> "" Then
                        ShowErrorBox(User, strMsgDef)
                    Else
                        ShowInformationBox(Me, "抽出処理を終了いたしました。")
                    End If
                End If
            End If
        End If
        ボタン設定(True)
        cmd抽出実行.Visible = True
        cmd転送ﾌｧｲﾙ結合.Visible = True
        cmd抽出中止.Visible = False
    End Sub
#Region "ボタン設定"

    ''' <summary>
    ''' Enables or disables, as one group, every button, panel and list the user could change during
    ''' an extraction.
    ''' </summary>
    Private Sub ボタン設定(ByVal bln有効 As Boolean)
        cmd参照.Enabled = bln有効
        cmd転送ﾌｧｲﾙ表示.Enabled = bln有効
        cmd設定更新.Enabled = bln有効
        chk別名保存.Enabled = bln有効
        cmd設定削除.Enabled = bln有効
        cmd行削除.Enabled = bln有効
        cmd行追加.Enabled = bln有効
        cmd行挿入.Enabled = bln有効
        cmd抽出実行.Enabled = bln有効
        cmd転送ﾌｧｲﾙ結合.Enabled = bln有効
        cmd戻る.Enabled = bln有効
        pnl基本抽出条件_選挙人台帳.Enabled = bln有効
        pnlレイアウト設定.Enabled = bln有効
        pnl執行日.Enabled = bln有効
        pnl抽出条件.Enabled = bln有効
        pnl転送ファイル.Enabled = bln有効
        lst変換区分.Enabled = bln有効
        tab台帳.Enabled = bln有効
    End Sub

#End Region

    ''' <summary>
    ''' Wraps the full extraction SQL as a subquery and counts it. Starting from "-1", the result
    ''' stays -1 when the query or the read fails, and a count of 0 shows the no-data message before
    ''' returning.
    ''' </summary>
    Private Function 抽出件数取得(ByVal str抽出Sql As String) As Integer
        Dim rdr As Common.DbDataReader
        Dim mexDbSelect As MessageDialogErrorException = Nothing
        Dim strTargetCount As String
        rdr = Nothing
        strTargetCount = "-1"
        ' The alias cnt is required because the database needs a name for a subquery used in FROM.
        Dim str抽出件数SQL As String = "SELECT COUNT(*) AS 件数 FROM (" & str抽出Sql & ") AS cnt"
        If mobjホスト転送管理.転送データ抽出(str抽出件数SQL, rdr) = False Then
            マウスポインタ設定(False)
            ShowErrorBox(User, "転送件数抽出でエラーが発生しました。", mobjホスト転送管理.発生例外, mobjホスト転送管理.実行SQL)
        Else
            Try
                If rdr.Read() = True Then
                    strTargetCount = CDB.NullToSpace(rdr("件数")).ToString
                End If
            Catch mdbs As MessageDialogErrorException
                mexDbSelect = mdbs
            Catch ex As Exception
                mexDbSelect = New ExceptionDbSelect(ex.Message, ex)
            Finally
                ' The reader is closed in Finally, so it is released even when reading the count
                ' throws.
                rdr.Close()
            End Try
            If Not mexDbSelect Is Nothing Then
                マウスポインタ設定(False)

                ShowErrorBox(User, "転送件数データの取得でエラーが発生しました。", mexDbSelect)
            End If
        End If

        If strTargetCount = "0" Then
            マウスポインタ設定(False)
            ShowInformationBox(Me, "指定条件に該当するデータはありません")
        End If
        Return CInt(strTargetCount)
    End Function

#End Region

    ''' <summary>
    ''' Looks up the transfer item among the movement reasons by name. On the first match it sets
    ''' the row's conversion code to "TF" and its column name to that reason's code. If nothing
    ''' matches, the row is left unchanged.
    ''' </summary>
    Private Sub 異動事由項目設定(ByVal str転送項目 As String, ByVal intRow As Integer)

        For idxKaiin As Integer = 0 To mobj異動事由.Length - 1
            With mobj異動事由(idxKaiin)
                If .str異動事由名 = str転送項目 Then
                    Me(GridDefine_kai.ConvCode, intRow) = "TF"
                    Me(GridDefine_kai.ColumnName, intRow) = .str異動事由コード
                    Exit For
                End If
            End With
        Next

    End Sub
End Class
