' Event handlers and helpers for the host data import form, covering both the manual import tab
' and the automatic import tab. Per-item error flags are turned into message text here and passed
' to mobjログ, which writes the logical and registration error logs that the log buttons later open.
' The two layout combos are kept in step with an offset of one, and mblnレイアウトコンボ設定中 guards them
' while they are being filled. The automatic tab is filled from stored settings or copied from the
' manual tab, and the pattern number it leaves in tabIdouJidou.Tag decides whether the monitor
' program may be started. Option Compare Text makes the string comparisons here ignore case, so
' "s" selects the same branch as "S".
Option Compare Text

Imports Microsoft.Office.Interop
Imports System.IO
Imports System.Text
Imports System.Collections.ObjectModel

Partial Public Class ホスト連携_データ取込Basis
    Inherits ホスト連携_Basis

#Region " PRIVATE 変数 "

    ''' <summary>
    ''' Filled by 名簿区分情報保存 and read when rebuilding the execution date text for the automatic tab; a
    ''' code that is not in it yields an empty name.
    ''' </summary>
    Private mcol名簿区分 As Collection          '// 選挙情報の名簿区分コードと名簿区分名を保存　Key:コード
    Private mobjAdoDB As CDB
    ''' <summary>
    ''' Error flags passed to each item's Isエラー check in 論理エラーログ出力 and summarised by エラーメッセージ.
    ''' </summary>
    Private mobj項目別エラー As Cホスト項目設定管理.st取込エラー
    Private mobj項目設定管理 As Cホスト項目設定管理

    ''' <summary>
    ''' Last list kind applied by cmb執行日_SelectedIndexChanged; item settings are reloaded only when
    ''' a new selection differs from it.
    ''' </summary>
    Private mint名簿区分 As ElectionListKind

    ''' <summary>
    ''' Layout number and index of cmbレイアウト設定, captured in レイアウト選択状態変更.
    ''' </summary>
    Private mstr選択レイアウト番号 As String
    Private mint選択レイアウトIndex As Integer
    ''' <summary>
    ''' While True, both layout combo change handlers return at once, so filling the combos from
    ''' code neither syncs indexes nor reloads settings.
    ''' </summary>
    Private mblnレイアウトコンボ設定中 As Boolean
    '// 手動／自動区分　手動の場合は０、自動の場合は１をセットする


#End Region

