' Maintains the list of special symbols stored in the general master table under one fixed ID, one
' symbol per grid row. Shown loads the rows into mobj外字記号, copies them to the grid and runs the
' input check. Each finished edit reruns that check, which rebuilds mobj外字記号 from the grid's
' non-blank cells and marks duplicates. The update button saves only when there are no duplicates:
' it deletes every row for the ID and inserts the array again, numbered in grid order. Option
' Compare Text makes the string comparisons here, including the duplicate test, ignore case.
Option Compare Text
Option Strict On

Imports System.Data.Common

#Region "log"
'==============================================================================
'
' [ 外字特定記号.vb ]
'
' 機能      : 外字特定記号マスタメンテナンスフォーム
' 処理概要  : 外字特定記号マスタメンテナンスフォームのクラスファイル
' 戻り値    : なし
'
'------------------------------------------------------------------------------
' 初版      : 2014年10月30日
'==============================================================================
#End Region

Public Class ホスト連携_外字特定記号

#Region "変数定義"
#Region "色定義（プライベート変数）"

#Region "GridView用"
    ''' <summary>
    ''' Background for the error text box when the check finds duplicates; Color.Empty in 正常背景色
    ''' makes styles fall back to the grid or control default.
    ''' </summary>
    Private エラー背景色 As Color = Color.FromArgb(255, 192, 192)
    Private 正常背景色 As Color = Color.Empty
    ''' <summary>
    ''' Background of a symbol cell that holds a non-blank value after a user edit.
    ''' </summary>
    Private 背景色_修正 As Color = Color.PaleGreen
    Private 文字色_正常 As Color = Color.Black
    Private 文字色_エラー As Color = Color.Red
#End Region

#End Region

#Region "列挙型定義"
    ''' <summary>
    ''' Every member is 0; 特定記号 names the grid's only data column, which other code also reaches
    ''' with the literal 0.
    ''' </summary>
    Private Enum col As Integer
        特定記号 = 0

        表示開始列 = 0
        表示終了列 = 0
    End Enum
#End Region

#Region "構造体定義（プライベート）"
    ''' <summary>
    ''' 連番 stays 0 after loading and is set to the 1-based array position only while saving, where
    ''' it becomes CodeI.
    ''' </summary>
    Private Structure st外字記号
        Friend 連番 As Integer
        Friend 外字記号 As String
    End Structure
#End Region

#Region "定数定義（プライベート）"

#Region "DBレイアウト定数"
    ''' <summary>
    ''' ID value shared by the select, delete and insert statements, so all three work on the same
    ''' set of rows.
    ''' </summary>
    Private Const 汎用マスタID_外字特定記号 As String = "HGK00"
#End Region

#End Region

#Region "構造体配列定義（プライベート）"
    ''' <summary>
    ''' Starts as an empty array (upper bound -1). Filled by loading, then replaced by each input
    ''' check, so after the first check it mirrors the grid's non-blank cells in row order.
    ''' </summary>
    Private mobj外字記号(-1) As st外字記号
#End Region

#Region "変数定義（プライベート）"
    ''' <summary>
    ''' Set by user edits to a cell; cleared at the end of Shown and after a successful save; read
    ''' by the back button.
    ''' </summary>
    Private mbln設定変更 As Boolean = False
    ''' <summary>
    ''' Becomes True only after a successful save and stays True, so a caller can tell through
    ''' Isマスタ更新 that the master changed.
    ''' </summary>
    Private mblnマスタ更新 As Boolean = False
#End Region

#Region "変数定義（パブリック用更新判別）"
    Friend ReadOnly Property Isマスタ更新 As Boolean
        Get
            Return mblnマスタ更新
        End Get
    End Property
    ''' <summary>
    ''' Returns a new array of the symbols in the order held by mobj外字記号, which reflects the last
    ''' input check rather than any later grid edit.
    ''' </summary>
    Friend ReadOnly Property 特定記号データ() As String()
        Get
            Dim str特定記号(-1) As String

            ReDim str特定記号(mobj外字記号.Length - 1)

            For i = 0 To mobj外字記号.Length - 1
                str特定記号(i) = mobj外字記号(i).外字記号
            Next
            Return str特定記号
        End Get
    End Property

#Region "プロパティ定義（パブリック）"
    ''' <summary>
    ''' A cell whose value is Nothing reads as "", so callers can compare with "" directly. The
    ''' setter writes the value straight into the cell, which raises CellValueChanged.
    ''' </summary>
    Private Property 一覧データ(ByVal intCol As Integer, ByVal intRow As Integer) As String
        Get
            Dim str一覧データ As Object
            str一覧データ = Me.dgv外字特定記号マスタ.Item(intCol, intRow).Value
            If str一覧データ Is Nothing Then str一覧データ = ""
            Return str一覧データ.ToString
        End Get
        Set(ByVal value As String)
            Me.dgv外字特定記号マスタ.Item(intCol, intRow).Value = value
        End Set
    End Property
#End Region

#End Region

#End Region

#Region "サブルーチン"

    ''' <summary>
    ''' Sets the selection colour too, so a selected cell keeps the same background.
    ''' </summary>
    Private Sub 一覧背景色(ByVal intCol As Integer, _
                       ByVal intRow As Integer, _
                       ByVal w背景色 As Color)
        With Me.dgv外字特定記号マスタ.Item(intCol, intRow).Style
            .BackColor = w背景色
            .SelectionBackColor = w背景色
        End With
    End Sub

    Private Sub 一覧文字色(ByVal intCol As Integer, _
                       ByVal intRow As Integer, _
                       ByVal w文字色 As Color)
        With Me.dgv外字特定記号マスタ.Item(intCol, intRow)
            With .Style
                .ForeColor = w文字色
                .SelectionForeColor = w文字色
            End With
        End With
    End Sub

    ''' <summary>
    ''' The grid and both buttons stay disabled until Shown finishes loading; the grid starts with
    ''' 10 blank rows and a count of 0.
    ''' </summary>
    Private Sub ホスト連携_外字特定記号_Load(sender As Object, _
                                  e As System.EventArgs) Handles MyBase.Load

        '共通エラーボックス初期化
        InitializeErrorBox(Me, AppGlobal.System)
        Me.cmd更新.Enabled = False
        Me.cmd戻る.Enabled = False
        Me.dgv外字特定記号マスタ.Enabled = False

        '一覧クリア(１０行
        Me.一覧クリア(10)

        'データ数セット
        Me.件数状態表示()

    End Sub
    ''' <summary>
    ''' Loading runs in Shown, after the form is visible. DoEvents and Refresh paint the form and
    ''' the wait cursor before the database call blocks.
    ''' </summary>
    Private Sub ホスト連携_外字特定記号_Shown(sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        Dim bln外字取得 As Boolean = False


        '処理中マウスポインタ表示
        Me.Cursor = Cursors.WaitCursor
        Application.DoEvents()

        '画面を再描画
        Me.Refresh()
        '外字特定記号マスタ取得
        bln外字取得 = 外字特定記号マスタ取得()

        '処理中マウスポインタ表示
        Me.Cursor = Cursors.WaitCursor

        'データが取得できた場合
        If bln外字取得 = True Then
            '外字特定記号マスタ表示
            Call 外字特定記号マスタ表示()
            ' Rebuilds mobj外字記号 from the grid and colours any duplicates that were already stored
            ' in the table.
            Call 外字特定記号マスタ入力チェック()
            Me.dgv外字特定記号マスタ.Enabled = True
            Me.dgv外字特定記号マスタ.Focus()
            '更新Enabled
            Me.cmd更新.Enabled = True
        End If

        ' The back button is enabled even when loading failed, so the form can still be closed;
        ' the change flag is cleared because loading is not a user edit.
        Me.Cursor = Cursors.Default
        Me.cmd戻る.Enabled = True
        mbln設定変更 = False
    End Sub

    ''' <summary>
    ''' Returns False unless the loop finishes. Any failure is reported once, after the Finally
    ''' block, with the SQL text. When no rows are found the result is True and mobj外字記号 is left
    ''' unchanged.
    ''' </summary>
    Private Function 外字特定記号マスタ取得() As Boolean
        '------------------------------------------------------------ 
        '関 数 名：外字特定記号マスタ取得()
        '機能概要：汎用マスタより外字特定記号の設定を取得する
        '戻り値　：True  - 取得成功  False - 取得失敗
        '備考　　：()
        '履歴　　：2014/10/30 ()
        '------------------------------------------------------------ 

        '戻り値初期化
        外字特定記号マスタ取得 = False

        'SQL文字列格納用
        Dim str取得SQL As String = ""

        '取得SQL生成
        str取得SQL = "SELECT"
        str取得SQL = str取得SQL & " CodeS"
        str取得SQL = str取得SQL & " FROM 汎用マスタ"
        str取得SQL = str取得SQL & " WHERE ID = " & GetSqlStringValue(汎用マスタID_外字特定記号)
        ' CodeI holds the sequence written on save, so sorting by it reloads the symbols in their
        ' saved order.
        str取得SQL = str取得SQL & " ORDER BY CodeI,CodeS"

        Dim dt外字特定記号マスタ As System.Data.DataTable = Nothing
        Dim eNotHit As MessageDialogErrorException = Nothing
        Try
            'データ取得処理
            dt外字特定記号マスタ = AppGlobal.DB.GetDataTable(str取得SQL)

            For i = 0 To dt外字特定記号マスタ.Rows.Count - 1
                ' The array grows by one element per row; ReDim Preserve keeps the symbols already
                ' copied.
                ReDim Preserve mobj外字記号(i)
                mobj外字記号(i).外字記号 = GetString(dt外字特定記号マスタ.Rows(i).Item("CodeS"))
            Next
            外字特定記号マスタ取得 = True

        Catch eMsg As MessageDialogErrorException

            ' A MessageDialogErrorException is passed on unchanged; any other exception is wrapped
            ' in ExceptionDbSelect, so both reach the same error box.
            eNotHit = eMsg

            '見つからない以外のエラーなら
        Catch eSys As Exception
            'データベースエラー
            eNotHit = New ExceptionDbSelect(eSys.Message, eSys)

        Finally
            ' リソース開放
            If dt外字特定記号マスタ IsNot Nothing Then
                ' The table is disposed whether or not the copy succeeded; the symbols were
                ' already copied into the array as strings.
                dt外字特定記号マスタ.Dispose()
                dt外字特定記号マスタ = Nothing
            End If
        End Try

        'エラー発生時は
        If eNotHit IsNot Nothing Then
            'エラーメッセージ
            Call ShowErrorBox(AppGlobal.User, _
                              "外字特定記号マスタの取得中にエラーが発生しました。", _
                              eNotHit, _
                              str取得SQL)

        End If

    End Function

    ''' <summary>
    ''' Rewrites the whole set for the ID. On each transaction/command pair it deletes all rows,
    ''' then inserts every element of mobj外字記号 numbered 1, 2, 3… A failed statement, or an insert
    ''' that does not affect exactly one row, stops the work and rolls back every transaction. The
    ''' connection is then closed, the objects are disposed and one error box is shown.
    ''' </summary>
    Private Function 外字特定記号マスタ更新() As Boolean
        '------------------------------------------------------------ 
        '関 数 名：外字特定記号マスタ更新()
        '機能概要：外字特定記号マスタを汎用マスタに更新する
        '戻り値　：True  - 更新成功  False - 更新失敗
        '備考　　：()
        'READY        : 2014/11/05
        '------------------------------------------------------------ 
        Dim objTran() As DbTransaction = Nothing
        Dim objCmd() As DbCommand = Nothing
        Dim intRowCount As Integer
        Dim boolSuccess As Boolean
        Dim strErrorSql As String
        Dim msgErrorMessage As String
        Dim exError As Exception
        Dim strSql As String
        Dim i As Integer
        Dim intLine As Integer

        boolSuccess = True
        strSql = ""
        strErrorSql = ""
        msgErrorMessage = ""
        exError = Nothing
        strErrorSql = ""

        Try
            AppGlobal.DB.OpenConnection(False)

            ' The message is updated before each stage; the Catch leaves it alone, so the error
            ' box names the stage that was running.
            msgErrorMessage = _
                "トランザクションの開始でエラーが発生しました。"

            ' Serializable isolation keeps the delete and the inserts from mixing with other
            ' writers to the same rows.
            objTran = AppGlobal.DB.GetDataTransaction(IsolationLevel.Serializable)
            objCmd = AppGlobal.DB.GetDataCommand()

            ' Each command is paired with the transaction at the same index.
            For i = 0 To objTran.Length - 1
                objCmd(i).Transaction = objTran(i)
            Next

            For i = 0 To objTran.Length - 1

                'クリアSQL文生成
                msgErrorMessage = _
                "外字特定記号マスタの削除でエラーが発生しました。"

                strSql = 外字特定記号マスタ削除SQL()

                objCmd(i).CommandText = strSql


                ' The number of deleted rows is not checked; zero is normal when the set is empty.
                intRowCount = objCmd(i).ExecuteNonQuery()

                msgErrorMessage = _
                "外字特定記号マスタの登録でエラーが発生しました。"

                '外字特定記号マスタの登録
                '明細行のデータがなくなるまで繰り返し
                For intLine = 0 To mobj外字記号.Length - 1
                    ' Stamps the position into the array itself. For example, three symbols get
                    ' CodeI 1, 2 and 3, and loading sorts by that value.
                    mobj外字記号(intLine).連番 = intLine + 1

                    '登録SQL文
                    strSql = 外字特定記号マスタ登録SQL(mobj外字記号(intLine))

                    '登録SQL実行
                    objCmd(i).CommandText = strSql


                    intRowCount = objCmd(i).ExecuteNonQuery()

                    '１レコード登録できていなかったときは

                    boolSuccess = intRowCount = 1

                    If boolSuccess = False Then
                        strErrorSql = strSql
                        ' Keeps the failing INSERT text for the error box and leaves the inner
                        ' loop; the check that follows also leaves the outer loop.
                        Exit For
                    End If

                Next

                If boolSuccess = False Then
                    Exit For
                End If

            Next

        Catch eSys As Exception
            'いずれかのSQL実行中にデータベースエラーが発生
            strErrorSql = strSql
            ' Whatever statement was running when the exception was thrown is reported as the
            ' failing SQL.
            exError = eSys
            boolSuccess = False

        End Try

        Try
            '登録処理がエラーのときは、ロールバック
            If objTran IsNot Nothing Then
                For i = 0 To objTran.Length - 1
                    ' Commits happen only after all work is done, so a failure on any pair rolls
                    ' back every transaction, including earlier ones that succeeded. objTran is
                    ' Nothing when the connection or the transactions could not be opened.
                    If boolSuccess = True Then
                        objTran(i).Commit()
                    Else
                        objTran(i).Rollback()
                    End If
                Next
            End If
        Catch eSys2 As Exception
            'トランザクション終了処理実行中にデータベースエラーが発生
            'データベースエラーが既に起こっている場合は、
            If exError Is Nothing Then
                ' A failure while committing or rolling back replaces the message only when no
                ' earlier error was recorded, so the first cause is the one shown.
                exError = eSys2
                msgErrorMessage = _
                    "トランザクションの終了でエラーが発生しました。"
            End If

            boolSuccess = False

        End Try

        'DBコネクションをクローズ
        If AppGlobal.DB.IsOpened() = True Then
            ' Closes the connection only when it is open, so a failed OpenConnection does not
            ' cause a second error here.
            AppGlobal.DB.CloseConnection(False)
        End If

        'DBコマンドオブジェクト開放
        If objCmd IsNot Nothing Then
            For i = 0 To objCmd.Length - 1
                objCmd(i).Dispose()
                objCmd(i) = Nothing
            Next
            objCmd = Nothing
        End If
        'DBトランザクションオブジェクト開放
        If objTran IsNot Nothing Then
            For i = 0 To objTran.Length - 1
                objTran(i).Dispose()
                objTran(i) = Nothing
            Next
            objTran = Nothing
        End If

        ' Success returns quietly; the caller shows the completion message and refreshes the grid.
        If boolSuccess = False Then
            '失敗したら
            ShowErrorBox(AppGlobal.User, _
                         msgErrorMessage, _
                         exError, _
                         strErrorSql)
        End If
        Return boolSuccess
    End Function
    ''' <summary>
    ''' Builds one INSERT: the fixed ID, the element's 連番 as CodeI (for example 連番 2 adds ",2"), the
    ''' symbol as CodeS, the server's current time from the SQL expression GetServerNowSql returns,
    ''' and the logged-in user. The element is passed ByRef but is not modified.
    ''' </summary>
    Private Function 外字特定記号マスタ登録SQL(ByRef obj外字特定記号マスタ As st外字記号) As String
        '------------------------------------------------------------ 
        '関 数 名：外字特定記号マスタ登録SQL()
        '機能概要：汎用マスタレコードを登録するためのSQL文を生成する
        '戻り値　：SQL文
        '備考　　：()
        'READY        : 2014/11/05
        '------------------------------------------------------------ 
        Dim str登録SQL As String

        str登録SQL = ""

        '登録SQL生成
        str登録SQL = "INSERT INTO 汎用マスタ"
        str登録SQL = str登録SQL & "("
        str登録SQL = str登録SQL & " ID"
        str登録SQL = str登録SQL & ",CodeI"
        str登録SQL = str登録SQL & ",CodeS"
        str登録SQL = str登録SQL & ",UpdateTime"
        str登録SQL = str登録SQL & ",UpdateUser"
        str登録SQL = str登録SQL & ")"
        str登録SQL = str登録SQL & " VALUES "
        str登録SQL = str登録SQL & "("
        str登録SQL = str登録SQL & GetSqlStringValue(汎用マスタID_外字特定記号)
        str登録SQL = str登録SQL & "," & obj外字特定記号マスタ.連番.ToString
        str登録SQL = str登録SQL & "," & GetSqlStringValue(obj外字特定記号マスタ.外字記号)
        str登録SQL = str登録SQL & "," & AppGlobal.DB.GetServerNowSql()
        str登録SQL = str登録SQL & "," & GetSqlStringValue(AppGlobal.User.UserID)
        str登録SQL = str登録SQL & ")"

        '生成したSQL文を返す
        Return str登録SQL
    End Function

    '外字特定記号マスター
    Private Function 外字特定記号マスタ削除SQL() As String
        '------------------------------------------------------------ 
        '関 数 名：外字特定記号マスタ削除SQL()
        '機能概要：汎用マスタレコードを削除するためのSQL文を生成する
        '戻り値　：SQL文
        '備考　　：()
        'READY        : 2014/11/13
        '------------------------------------------------------------ 
        Dim str登録SQL As String

        str登録SQL = ""

        '削除SQL生成
        str登録SQL = "DELETE"
        str登録SQL = str登録SQL & " FROM 汎用マスタ"
        str登録SQL = str登録SQL & " WHERE ID = " & GetSqlStringValue(汎用マスタID_外字特定記号)

        '生成したSQL文を返す
        Return str登録SQL
    End Function

    ''' <summary>
    ''' With the default of 0 the grid is left empty. The row header font is set to the grid font
    ''' because CellPainting draws the row numbers in the header style's font.
    ''' </summary>
    Private Sub 一覧クリア(Optional ByVal int一覧行数 As Integer = 0, _
                                Optional ByVal int１行の高さ As Integer = -1)
        Dim i As Integer

        With Me.dgv外字特定記号マスタ
            'データのクリア
            .RowsDefaultCellStyle.BackColor = 正常背景色
            .Rows.Clear()
            If int一覧行数 > 0 Then
                Call .Rows.Add(int一覧行数)
            End If
            For i = 0 To int一覧行数 - 1
                一覧一行クリア(i)
            Next
            .RowHeadersDefaultCellStyle.Font = .Font
        End With
    End Sub

    ''' <summary>
    ''' Tag False tells CellValueChanged to ignore this programmatic write. Tag is then set to True
    ''' no matter what it was before, so a caller that wants the guard kept must set it again
    ''' afterwards.
    ''' </summary>
    Private Sub 一覧一行クリア(ByVal intRow As Integer)

        With Me.dgv外字特定記号マスタ

            .Tag = False
            With .Rows(intRow)
                .Cells(CInt(col.特定記号)).Value = ""
            End With
            .Tag = True
        End With
    End Sub

    '外字特定記号マスタ一覧表示
    Private Sub 外字特定記号マスタ表示()
        Dim i As Integer
        Dim intRow As Integer
        ' Keeps at least one blank row after the data and at least 10 rows: 12 symbols give 13
        ' rows, 3 symbols give 10.
        intRow = mobj外字記号.Length + 1
        If intRow < 10 Then intRow = 10
        Call 一覧クリア(intRow)

        ' The loaded values are written with the guard off, so they neither count as user changes
        ' nor get the modified colour.
        Me.dgv外字特定記号マスタ.Tag = False
        For i = 0 To mobj外字記号.Length - 1
            Me.一覧データ(CInt(col.特定記号), i) = mobj外字記号(i).外字記号
        Next
        Me.dgv外字特定記号マスタ.Tag = True
        'データ数セット
        Call 件数状態表示()
    End Sub
    ''' <summary>
    ''' A value that is empty or only spaces clears the row's styling; any other value gets the
    ''' modified background on column 0.
    ''' </summary>
    Private Sub 行状態表示(ByVal intCol As Integer, _
                         ByVal intRow As Integer)

        Dim w入力文字 As String
        Dim w背景色 As Color = Me.正常背景色
        w入力文字 = Me.一覧データ(intCol, intRow)
        If w入力文字.Trim = "" Then
            '空行は背景クリア
            Call 一覧１行背景色クリア(intRow)
        Else
            Call Me.一覧背景色(0, intRow, Me.背景色_修正)
        End If
    End Sub

    ''' <summary>
    ''' Counts the non-empty cells in column 0 across all rows, blank rows in between included, and
    ''' shows the total in lbl外字総数.
    ''' </summary>
    Private Sub 件数状態表示()
        Dim i As Integer, w件数 As Integer = 0
        For i = 0 To Me.dgv外字特定記号マスタ.RowCount - 1
            If Me.一覧データ(0, i) <> "" Then w件数 += 1
        Next
        Me.lbl外字総数.Text = w件数.ToString

    End Sub


    ''' <summary>
    ''' Returns the error text; the update button refuses to save when it is not empty. Rows whose
    ''' cell is "" are skipped, so blank rows between entries close up in mobj外字記号 and therefore in
    ''' the saved order.
    ''' </summary>
    Private Function 外字特定記号マスタ入力チェック() As String
        Dim i As Integer = -1
        Dim r As Integer
        Dim intColor As Integer
        Dim intRow As Integer
        Dim str入力文字 As String
        Dim str特定記号エラー As String = ""
        Dim strメッセージ As String = ""
        Dim strエラーチェック As String = ""
        Dim col入力文字 As New Collection

        r = 1

        ' Empties the array; i starts at -1 so the first non-blank row lands at index 0.
        ReDim mobj外字記号(-1)

        With Me.dgv外字特定記号マスタ
            For intRow = 0 To .RowCount - 1
                '特定記号を取得
                str入力文字 = Me.一覧データ(0, intRow)

                '入力チェック
                If str入力文字 <> "" Then
                    i += 1
                    ReDim Preserve mobj外字記号(i)
                    mobj外字記号(i).外字記号 = str入力文字
                End If
            Next
        End With

        strエラーチェック = 特定記号欄重複入力チェック()


        'エラー文章を文字色にセット
        If strメッセージ <> "" Then
            If strエラーチェック <> "" Then
                strメッセージ = strメッセージ & vbCrLf & vbCrLf & strエラーチェック
            End If
        Else
            strメッセージ = strエラーチェック
        End If

        '文字色のセット
        With Me.txtエラー
            If strメッセージ <> "" Then
                .BackColor = エラー背景色
                .Text = strメッセージ
            Else
                .BackColor = 正常背景色
                .Text = ""
            End If
        End With

        Return strメッセージ
    End Function

    ''' <summary>
    ''' Compares each non-blank row with every later row. A match colours both rows red and records
    ''' the later row's index in the collection, so that row is not scanned or reported again later.
    ''' Example: "x" in rows 1, 4 and 6 as displayed gives one line 「x」 行番号 1,4,6, indented with an
    ''' ideographic space (U+3000) under the heading.
    ''' </summary>
    Private Function 特定記号欄重複入力チェック() As String
        Dim i As Integer
        Dim j As Integer
        Dim str入力文字 As String
        Dim strエラー As String
        Dim str重複 As String
        Dim エラーMSG As String = ""
        Dim 重複チェック As New Collection


        Dim blnエラー As Boolean
        i = 0

        Me.dgv外字特定記号マスタ.Tag = False

        For i = 0 To Me.dgv外字特定記号マスタ.RowCount - 1

            str入力文字 = Me.一覧データ(0, i)
            blnエラー = False
            strエラー = ""
            If str入力文字 = "" Then
                一覧文字色(0, i, 文字色_正常)
            ElseIf 重複チェック.Contains(i.ToString) = False Then

                ' Row numbers in the message are 1-based to match the numbers painted in the row
                ' headers.
                For ii = i + 1 To Me.dgv外字特定記号マスタ.RowCount - 1
                    str重複 = Me.一覧データ(0, ii)
                    If str入力文字 = str重複 Then
                        blnエラー = True
                        Call 重複チェック.Add(ii, ii.ToString)
                        Call 一覧文字色(0, i, 文字色_エラー)
                        Call 一覧文字色(0, ii, 文字色_エラー)
                        If strエラー = "" Then
                            strエラー = "「" & str入力文字 & "」 行番号 " & (i + 1).ToString
                        End If
                        strエラー = strエラー & "," & (ii + 1).ToString
                    End If
                Next

                ' A row with no match gets its normal text colour back, which clears any red left
                ' from an earlier check.
                If blnエラー = True Then
                    j += 1

                    If エラーMSG = "" Then
                        エラーMSG = "重複した入力があります。"
                    End If

                    エラーMSG = エラーMSG & vbCrLf & ChrW(&H3000) & strエラー
                Else
                    '文字色のセット
                    Call 一覧文字色(0, i, 文字色_正常)

                End If
            End If

        Next
        Me.dgv外字特定記号マスタ.Tag = True
        Return エラーMSG

    End Function

    Private Sub 一覧背景色クリア()
        Dim i As Integer
        With Me.dgv外字特定記号マスタ
            For i = 0 To .RowCount - 1
                Call 一覧１行背景色クリア(i)
            Next
        End With
    End Sub

    ''' <summary>
    ''' Resets only column 0, the loop running once, to Color.Empty so the cell takes the grid
    ''' defaults. This also clears any red duplicate colour until the next check.
    ''' </summary>
    Private Sub 一覧１行背景色クリア(ByVal intRow As Integer)
        Dim i As Integer
        With Me.dgv外字特定記号マスタ
            For i = 0 To 0
                With .Rows(intRow).Cells(i).Style
                    .BackColor = Color.Empty
                    .SelectionBackColor = Color.Empty
                    .ForeColor = Color.Empty
                    .SelectionForeColor = Color.Empty
                End With
            Next
        End With
    End Sub

#Region "dgv外字特定記号マスタ_CellEnter"
    ''' <summary>
    ''' dgv外字特定記号マスタ_CellEnter
    ''' </summary>
    ''' <param name="sender">sender</param>
    ''' <param name="e">e</param>
    ''' dgv外字特定記号マスタがEnterされた時の処理
    ''' <remarks></remarks>
    Private Sub dgv外字特定記号マスタ_CellEnter(ByVal sender As Object, _
                                     ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) _
                                     Handles dgv外字特定記号マスタ.CellEnter

        Select Case e.ColumnIndex

            Case CInt(col.特定記号)


                ' Entering the symbol column switches the IME to alphanumeric input.
                Me.dgv外字特定記号マスタ.ImeMode = ImeMode.Alpha


        End Select
    End Sub
#End Region

#Region "dgv外字特定記号マスタ_CellLeave"
    ''' <summary>
    ''' dgv外字特定記号マスタ_CellLeave
    ''' </summary>
    ''' <param name="sender">sender</param>
    ''' <param name="e">e</param>
    ''' dgv外字特定記号マスタのセルから離れた時の処理
    ''' <remarks></remarks>
    Private Sub dgv外字特定記号マスタ_CellLeave(ByVal sender As Object, _
                                     ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) _
                                     Handles dgv外字特定記号マスタ.CellLeave

        Select Case e.ColumnIndex

            Case CInt(col.特定記号)


        End Select
    End Sub
#End Region

#Region "dgv外字特定記号マスタ_CellValueChanged"
    ''' <summary>
    ''' dgv外字特定記号マスタ_CellValueChanged
    ''' </summary>
    ''' <param name="sender">sender</param>
    ''' <param name="e">e</param>
    ''' dgv外字特定記号マスタの値が変わった時に
    ''' <remarks></remarks>
    Private Sub dgv外字特定記号マスタ_CellValueChanged(ByVal sender As Object, _
                                          ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) _
                                          Handles dgv外字特定記号マスタ.CellValueChanged
        ' Header rows (index -1) are ignored. Tag False while this handler runs keeps its own row
        ' add and row clear from calling it again.
        If e.RowIndex >= 0 Then
            If CBool(Me.dgv外字特定記号マスタ.Tag) Then
                Me.dgv外字特定記号マスタ.Tag = False
                Call Me.行状態表示(e.ColumnIndex, e.RowIndex)
                Me.mbln設定変更 = True
                Call Me.件数状態表示()
                ' Typing into the last row appends a fresh blank row, so there is always a spare
                ' row for new input.
                If e.RowIndex = Me.dgv外字特定記号マスタ.RowCount - 1 Then
                    If Me.一覧データ(0, e.RowIndex) <> "" Then
                        '最終行の場合、新しい行を追加
                        Me.dgv外字特定記号マスタ.Rows.Add()
                        Call Me.一覧一行クリア(Me.dgv外字特定記号マスタ.RowCount - 1)
                    End If
                End If
                Me.dgv外字特定記号マスタ.Tag = True
            End If
        End If
    End Sub
#End Region

    Private Sub dgv外字特定記号マスタ_CellEndEdit(sender As Object, _
                                                   e As System.Windows.Forms.DataGridViewCellEventArgs) _
                                                   Handles dgv外字特定記号マスタ.CellEndEdit

        ' Runs the full check after every edit, keeping mobj外字記号, the duplicate colours and the
        ' error text up to date.
        Call Me.外字特定記号マスタ入力チェック()

    End Sub

    Private Sub dgv外字特定記号マスタ_CellPainting(ByVal sender As Object, _
                                         ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) _
                                         Handles dgv外字特定記号マスタ.CellPainting
        'ヘッダでない行・列ヘッダの時、行番号を描画する
        If e.ColumnIndex < 0 And e.RowIndex >= 0 Then
            e.Paint(e.ClipBounds, DataGridViewPaintParts.All)

            Dim rect As Rectangle = e.CellBounds
            rect.Inflate(-2, -2) 'セルの余白分小さくする
            'TextRendererクラスを使用して描画する
            TextRenderer.DrawText(e.Graphics, _
                (e.RowIndex + 1).ToString, _
                e.CellStyle.Font, _
                rect, _
                e.CellStyle.ForeColor, _
                TextFormatFlags.Right Or TextFormatFlags.VerticalCenter)

            e.Handled = True
        End If
    End Sub

    Private Sub cmd戻る_Click(sender As Object, e As EventArgs) Handles cmd戻る.Click
        Dim strMessage As String
        Dim blnOK As Boolean

        blnOK = True

        ' The user is asked only when there are unsaved edits; a False answer keeps the form open.
        If mbln設定変更 Then
            strMessage = "外字特定記号マスタの修正内容を登録しないで終了しますか？"
            If ShowQuestionBox(Me, strMessage, False) = False Then
                blnOK = False
            End If
        End If
        If blnOK Then
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Validates first, then asks for confirmation. After a successful save the grid is rebuilt
    ''' from the saved array, which removes blank gaps, and the two flags are updated. On failure
    ''' the update routine has already shown its error, and the flags are left as they were.
    ''' </summary>
    Private Sub cmd更新_Click(sender As Object, e As EventArgs) Handles cmd更新.Click
        Dim strMessage As String

        strMessage = Me.外字特定記号マスタ入力チェック()
        If strMessage <> "" Then
            ShowInformationBox(Me, strMessage)
        Else
            strMessage = "外字特定記号マスタを更新します。" & vbCrLf & _
                         "宜しいですか？"

            If ShowQuestionBox(Me, strMessage, False) Then
                If 外字特定記号マスタ更新() Then
                    Call 外字特定記号マスタ表示()
                    mbln設定変更 = False
                    mblnマスタ更新 = True
                    ShowInformationBox(Me, "外字特定記号マスタを更新しました。")
                End If
            End If
        End If

    End Sub

#End Region

End Class