#Region " 登録エラーログ出力（日付をセットする）"

    ''' <summary>
    ''' Writes one registration error row through mobjログ; strログ出力エラー is assigned only on failure, so
    ''' the caller must clear it beforehand to tell success from failure. The inner call takes the
    ''' data array before the message.
    ''' </summary>
    Private Sub 登録エラーログ出力(ByVal int行番号 As Integer, ByVal strエラー内容 As String, ByRef str項目別データ() As String, ByVal str実行SQL As String, ByRef strログ出力エラー As String)
        With mobjログ
            If .登録エラーログ出力(int行番号, str項目別データ, strエラー内容, str実行SQL) = False Then
                strログ出力エラー = .エラー内容
            End If
        End With
    End Sub

#End Region

#Region " 論理エラーログ出力（日付をセットする）"

    ''' <summary>
    ''' Walks every item of one input row and writes a logical error line for each item whose Isエラー
    ''' check against mobj項目別エラー is true, then makes one closing call if any line was written.
    ''' Returns empty on success, or the logger's error text, and the first failed item write ends
    ''' the loop. Example: five items with errors at 1 and 3 give two item writes, one closing call
    ''' and blnエラー有無 = True.
    ''' </summary>
    Private Function 論理エラーログ出力(ByVal bln強制登録可 As Boolean, ByVal int行番号 As Integer, ByVal 項目データ() As String, ByVal str項目別エラー() As Cホスト項目設定管理.st取込エラー, ByRef 項目名データ() As String, ByRef blnエラー有無 As Boolean) As String


        Dim i As Integer
        Dim str論理エラーログ出力 As String = ""

        Dim blnエラーあり As Boolean = False
        Dim blnエラー出力 As Boolean = False
        For i = 0 To 項目データ.GetUpperBound(0)
            If str項目別エラー(i).Isエラー(mobj項目別エラー) = True Then
                With mobjログ
                    If .論理エラーログ出力(int行番号, i, 項目名データ(i), 項目データ, エラー指定エラーメッセージ(str項目別エラー(i)), True, bln強制登録可) = False Then
                        str論理エラーログ出力 = .エラー内容
                        Exit For
                    End If
                End With
                blnエラーあり = True
                blnエラー出力 = True
            End If
        Next

        ' blnエラー出力 is set only after an item write succeeds, so the closing call runs only when at
        ' least one line really went out; a closing failure overwrites the returned text.
        If blnエラー出力 = True Then
            With mobjログ
                If .論理エラーログ出力() = False Then
                    str論理エラーログ出力 = .エラー内容
                End If
            End With
        End If

        blnエラー有無 = blnエラー出力

        Return str論理エラーログ出力

    End Function
    ''' <summary>
    ''' Builds the text for a single item by joining one sentence per raised flag in a fixed order,
    ''' with no separator; the vote information error adds its own stored text last. With no flags
    ''' raised the result is empty. Being Shared, it needs no form instance.
    ''' </summary>
    Friend Shared Function エラー指定エラーメッセージ(ByVal obj項目別エラー As Cホスト項目設定管理.st取込エラー) As String

        Dim strエラーメッセージ As String = ""

        If obj項目別エラー.blnデータ長オーバー = True Then
            strエラーメッセージ = strエラーメッセージ & "桁数が多すぎます。"
        End If
        If obj項目別エラー.bln該当値以外 = True Then
            strエラーメッセージ = strエラーメッセージ & "「該当の値」に設定されていません。"
        End If
        If obj項目別エラー.bln項目コード未登録 = True Then
            strエラーメッセージ = strエラーメッセージ & "マスタに未登録のデータです。"
        End If
        If obj項目別エラー.bln取込項目マスタ不正 = True Then
            strエラーメッセージ = strエラーメッセージ & "取込項目のマスタデータが正しく登録されていません。"
        End If
        If obj項目別エラー.bln日付形式不一致 = True Then
            strエラーメッセージ = strエラーメッセージ & "指定された日付形式と異なる日付データです。"
        End If
        If obj項目別エラー.bln必須項目未設定 = True Then
            strエラーメッセージ = strエラーメッセージ & "必須項目にデータが設定されていません。"
        End If
        If obj項目別エラー.bln異動事由なし = True Then
            strエラーメッセージ = strエラーメッセージ & "異動事由が未設定で異動日が設定されています。"
        End If
        If obj項目別エラー.bln全角項目半角あり = True Then
            strエラーメッセージ = strエラーメッセージ & "全角項目に半角文字が含まれています。"
        End If
        If obj項目別エラー.bln非数値データ = True Then
            strエラーメッセージ = strエラーメッセージ & "数値項目に数値以外が含まれています。"
        End If
        If obj項目別エラー.bln投票情報論理エラー = True Then
            strエラーメッセージ = strエラーメッセージ & obj項目別エラー.str投票情報論理エラー
        End If

        Return strエラーメッセージ
    End Function
    ''' <summary>
    ''' Whole-run counterpart of エラー指定エラーメッセージ that reads the accumulated mobj項目別エラー flags. Each
    ''' fixed sentence ends with CRLF so the result shows one problem per line, while the vote
    ''' information text is appended without one.
    ''' </summary>
    Private Function エラーメッセージ() As String

        Dim strエラーメッセージ As String = ""

        If mobj項目別エラー.blnデータ長オーバー = True Then
            strエラーメッセージ = strエラーメッセージ & "桁数が多すぎるデータがあります。" & vbCrLf
        End If
        If mobj項目別エラー.bln該当値以外 = True Then
            strエラーメッセージ = strエラーメッセージ & "「該当の値」に設定されていないデータがあります。" & vbCrLf
        End If
        If mobj項目別エラー.bln項目コード未登録 = True Then
            strエラーメッセージ = strエラーメッセージ & "マスタに未登録のデータがあります。" & vbCrLf
        End If
        If mobj項目別エラー.bln取込項目マスタ不正 = True Then
            strエラーメッセージ = strエラーメッセージ & "取込項目のマスタデータが正しく登録されていません。" & vbCrLf
        End If
        If mobj項目別エラー.bln日付形式不一致 = True Then
            strエラーメッセージ = strエラーメッセージ & "指定された日付形式と異なる日付データがあります。" & vbCrLf
        End If
        If mobj項目別エラー.bln必須項目未設定 = True Then
            strエラーメッセージ = strエラーメッセージ & "必須項目にデータが設定されていない項目があります。" & vbCrLf
        End If
        If mobj項目別エラー.bln異動事由なし = True Then
            strエラーメッセージ = strエラーメッセージ & "異動事由が未設定で異動日が設定されているデータがあります。" & vbCrLf
        End If
        If mobj項目別エラー.bln全角項目半角あり = True Then
            strエラーメッセージ = strエラーメッセージ & "全角項目に半角文字が含まれているデータがあります。" & vbCrLf
        End If
        If mobj項目別エラー.bln非数値データ = True Then
            strエラーメッセージ = strエラーメッセージ & "数値項目に数値以外が含まれているデータがあります。" & vbCrLf
        End If
        If mobj項目別エラー.bln投票情報論理エラー = True Then
            strエラーメッセージ = strエラーメッセージ & mobj項目別エラー.str投票情報論理エラー
        End If
        Return strエラーメッセージ

    End Function
#End Region

#Region " 処理時間"
    ''' <summary>
    ''' Appends a timestamped line to a running trace string held by the caller; Now().ToString uses
    ''' the current culture's date format.
    ''' </summary>
    Private Sub 処理時間(ByRef str処理時間 As String, ByVal str処理 As String)
        str処理時間 &= Now().ToString & " " & str処理 & vbCrLf
    End Sub
#End Region

#Region " 文字コード指定の取得"
    ''' <summary>
    ''' Maps cmb文字コード's position to an encoding: 0 is Unicode, 1 is big-endian Unicode, 2 is
    ''' Shift_JIS, and any other index, including -1 when nothing is selected, falls back to UTF-8.
    ''' Reordering the combo items changes this mapping.
    ''' </summary>
    Private Function 文字コード指定取得() As Cテキストベース.EncodingEnum
        Dim enc As Cテキストベース.EncodingEnum
        Select Case cmb文字コード.SelectedIndex
            Case 2
                enc = Cテキストベース.EncodingEnum.ShiftJis
            Case 0
                enc = Cテキストベース.EncodingEnum.Unicode
            Case 1
                enc = Cテキストベース.EncodingEnum.UnicodeBigEndian
            Case Else
                enc = Cテキストベース.EncodingEnum.UTF8
        End Select
        Return enc
    End Function
#End Region


#Region "取込項目の先頭へソート"
    ''' <summary>
    ''' Moves keyed rows ahead by writing a sort key into column 10 and sorting on it. The key in
    ''' column 6 is left-padded to five characters, a blank key becomes 99999 so unkeyed rows go
    ''' last, and column 9 is appended as a tiebreaker. Example: key 3 with column 9 value 012 gives
    ''' 00003012, which sorts before 99999012.
    ''' </summary>
    Private Sub cmd先頭でソート_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd先頭でソート.Click
        Dim i As Integer

        Dim objkey As Object
        Dim strkey As String
        With Me.dgv取込項目

            For i = 0 To .RowCount - 1

                With .Rows(i)
                    objkey = .Cells(6).Value
                    'キー属性に値が無い場合
                    If objkey Is Nothing OrElse objkey.ToString.Trim = "" Then
                        strkey = "99999"
                    Else
                        strkey = objkey.ToString
                    End If

                    ' Right keeps only the last five characters, so a longer key is cut short, and
                    ' the ordering compares text rather than numbers.
                    .Cells(10).Value = Strings.Right("00000" & strkey, 5) & .Cells(9).Value.ToString
                End With
            Next

            .Sort(.Columns(10), System.ComponentModel.ListSortDirection.Ascending)
        End With
    End Sub
#End Region

    '************************************************************************
    '* レイアウトコンボ変更　』　詳細設定
    '************************************************************************
#Region "レイアウトコンボ変更　』　詳細設定"
    '
    ''   レイアウト選択コンボが変更されたとき。
    '
    Private Sub cmbレイアウト選択_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbレイアウト選択.SelectedIndexChanged
        ' cmbレイアウト設定 holds one extra leading item, so index n here is n+1 there; that change fires
        ' the other combo's handler, which does the reload.
        If mblnレイアウトコンボ設定中 = True Then Return
        If cmbレイアウト設定.Items.Count > 0 Then
            cmbレイアウト設定.SelectedIndex = cmbレイアウト選択.SelectedIndex + 1
        End If
    End Sub

    '
    ''  レイアウト選択コンボが変更されたとき。　（設定中に操作可能になるため）
    '
    Private Sub cmbレイアウト設定_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbレイアウト設定.SelectedIndexChanged
        If mblnレイアウトコンボ設定中 = True Then Return
        ' The index is echoed back with the same offset, so index 0 there, the extra leading item,
        ' gives -1 here and clears cmbレイアウト選択.
        cmbレイアウト選択.SelectedIndex = cmbレイアウト設定.SelectedIndex - 1
        レイアウト選択状態変更()
    End Sub
    '
    ''   レイアウトが選択されたときに実行する部分
    '
    Private Sub レイアウト選択状態変更()
        Dim str設定管理番号 As String = ""
        Dim intIndex As Integer
        Dim strメッセージ As String = ""

        mstr選択レイアウト番号 = cmbレイアウト設定.SelectedValue.ToString
        mint選択レイアウトIndex = cmbレイアウト設定.SelectedIndex
        ' An empty layout number is treated as index -1, so 取込設定表示 receives -2; otherwise it gets
        ' the index minus one to skip the leading item, e.g. index 3 gives 2.
        If mstr選択レイアウト番号 = "" Then
            intIndex = -1
        Else
            intIndex = mint選択レイアウトIndex
        End If

        取込設定表示(intIndex - 1)

        ' Item settings are reloaded for the new layout number; a failure only shows a message.
        If 取込項目設定表示(mstr選択レイアウト番号, strメッセージ) = False Then
            Error表示(strメッセージ, Nothing, "")
        End If

    End Sub
#End Region

    '*******************************************************
    '* フォームクリック
    '*******************************************************
#Region "フォームクリック"
    Private Sub frmホストデータ取り込み_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click

    End Sub
#End Region

#Region "バックアップ用サブフォルダ作成"
    '
    ''    バックアップサブフォルダを作成する
    '
    Private Function バックアップ用サブフォルダ作成(ByVal pフォルダーPath As String, _
                                                    ByVal pサブフォルダー名 As String, _
                                                    ByRef pサブフォルダーPath As String) As バックアップリストア共通.stエラー情報

        バックアップ用サブフォルダ作成 = New バックアップリストア共通.stエラー情報

        ' Creates the next numbered subfolder: entries whose names start with pサブフォルダー名 are
        ' scanned, each all-digit suffix is read, and the prefix plus the highest number plus one
        ' is created. Example: bk1, bk3 and bkOld give bk4, and no entries give bk1. Errors come
        ' back in the stエラー情報 result rather than being thrown.
        Dim strファイル名() As String = Nothing
        Dim strディレクトリパス As String = ""

        Try
            ' strディレクトリパス holds a description of the current step, not a path, so the Catch can
            ' report which step failed.
            strディレクトリパス = "指定フォルダー内のサブフォルダ名およびファイル名の取得"

            '指定フォルダー中のすべてのファイルとフォルダーを対象に調査を行う
            strファイル名 = System.IO.Directory.GetFileSystemEntries(pフォルダーPath, pサブフォルダー名 & "*")

            Dim strフォルダー名 As String
            Dim intサブフォルダー数 As Integer = 0
            ' GetFileSystemEntries returns files as well as folders, so a numbered file also
            ' counts toward the highest suffix.
            For Each strフォルダーパス名 As String In strファイル名
                ' The suffix is cut at the length of folder path plus prefix, which requires
                ' pフォルダーPath to end with a separator so that it matches the path at the front of
                ' each returned entry.
                Dim strサブフォルダ名 As String = strフォルダーパス名.Substring((pフォルダーPath & pサブフォルダー名).Length)
                If Is半角数字(strサブフォルダ名) = True Then
                    Dim lngサブフォルダ数 As Integer = 0
                    ' TryParse rejects digit strings too large for Integer, so such an entry is
                    ' skipped instead of raising.
                    If Integer.TryParse(strサブフォルダ名, lngサブフォルダ数) = True AndAlso lngサブフォルダ数 > intサブフォルダー数 Then
                        intサブフォルダー数 = lngサブフォルダ数
                    End If
                End If
            Next

            strディレクトリパス = "指定フォルダー内のサブフォルダ作成"

            strフォルダー名 = pフォルダーPath & pサブフォルダー名 & (intサブフォルダー数 + 1).ToString
            My.Computer.FileSystem.CreateDirectory(strフォルダー名)
            pサブフォルダーPath = strフォルダー名

        Catch ex As Exception
            バックアップ用サブフォルダ作成.Isエラー = True
            バックアップ用サブフォルダ作成.objException = ex
            バックアップ用サブフォルダ作成.strメッセージ = strディレクトリパス & "でエラーが発生しました。"
        End Try

    End Function

    '
    ''    引数の文字列が半角数字ものかどうかを返す関数
    '
    Private Function Is半角数字(ByVal p文字列 As String) As Boolean

        ' Matches ASCII digits only, at least one, so an empty string returns False.
        Dim strPattern As String = "^[0-9]+$"
        Return System.Text.RegularExpressions.Regex.IsMatch(p文字列, strPattern)

    End Function
#End Region

    Private Sub frmホストデータ取り込み_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Ctrl+S opens the qualification setting dialog, seeded with the current data file path
        ' and record length text.
        If e.Control AndAlso e.KeyCode = Keys.S Then
            NEC資格設定()
        End If

    End Sub

    Private Sub NEC資格設定()
        Dim dlg As ホスト連携_NEC資格設定 = New ホスト連携_NEC資格設定
        With dlg
            .データファイルパス = Me.txtデータファイル.Text
            .レコード長 = Me.txt文字数.Text
        End With
        dlg.ShowDialog(Me)
        dlg.Dispose()
        dlg = Nothing
    End Sub

    '取り込みログ表示部分
    Private Sub cmdログ_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdログ.Click
        ' Nothing happens when no log path is set; Process.Start opens the file with its
        ' associated application, and a failure is shown rather than thrown.
        If パス_取込ログ <> "" Then
            Try
                System.Diagnostics.Process.Start(パス_取込ログ)
            Catch ex As Exception
                ShowErrorBox(AppGlobal.User, "取込ログの表示でエラーが発生しました。", ex)
            End Try
        End If
    End Sub

    Private Sub cmd救急車_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd救急車.Click
        ' Each log is opened in its own Try, so a failure with log A still lets log B open.
        If パス_登録エラーログA <> "" Then
            Try
                System.Diagnostics.Process.Start(パス_登録エラーログA)
            Catch ex As Exception
                ShowErrorBox(AppGlobal.User, "登録エラーログＡの表示でエラーが発生しました。", ex)
            End Try
        End If

        If パス_登録エラーログB <> "" Then
            Try
                System.Diagnostics.Process.Start(パス_登録エラーログB)
            Catch ex As Exception
                ShowErrorBox(AppGlobal.User, "登録エラーログＢの表示でエラーが発生しました。", ex)
            End Try
        End If
    End Sub
    '************************************************************************
    '* ロケーションに表示をカレントセルに表示(行番号）　』　詳細設定
    '************************************************************************
#Region "ロケーションに表示をカレントセルに表示(行番号）　』　詳細設定"
    Private Sub dgv取込項目_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgv取込項目.CellEnter
        ' Sending F4 when a combo box cell is entered opens its drop-down list without a further
        ' click.
        If dgv取込項目.CurrentCell.EditType.Name = "DataGridViewComboBoxEditingControl" Then
            SendKeys.Send("{F4}")
        End If

    End Sub

    '右上に行番号を出すとき
    Private Sub dgv取込項目_CellPainting( _
            ByVal sender As Object, _
            ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles dgv取込項目.CellPainting
        ' Column index -1 is the row header, and row -1, the column header, is excluded. Default
        ' painting runs first, then the 1-based row number is drawn right-aligned inside a 2-pixel
        ' inset, and Handled stops the grid from painting over it.
        If e.ColumnIndex < 0 And e.RowIndex >= 0 Then
            e.Paint(e.ClipBounds, DataGridViewPaintParts.All)
            Dim indexRect As Rectangle = e.CellBounds
            indexRect.Inflate(-2, -2)
            TextRenderer.DrawText( _
                CType(e.Graphics, IDeviceContext), _
                (e.RowIndex + 1).ToString(), _
                e.CellStyle.Font, _
                indexRect, _
                e.CellStyle.ForeColor, _
                TextFormatFlags.Right Or TextFormatFlags.VerticalCenter)
            e.Handled = True
        End If

    End Sub
    '行の初期高さ
    Private Sub dgv取込項目_DefaultValuesNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles dgv取込項目.DefaultValuesNeeded
        With e
            .Row.Height = 30
        End With

    End Sub
#End Region

    '************************************************************************
    '* エラーログ用メッセージ編集
    '************************************************************************
#Region "エラーログ用メッセージ編集"
    Private Function メッセージ編集(ByVal strメインメッセージ As String, _
                                    ByVal str補助メッセージ As String) As String
        Dim メッセージ As String = strメインメッセージ
        ' A blank or spaces-only supplement adds nothing; otherwise it goes on a new line in
        ' parentheses, e.g. main A and supplement B give A, CRLF, (B).
        If Trim(str補助メッセージ) <> "" Then
            メッセージ = メッセージ & vbCrLf & "(" & str補助メッセージ & ")"
        End If
        Return メッセージ
    End Function
#End Region

    '************************************************************************
    '* AdoDB生成
    '************************************************************************
#Region "AdoDB生成"
    Private Sub 接続AdoDB(ByVal strDbType As String)
        Dim objMdb接続 As System.Data.OleDb.OleDbConnectionStringBuilder
        ' S selects the SQL Server class and J the Jet class; any other code creates no new object
        ' and leaves mobjAdoDB as it was.
        Select Case strDbType
            Case "S"        'ＳＱＬ　Ｓｅｒｖｅｒ
                mobjAdoDB = New CDB_SqlServer
            Case "J"        ' Ｊｅｔ（ＡｃｃｅｓｓＤＢ）
                mobjAdoDB = New CDB_Jet
        End Select
        With mobjAdoDB
            If strDbType = "S" Then
                .MyConnection.ConnectionString = AppGlobal.DB.GetConnectionStringSql(-1).ConnectionString
            Else
                ' Only the data source is taken from the builder, and the Jet 4.0 provider string
                ' is rebuilt around it.
                objMdb接続 = AppGlobal.DB.GetConnectionStringMdb(0, False)
                .MyConnection.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;" _
                                               & "Data Source=" & objMdb接続.DataSource & ";"
            End If


        End With
    End Sub
#End Region
#Region "コピペ"
    Private Sub dgv取込項目_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgv取込項目.KeyDown

    End Sub

    Private Sub dgv取込項目_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles dgv取込項目.KeyPress
    End Sub

#End Region

    Private Sub cmd異動者一覧_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd異動者一覧.Click
        GetBarInf()

        Dim election() As ElectionData
        election = AppGlobal.Election.GetElectionDataArray()
        Dim acceptBase As DateTime = DateTime.MaxValue
        Dim i As Integer
        ' The first 13 characters of the combo text are parsed as the date, since 執行日コンボ表示データ編集
        ' builds that text as the formatted date followed by spaces and the list kind name.
        Dim e執行日 As Date = AppGlobal.Format.ParseDate(Strings.Left(cmb執行日.Text, 13))

        For i = 0 To election.GetUpperBound(0)
            If election(i).ExecuteDay = e執行日 Then
                ' Comparing with Nothing means comparing with the default Date, so unset
                ' acceptance dates are skipped. The earliest start among elections on the chosen
                ' date wins, and DateTime.MaxValue remains when none qualifies.
                If election(i).AcceptStart > Nothing AndAlso election(i).AcceptStart < acceptBase Then
                    acceptBase = election(i).AcceptStart
                End If
            End If
        Next
        _06_異動者一覧.p_kDate = acceptBase
        _06_異動者一覧.p_sDayVal = AppGlobal.Format.ParseDate(Strings.Left(cmb執行日.Text, 13))
        _06_異動者一覧.ShowDialog(Me)
    End Sub

    Private Sub cmd４抹一括_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd４抹一括.Click
        ' The system setting chooses between the list-style and the other bulk four-month deletion
        ' dialog, and either one is disposed after it closes.
        If AppGlobal.System.FourMonthsByList Then
            Dim dlg As New 情報修正_一覧形式_４ヶ月抹消一括
            dlg.ShowDialog(Me)
            dlg.Dispose()
            dlg = Nothing
        Else
            Dim dlg As New 情報修正_４ヶ月抹消一括
            dlg.ShowDialog(Me)
            dlg.Dispose()
            dlg = Nothing
        End If
    End Sub

    Private Sub cmb執行日_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmb執行日.SelectedIndexChanged

        ' Selection changes made while the combo is disabled are ignored.
        If cmb執行日.Enabled = True Then

            ' SelectedValue carries the list kind, while the date is read from the display text.
            Dim intKubun As ElectionListKind = CType(cmb執行日.SelectedValue, ElectionListKind)

            Dim strメッセージ As String = ""

            With mobj項目設定管理
                ' Election information is fetched on every change, even when the list kind stays
                ' the same.
                .選挙情報取得(AppGlobal.Format.ParseDate(Strings.Left(cmb執行日.Text, 13)), intKubun)

                ' Item settings are reloaded only when the list kind has changed and the form is
                ' not in automatic mode.
                If mint名簿区分 <> intKubun Then
                    mint名簿区分 = intKubun
                    If mint手動自動区分 <> 手動自動区分enum.自動 Then
                        If 取込項目設定表示(mstr選択レイアウト番号, strメッセージ) = False Then
                            ShowErrorBox(AppGlobal.User, strメッセージ)
                        End If
                    End If
                End If
            End With
        End If

    End Sub

    Private Sub cmd外字置換え_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk.Click
        Dim dlg As New ホスト連携_外字置換
        dlg.ShowDialog(Me)
        dlg.Dispose()
        dlg = Nothing
    End Sub

    '************************************************************************
    '* 執行日コンボ表示データ編集
    '************************************************************************
    Private Function 執行日コンボ表示データ編集(ByVal dat執行日 As DateTime, ByVal str名簿区分名 As String) As String

        ' Display text is the Japanese-era date, five spaces, then the list kind name; other
        ' handlers read the date back from its first 13 characters.
        Return AppGlobal.Format.ToJP(dat執行日) & "     " & str名簿区分名

    End Function

    '************************************************************************
    '* 名簿区分情報保存
    '************************************************************************
    Private Sub 名簿区分情報保存(ByVal str名簿区分コード As String, ByVal str名簿区分名 As String)
        With mcol名簿区分
            ' A repeated code is ignored, so the first name stored for a code is kept; the name is
            ' the value and the code is the key.
            If .Contains(str名簿区分コード) = False Then
                .Add(str名簿区分名, str名簿区分コード)
            End If
        End With
    End Sub

    '取込開始ボタン
    Private Sub cmd自動_取込開始_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd自動_取込開始.Click
        Dim strメッセージ As String = ""
        Dim blnRet As Boolean = False

        ' The Tag is set by 異動データ自動取込設定表示 to the setting pattern number and is empty when no
        ' stored setting was shown, so this blocks starting without saved settings.
        If tabIdouJidou.Tag.ToString = "" Then
            strメッセージ = "自動取込設定データが登録されていないため、開始できません。"
            strメッセージ &= vbCrLf & "自動取込設定データを登録してください。"

            ShowErrorBox(AppGlobal.User, strメッセージ)
            Exit Sub
        End If

        ' The monitor program is expected in the sub10 folder under the application directory.
        Dim strプログラムファイル名 As String = My.Computer.FileSystem.CombinePath(My.Application.Info.DirectoryPath, "sub10\Mirenia sub010.exe")

        Try
            System.Diagnostics.Process.Start(strプログラムファイル名)
            blnRet = True

        Catch ex As Exception
            strメッセージ = "異動データ監視プログラムの実行でエラーが発生しました。"
            strメッセージ &= vbCrLf & strプログラムファイル名

            ShowErrorBox(AppGlobal.User, strメッセージ, ex)

        End Try
        ' The form closes only after the program has started; on failure it stays open after the
        ' message.
        If blnRet = True Then Me.Close()

    End Sub

    Private Function 異動データ自動取込設定データ取得(ByRef strメッセージ As String) As Boolean
        ' The automatic tab fields are cleared before the search, so no stale values remain if it
        ' fails. On failure the exception and SQL are shown and False is returned.
        Dim blnRet As Boolean = False

        '-----------------------------------------------------------------------
        '   設定枠の表示をクリアする
        '-----------------------------------------------------------------------
        txt自動_異動データファイル.Text = ""
        txt自動_異動データ監視フォルダ.Text = ""
        txt自動_異動データ保存先.Text = ""
        cmb自動_バッチパターン.Items.Clear()
        cmb自動_使用レイアウト.Items.Clear()
        cmb自動_執行日.Items.Clear()

        '-----------------------------------------------------------------------
        '   データ取得
        '-----------------------------------------------------------------------
        With mobj異動データ自動取込設定
            If .データ検索() = False Then
                strメッセージ = "異動データ自動取込設定情報の取得でエラーが発生しました。"
                Me.Error表示(strメッセージ, .発生例外, .実行SQL)
            Else
                blnRet = True
            End If
        End With
        Return blnRet
    End Function

    '自動取込設定の表示(初期表示時）
    Private Sub 異動データ自動取込設定データ表示()
        Dim blnMatch名簿区分 As Boolean = True

        '-----------------------------------------------------------------------
        '   初期表示
        '-----------------------------------------------------------------------
        With mobj異動データ自動取込設定
            ' With no stored records, -1 makes the tab take its defaults from the manual tab;
            ' otherwise the first record is shown.
            If .データ件数 <= 0 Then
                異動データ自動取込設定表示(-1)
            Else
                異動データ自動取込設定表示(0)
            End If
        End With
    End Sub

    Private Sub 異動データ自動取込設定表示(ByVal intIndex As Integer)
        ' True in automatic mode, where values loaded for the automatic tab are also pushed into
        ' the matching manual-tab controls.
        Dim blnMatch名簿区分 As Boolean = (mint手動自動区分 = 手動自動区分enum.自動)

        Dim バッチパターンコンボIndex As Integer
        Dim レイアウトコンボIndex As Integer

        Dim objDATA As Cホスト連携_異動データ自動取込設定.st異動データ自動取込設定
        objDATA = New Cホスト連携_異動データ自動取込設定.st異動データ自動取込設定

        '-----------------------------------------------------------------------
        '   表示項目へデータセット
        '   　取込設定データが取得できていないときは、手動取込側から
        '-----------------------------------------------------------------------
        バッチパターンコンボIndex = バッチパターン名コンボ設定(cmb自動_バッチパターン, False, True)
        ' Item 0 is selected first as a default, before a stored or copied pattern overrides it.
        cmb自動_バッチパターン.SelectedIndex = 0
        レイアウトコンボIndex = Me.レイアウトコンボ設定Sub(cmb自動_使用レイアウト, False)

        '手動取込側から執行日をコピーする
        '通常、最新の選挙法情報は手動取込画面に反映されているため、そのままコピーすればよい（自動取込側で編集できないようにする）
        執行日コンボ設定(cmb自動_執行日)

        ' -1 means no stored record, so the pattern number stays blank and Tag ends up empty.
        If intIndex < 0 Then
            objDATA.設定パターン番号 = ""

            'バッチパターンコンボと使用レイアウトが表示されているとき、それを設定
            Dim strデータパス As String = ""
            Dim strデータファイル名 As String = ""
            Dim strデータ保存先フォルダ As String = ""

            ' Index 0 of the manual batch pattern combo counts as unused, in which case the data
            ' file path is copied instead of the batch source path.
            If cmbバッチパターン名.SelectedIndex >= 1 Then  'バッチパターン名コンボが使用されているとき
                strデータパス = txtバッチOp変換元.Text
                cmb自動_バッチパターン.SelectedValue = cmbバッチパターン名.SelectedValue  'バッチパターン名
            Else 'データファイルが表示されていれば それを設定
                strデータパス = txtデータファイル.Text
            End If

            '異動データファイル名と異動データ監視フォルダを設定
            If strデータパス.Trim <> "" Then
                strデータファイル名 = Path.GetFileName(strデータパス)
                strデータ保存先フォルダ = Path.GetDirectoryName(strデータパス)
            End If
            txt自動_異動データファイル.Text = strデータファイル名
            txt自動_異動データ監視フォルダ.Text = strデータ保存先フォルダ
            txt自動_異動データ保存先.Text = ""

            '使用レイアウト
            If cmb自動_使用レイアウト.Items.Count >= レイアウトコンボIndex + 1 Then
                cmb自動_使用レイアウト.SelectedIndex = レイアウトコンボIndex
            End If
        Else
            objDATA = mobj異動データ自動取込設定.データ(intIndex)

            With objDATA
                txt自動_異動データファイル.Text = .異動データファイル名
                txt自動_異動データ監視フォルダ.Text = .異動データ監視フォルダ
                txt自動_異動データ保存先.Text = .異動データ保存先フォルダ

                If Not IsNothing(.実行バッチパターン番号) Then
                    cmb自動_バッチパターン.SelectedValue = .実行バッチパターン番号
                    ' A stored pattern number that is not in the combo leaves index -1, so it
                    ' falls back to item 0.
                    If cmb自動_バッチパターン.SelectedIndex < 0 Then cmb自動_バッチパターン.SelectedIndex = 0
                    If blnMatch名簿区分 = True Then
                        cmbバッチパターン名.SelectedValue = .実行バッチパターン番号
                    End If
                End If

                If Not IsNothing(.取込対象名簿区分) AndAlso _
                   Not IsNothing(.取込対象執行日) AndAlso _
                   .取込対象執行日 <> "" Then

                    Dim strコンボ表示データ As String
                    Dim str名簿区分名 As String = ""
                    ' An unknown list kind code yields an empty name, so the rebuilt text still
                    ' starts with the date but carries no name.
                    If mcol名簿区分.Contains(.取込対象名簿区分) = True Then
                        str名簿区分名 = mcol名簿区分.Item(.取込対象名簿区分).ToString
                    End If
                    strコンボ表示データ = 執行日コンボ表示データ編集(AppGlobal.Format.ParseDate(.取込対象執行日), str名簿区分名)

                    cmb自動_執行日.Text = strコンボ表示データ
                    ' In automatic mode the same rebuilt text is also assigned to the manual tab's
                    ' execution date combo.
                    If blnMatch名簿区分 = True Then
                        cmb執行日.Text = strコンボ表示データ
                    End If
                End If

                If Not IsNothing(.使用レイアウト番号) Then cmb自動_使用レイアウト.SelectedValue = .使用レイアウト番号

            End With
        End If
        ' Tag records the pattern number, empty when nothing was stored, and cmd自動_取込開始 checks it
        ' before starting.
        tabIdouJidou.Tag = objDATA.設定パターン番号

    End Sub

    '異動データ監視フォルダの選択
    Private Sub cmd参照_異動データ監視_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd参照_異動データ監視.Click
        Dim strメッセージ As String = "異動データを監視するフォルダを指定してください"
        Me.フォルダ選択(txt自動_異動データ監視フォルダ, strメッセージ)

    End Sub

    '異動データ保存先フォルダの選択
    Private Sub cmd参照_異動データ保存先_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd参照_異動データ保存先.Click
        Dim strメッセージ As String = "異動データを保存するフォルダを指定してください"
        Me.フォルダ選択(txt自動_異動データ保存先, strメッセージ)
    End Sub

    Private Sub フォルダ選択(ByRef ctlText As ControlBasisTextbox, ByVal strメッセージ As String)
        ' The folder dialog opens at the box's current trimmed text, and the chosen path is
        ' written back only when the dialog returns True, so cancelling leaves the box unchanged.
        Dim dlg As New Cファイルダイアログ
        Dim strフォルダPath As String = ""
        If ctlText.Text.Trim <> "" Then strフォルダPath = ctlText.Text.Trim

        With dlg
            .ダイアログタイトル = strメッセージ
            If .フォルダ選択(strフォルダPath) = True Then
                ctlText.Text = strフォルダPath
            End If
        End With
    End Sub

End Class
