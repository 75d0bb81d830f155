' Validates and converts the import item grid (dgv取込項目) and manages saved batch patterns for the
' host data import form. Validation runs in two stages: 一覧未入力チェック colours empty or non-numeric
' start and width cells, and only if that passes does 一覧設定内容チェック build the item settings through
' 一覧項目設定値取得 and let Cホスト項目設定管理.設定チェック report conflicts. 一覧項目設定値取得 turns the %R, %J, %M and %j
' markers in the flag-value column into extra settings at other positions. The batch pattern
' handlers share mstr選択バッチパターン番号 and the Enabled state of cmbバッチパターン名, which keeps the selection
' handler idle while the list reloads. Option Compare Text makes the = and <> string comparisons
' here case-insensitive.
Option Compare Text

Partial Public Class ホスト連携_データ取込Basis
    Inherits Mirenia.ホスト連携_Basis

    '一覧で以下処理を避けるため　2009.08.20

    Private Function プロセス開始(ByVal str実行ファイル As String) As Exception
        ' Returns Nothing when the program started and exited normally, otherwise the exception
        ' caught while changing directory, starting or waiting.
        Dim objEx As Exception = Nothing

        Dim objプロセス As System.Diagnostics.Process
        Dim strカレント As String

        ' Saved so the working directory can be put back after the program ends, whether or not
        ' the start failed.
        strカレント = Environment.CurrentDirectory
        Try
            ' Relative paths used by the started program resolve from its own folder. A bare file
            ' name gives an empty directory here, and the assignment then throws; that exception
            ' is returned like any other.
            Environment.CurrentDirectory = System.IO.Path.GetDirectoryName(str実行ファイル)

            objプロセス = System.Diagnostics.Process.Start(str実行ファイル)
            ' Blocks the calling thread until the started program exits.
            objプロセス.WaitForExit()
            objプロセス.Dispose()
        Catch ex As Exception
            objEx = ex
        End Try
        If Environment.CurrentDirectory <> strカレント Then
            Environment.CurrentDirectory = strカレント
        End If
        Return objEx
    End Function

    ''' <summary>
    ''' Wraps one file into the one-element arrays that Zip圧縮 expects and returns its error
    ''' information unchanged. The entry inside the archive keeps only the file name, e.g.
    ''' C:\a\b.txt is stored as b.txt.
    ''' </summary>
    Private Function ZIP圧縮(ByVal str圧縮元ファイル As String, ByVal str圧縮先ファイル As String) As バックアップリストア共通.stエラー情報

        Dim objBackキャンセル As New バックアップリストア共通
        Dim strBack元ファイルパス() As String
        Dim strBack先ファイル名称() As String
        Dim stErrInfo As バックアップリストア共通.stエラー情報

        stErrInfo = New バックアップリストア共通.stエラー情報
        ReDim strBack元ファイルパス(0)
        ReDim strBack先ファイル名称(0)
        strBack元ファイルパス(0) = str圧縮元ファイル
        strBack先ファイル名称(0) = System.IO.Path.GetFileName(str圧縮元ファイル)
        stErrInfo = objBackキャンセル.Zip圧縮( _
                str圧縮先ファイル, _
                strBack元ファイルパス, _
                strBack先ファイル名称 _
            )
        Return stErrInfo
    End Function

    Private Sub ControlBasisButton5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ControlBasisButton5.Click
        '開発者用

        With Me
            ' Fills the four batch option boxes with fixed sample paths; nothing is saved until
            ' the update button is used.
            .txtバッチOp変換元.Text = "C:\dev\test\期日前バッチ\テスト１.txt"
            .txtバッチOpバッチ.Text = "C:\dev\test\期日前バッチ\バッチテスト１.bat"
            .txtバッチOp変換先.Text = "C:\dev\test\期日前バッチ\テスト１コピー.txt"
            .txtバッチOpバックアップ.Text = "C:\dev\test\期日前バッチ\バックアップ"
        End With


    End Sub


    ''' <summary>
    ''' Saves the displayed batch pattern, either as a new pattern or over the selected one, and
    ''' then reloads the pattern list while keeping a sensible selection.
    ''' </summary>
    Private Sub cmdバッチパターン更新_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdバッチパターン更新.Click
        Dim bln成功 As Boolean = False
        Dim strメッセージ As String = ""
        Dim st設定内容 As New Cホスト連携管理.stバッチパターン設定

        With Me

            st設定内容.バッチパターン名 = .cmbバッチパターン名.Text.Trim
            st設定内容.変換元 = .txtバッチOp変換元.Text.Trim
            st設定内容.バッチ = .txtバッチOpバッチ.Text.Trim
            st設定内容.変換先 = .txtバッチOp変換先.Text.Trim
            st設定内容.バックアップ = .txtバッチOpバックアップ.Text.Trim


            ' An empty name and the "（新規）" placeholder entry are both rejected, so a pattern can
            ' never be saved under the placeholder.
            If st設定内容.バッチパターン名 = "" OrElse st設定内容.バッチパターン名 = "（新規）" Then
                strメッセージ = "パターン名を入力してください。。"
                .ShowInformationBox(Me, strメッセージ)
                Exit Sub
            End If

            bln成功 = True
        End With

        If bln成功 Then

            ' With the save-as-new box checked, バッチパターン番号 is left at its default, so no existing
            ' number is passed to the data layer.
            If Me.chkパターン別名保存.Checked Then
                strメッセージ = "新しいパターンとして追加登録します。"
                strメッセージ &= vbCrLf & "よろしいですか？"
            Else
                st設定内容.バッチパターン番号 = mstr選択バッチパターン番号
                ' An empty selected number means the displayed pattern has never been registered,
                ' so the update becomes an addition.
                If mstr選択バッチパターン番号 = "" Then
                    strメッセージ = "表示されているパターンを追加登録します。"
                Else
                    strメッセージ = "登録済みのパターンを表示されている内容で更新します。"
                End If
                strメッセージ &= vbCrLf & "よろしいですか？"
            End If

            If Me.ShowQuestionBox(Me, strメッセージ, True) = False Then
                strメッセージ = ""
                Exit Sub
            End If


            ' On failure strメッセージ receives the error text that the error box shows below.
            bln成功 = mobjホスト連携管理.バッチパターン設定データ登録(st設定内容, strメッセージ)

            If bln成功 Then

                strメッセージ = "バッチパターン設定データを登録しました。"

                Me.ShowInformationBox(Me, strメッセージ)

                ' Kept before the reload, because reloading and the SelectedIndex reset lose the
                ' typed text.
                Dim strパターン名 As String = Me.cmbバッチパターン名.Text
                ' While disabled, the SelectedIndexChanged handler does nothing, so the reload and
                ' the reset to -1 neither overwrite mstr選択バッチパターン番号 nor redraw the boxes.
                Me.cmbバッチパターン名.Enabled = False
                ' The reload result replaces bln成功, so a failed reload still reaches the error
                ' box.
                bln成功 = バッチパターン設定データ取得(strメッセージ)
                Me.cmbバッチパターン名.SelectedIndex = -1
                Me.cmbバッチパターン名.Enabled = True

                ' The selection set after re-enabling fires the handler once. With two or more
                ' entries, a newly added pattern selects index 1, while an updated one is found
                ' again by its name.
                If Me.cmbバッチパターン名.Items.Count = 1 Then
                    Me.cmbバッチパターン名.SelectedIndex = 0
                ElseIf Me.cmbバッチパターン名.Items.Count >= 2 Then
                    If mstr選択バッチパターン番号 = "" Then
                        Me.cmbバッチパターン名.SelectedIndex = 1
                    Else
                        Me.cmbバッチパターン名.Text = strパターン名
                    End If
                End If
            End If

            If bln成功 = False Then
                Me.ShowErrorBox(AppGlobal.User, strメッセージ)
            End If
        Else

        End If

    End Sub

    Private Sub cmdバッチパターン削除_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdバッチパターン削除.Click
        Dim bln成功 As Boolean = False
        Dim strメッセージ As String = ""
        Dim st設定内容 As New Cホスト連携管理.stバッチパターン設定


        ' Only a registered pattern (non-empty number) can be deleted.
        If mstr選択バッチパターン番号 = "" Then
            Me.ShowInformationBox(Me, "表示されているパターンは未登録の状態です。")
            Exit Sub
        End If

        strメッセージ = "表示されているパターンを削除します。"
        strメッセージ &= vbCrLf & "よろしいですか？"

        If Me.ShowQuestionBox(Me, strメッセージ, True) = False Then
            strメッセージ = ""
            Exit Sub
        End If

        bln成功 = mobjホスト連携管理.バッチパターン設定データ削除(mstr選択バッチパターン番号, strメッセージ)

        With Me
            If bln成功 = False Then

                strメッセージ = "バッチパターン設定データの削除でエラーが発生しました。"
                ' The manager's own error text is appended in parentheses under the general
                ' message.
                strメッセージ &= vbCrLf & "(" & mobjホスト連携管理.エラー内容 & ")"
                Me.ShowErrorBox(AppGlobal.User, strメッセージ)

            Else

                strメッセージ = "バッチパターン設定データを削除しました。"
                Me.ShowInformationBox(Me, strメッセージ)

                ' Same reload sequence as after an update; after a delete the first list entry is
                ' selected and displayed.
                Me.cmbバッチパターン名.Enabled = False
                bln成功 = バッチパターン設定データ取得(strメッセージ)
                Me.cmbバッチパターン名.SelectedIndex = -1
                Me.cmbバッチパターン名.Enabled = True
                Me.cmbバッチパターン名.SelectedIndex = 0

            End If
        End With

    End Sub


    ''' <summary>
    ''' intIndex is a data index, one less than the combo index; any negative value shows a default
    ''' structure and so empties all four boxes.
    ''' </summary>
    Private Sub バッチパターン表示(ByVal intIndex As Integer)
        Dim st設定内容 As New Cホスト連携管理.stバッチパターン設定

        If intIndex >= 0 Then
            st設定内容 = mobjホスト連携管理.バッチパターン設定データ(intIndex)
        End If

        With Me
            .txtバッチOp変換元.Text = st設定内容.変換元
            .txtバッチOpバッチ.Text = st設定内容.バッチ
            .txtバッチOp変換先.Text = st設定内容.変換先
            .txtバッチOpバックアップ.Text = st設定内容.バックアップ
        End With

    End Sub

    Private Sub cmbバッチパターン名_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbバッチパターン名.SelectedIndexChanged
        Dim strメッセージ As String = ""
        Dim st設定内容 As New Cホスト連携管理.stバッチパターン設定
        Dim int選択Index As Integer

        With Me
            ' Skipped while the list is being reloaded (see the update and delete handlers).
            If .cmbバッチパターン名.Enabled Then

                'バッチパターン内容表示
                mstr選択バッチパターン番号 = .cmbバッチパターン名.SelectedValue.ToString
                mint選択バッチパターンIndex = .cmbバッチパターン名.SelectedIndex
                ' An entry with an empty value is treated as unregistered: -1 becomes -2 below and
                ' clears the boxes. Otherwise combo index 3, for example, displays data index 2.
                If mstr選択バッチパターン番号 = "" Then
                    int選択Index = -1
                Else
                    int選択Index = mint選択バッチパターンIndex
                End If
                バッチパターン表示(int選択Index - 1)
            End If
        End With

    End Sub

    ''' <summary>
    ''' Stops at the first stage that fails; the setting check runs only when every required start
    ''' and width cell is present and numeric. bln試食 is passed through to relax the start-position
    ''' rule.
    ''' </summary>
    Private Function 一覧入力チェック(ByRef strメッセージ As String, Optional bln試食 As Boolean = False) As Boolean
        Dim bln入力OK As Boolean = False

        With dgv取込項目
            If Not 一覧未入力チェック(bln試食) Then
                strメッセージ = "入力必須項目が未入力、または開始、桁欄に数値以外が入力されているため処理できません。"
            Else
                If Not 一覧設定内容チェック(mobj項目設定管理, strメッセージ) Then
                    ' Returns False, with strメッセージ already filled in by the setting check.
                    Exit Function
                End If
                bln入力OK = True
            End If
        End With

        Return bln入力OK
    End Function

    ''' <summary>
    ''' Columns 6 to 8 are the start, width and flag-value columns that both checks colour;
    ''' Color.Empty lets each cell fall back to the grid's default style.
    ''' </summary>
    Private Sub 一覧背景色クリア()
        Dim intRowIdx As Integer
        Dim intColIdx As Integer
        With dgv取込項目
            For intRowIdx = 0 To .RowCount - 1
                For intColIdx = 6 To 8
                    .Rows(intRowIdx).Cells(intColIdx).Style.BackColor = Color.Empty
                Next
            Next
        End With
    End Sub

    ''' <summary>
    ''' Checks every row instead of stopping early, so all bad cells are coloured in one pass.
    ''' Returns False if any start or width cell fails.
    ''' </summary>
    Private Function 一覧未入力チェック(ByVal bln試食 As Boolean) As Boolean
        Dim bln入力OK As Boolean = True
        Dim objCell As DataGridViewCell
        Dim strVal As String
        Dim intVal As Integer

        Dim intRowIdx As Integer = 0

        一覧背景色クリア()
        With dgv取込項目
            For intRowIdx = 0 To .Rows.Count - 1

                '開始は数値入力
                strVal = Me.取込項目一覧データ(6, intRowIdx).Trim
                objCell = .Item(6, intRowIdx)
                ' An empty start is an error only when column 3 marks the row as required, and
                ' with bln試食 set it is coloured without failing the check.
                If strVal = "" Then
                    If Me.取込項目一覧データ(3, intRowIdx).Trim <> "" Then
                        objCell.Style.BackColor = エラー背景色
                        If bln試食 = False Then
                            bln入力OK = False
                        End If
                    End If
                ElseIf AppGlobal.Format.TryParseInteger(strVal, intVal) = False Then
                    objCell.Style.BackColor = エラー背景色
                    bln入力OK = False
                End If

                strVal = Me.取込項目一覧データ(7, intRowIdx).Trim
                objCell = .Item(7, intRowIdx)
                If strVal = "" Then
                    ' An empty width fails only for fixed-length files (format index 0) when the
                    ' row is required or has a start. For example, start "10" with an empty width
                    ' colours the width cell and returns False.
                    If Me.cmbファイル形式.SelectedIndex = 0 Then
                        '固定長ファイル用の場合
                        If Me.取込項目一覧データ(3, intRowIdx).Trim <> "" OrElse _
                           Me.取込項目一覧データ(6, intRowIdx).Trim <> "" Then
                            objCell.Style.BackColor = エラー背景色
                            bln入力OK = False
                        End If
                    End If
                ElseIf AppGlobal.Format.TryParseInteger(strVal, intVal) = False Then
                    objCell.Style.BackColor = エラー背景色
                    bln入力OK = False
                End If

            Next

            Return bln入力OK
        End With

    End Function

    ''' <summary>
    ''' Builds the settings from the grid, runs the manager's check for the chosen format, colours
    ''' the offending cells and gathers one message line per kind of error. strメッセージ is changed only
    ''' when the check fails.
    ''' </summary>
    Private Function 一覧設定内容チェック(ByRef obj項目設定管理 As Cホスト項目設定管理, ByRef strメッセージ As String) As Boolean
        Dim bln設定内容OK As Boolean = False
        Dim f形式 As Cホスト項目設定管理.ファイル形式enum
        Dim intIdx As Integer
        Dim st設定チェックエラー As Cホスト項目設定管理.st項目設定エラー
        ' Entry i is read back as grid row i; with no rows the array is empty.
        Dim aryst設定チェックエラー(Me.dgv取込項目.Rows.Count - 1) As Cホスト項目設定管理.st項目設定エラー

        Me.一覧項目設定値取得(obj項目設定管理)

        ' Format index 1 means CSV; every other index, including -1, is treated as fixed-length.
        If Me.cmbファイル形式.SelectedIndex = 1 Then
            f形式 = Cホスト項目設定管理.ファイル形式enum.ＣＳＶ
        Else
            f形式 = Cホスト項目設定管理.ファイル形式enum.固定長
        End If

        bln設定内容OK = obj項目設定管理.設定チェック(f形式, aryst設定チェックエラー)

        If bln設定内容OK = False Then

            ' Collects the row flags into one summary, so each kind of message appears once
            ' however many rows share it.
            With st設定チェックエラー
                For intIdx = 0 To aryst設定チェックエラー.GetUpperBound(0)

                    If aryst設定チェックエラー(intIdx).bln先頭重複 Then
                        .bln先頭重複 = True
                        Me.dgv取込項目.Item(6, intIdx).Style.BackColor = エラー背景色
                    End If
                    ' An overlap involves both start and width, so both cells are coloured.
                    If aryst設定チェックエラー(intIdx).bln項目重なり Then
                        .bln項目重なり = True
                        Me.dgv取込項目.Item(6, intIdx).Style.BackColor = エラー背景色
                        Me.dgv取込項目.Item(7, intIdx).Style.BackColor = エラー背景色
                    End If
                    If aryst設定チェックエラー(intIdx).bln幅不統一 Then
                        .bln幅不統一 = True
                        Me.dgv取込項目.Item(7, intIdx).Style.BackColor = エラー背景色
                    End If
                    If aryst設定チェックエラー(intIdx).bln該当値未設定_複数項目 Then
                        .bln該当値未設定_複数項目 = True
                        Me.dgv取込項目.Item(8, intIdx).Style.BackColor = エラー背景色
                    End If
                    If aryst設定チェックエラー(intIdx).bln該当値未設定_フラグ項目 Then
                        .bln該当値未設定_フラグ項目 = True
                        Me.dgv取込項目.Item(8, intIdx).Style.BackColor = エラー背景色
                    End If

                    If aryst設定チェックエラー(intIdx).bln該当値同一 Then
                        .bln該当値同一 = True
                        Me.dgv取込項目.Item(8, intIdx).Style.BackColor = エラー背景色
                    End If
                    If aryst設定チェックエラー(intIdx).bln該当値桁数オーバー Then
                        .bln該当値桁数オーバー = True
                        Me.dgv取込項目.Item(8, intIdx).Style.BackColor = エラー背景色
                    End If
                    If aryst設定チェックエラー(intIdx).bln該当値入力不正 Then
                        .bln該当値入力不正 = True
                        Me.dgv取込項目.Item(8, intIdx).Style.BackColor = エラー背景色
                    End If

                Next intIdx
            End With

            ' Each message line starts with vbCrLf, so a non-empty message begins with a line
            ' break.
            strメッセージ = ""

            If st設定チェックエラー.bln先頭重複 Then
                strメッセージ &= vbCrLf & _
                       "複数の項目に同一の先頭位置が設定されています。"
            End If
            If st設定チェックエラー.bln項目重なり Then
                strメッセージ &= vbCrLf & _
                       "項目の位置が重なる先頭位置と幅の設定が行われています。"
            End If
            If st設定チェックエラー.bln幅不統一 Then
                strメッセージ &= vbCrLf & _
                       "複数の項目に同一の先頭位置を設定する場合は「桁」に同一値を設定してください。"
            End If
            If st設定チェックエラー.bln該当値未設定_複数項目 Then
                strメッセージ &= vbCrLf & _
                       "複数の項目に同一の先頭位置を設定する場合は「フラグ事項」欄に各項目の該当値を設定してください。"
            End If
            If st設定チェックエラー.bln該当値未設定_フラグ項目 Then
                strメッセージ &= vbCrLf & _
                       "フラグ項目および異動事由の項目には「フラグ事項」欄に各項目の該当値を設定してください。"
            End If

            If st設定チェックエラー.bln該当値同一 Then
                strメッセージ &= vbCrLf & _
                       "同一の先頭位置の項目の該当値には異なる値を設定してください。"
            End If

            If st設定チェックエラー.bln該当値桁数オーバー Then
                strメッセージ &= vbCrLf & _
                       "各項目の該当値は「桁」に設定した文字数以下の値を設定してください。"
            End If
            If st設定チェックエラー.bln該当値入力不正 Then
                strメッセージ &= vbCrLf & _
                       "「フラグ事項」欄の入力内容に誤りがあります。"
            End If

        End If

        Return bln設定内容OK
    End Function

    ''' <summary>
    ''' Clears the manager, copies the option checkboxes into it, then adds one setting per grid row
    ''' that has an item code and a start position, plus companion settings made from the flag-value
    ''' markers.
    ''' </summary>
    Private Sub 一覧項目設定値取得(ByRef obj項目設定管理 As Cホスト項目設定管理)

        Dim bln都道府県 As Boolean
        Dim bln政令指定都市 As Boolean
        Dim intIdx As Integer
        Dim st設定 As New Cホスト項目設定管理.st項目設定
        Dim aryst複数項目条件(-1) As Cホスト項目設定管理.st項目設定    '複数該当場合に取込用の設定で参照
        Dim intPos As Integer
        Dim strarySpl() As String
        Dim str複数項目条件情報 As String
        Dim int項目位置, intLen As Integer


        With obj項目設定管理
            .設定クリア()

            .オプション_日付エラー修正 = Me.chk日付エラー修正.Checked
            .オプション_日付All9読み飛ばし = Me.chk日付All9読み飛ばし.Checked
            .オプション_異動事由なし異動日読み飛ばし = Me.chk異動事由なし異動日読み飛ばし.Checked

            .オプション_全角変換 = Me.chk全角変換.Checked
            ' An empty box gives a one-element array holding an empty string, not an empty array.
            .オプション_未設定異動事由コード = Split(Me.txt無効異動事由コード.Text.Trim, ",")

            ' Element 0 holds the start position and element 1 the code.
            ReDim .オプション_最新異動無効化異動事由コード(1)
            .オプション_最新異動無効化異動事由コード(0) = Me.txt最新異動無効化異動事由開始位置.Text.Trim
            .オプション_最新異動無効化異動事由コード(1) = Me.txt最新異動無効化異動事由コード.Text.Trim

            .オプション_市区町村住所削除 = Me.chk市区町村名削除.Checked
            .オプション_自治体住所削除 = Me.chk自治体削除.Checked
            .オプション_カナ氏名変換 = Me.chk半角カナ.Checked
            .オプション_異動先住所 = Me.chk異動住所.Checked
            .オプション_異動先00国外 = Me.chk異動先00国外.Checked

        End With

        bln都道府県 = False
        bln政令指定都市 = False

        With dgv取込項目

            For intIdx = 0 To .Rows.Count - 1
                ' Rows without an item code or a start position are skipped entirely.
                If Me.取込項目一覧データ(0, intIdx) <> "" AndAlso _
                   Me.取込項目一覧データ(6, intIdx).Trim <> "" Then
                    st設定.str項目CD = Me.取込項目一覧データ(0, intIdx)
                    ' Item codes 102 and 103 are tracked for the address-splitting option set
                    ' after the loop.
                    If st設定.str項目CD = "102" Then
                        bln都道府県 = True
                    End If
                    If st設定.str項目CD = "103" Then
                        bln政令指定都市 = True
                    End If
                    st設定.str項目名 = Me.取込項目一覧データ(4, intIdx)
                    ' Column 3 marks the item as required and column 11 marks it as not allowing
                    ' Null; any non-empty text sets the flag.
                    st設定.bln必須 = Not (Me.取込項目一覧データ(3, intIdx) = "")
                    st設定.str属性 = Me.取込項目一覧データ(1, intIdx)
                    st設定.str個別属性 = Me.取込項目一覧データ(2, intIdx)
                    st設定.blnNull不可 = Not (Me.取込項目一覧データ(11, intIdx) = "")


                    ' For date items the type comes from the display format in column 5, for time
                    ' items from column 5 as entered, and for every other item from the width
                    ' column.
                    If st設定.str属性 = "date" OrElse _
                       st設定.str属性 = "dateI" Then
                        st設定.str型 = mobjホスト連携管理.日付表示用to日付形式(Me.取込項目一覧データ(5, intIdx))
                    ElseIf st設定.str属性 = "time" Then
                        st設定.str型 = Me.取込項目一覧データ(5, intIdx).Trim
                    Else
                        st設定.str型 = Me.取込項目一覧データ(7, intIdx).Trim
                    End If
                    st設定.str幅 = Me.取込項目一覧データ(7, intIdx).Trim
                    st設定.str該当値 = Me.取込項目一覧データ(8, intIdx)

                    ' The same structure is reused for every row, so these fields are reset each
                    ' time.
                    st設定.int行番号 = intIdx
                    st設定.int代替 = 0
                    st設定.int結合 = 0
                    st設定.int複数項目条件 = 0
                    st設定.複数項目条件情報 = Nothing
                    st設定.str設定不正 = Nothing
                    st設定.str登録デフォルト値 = Nothing


                    intPos = -1
                    strarySpl = Nothing
                    ' The markers are tested in the order %R, %J, %M, %j and the first one found
                    ' wins. For "%R 25+3", the text after the marker splits into "25" and "3",
                    ' giving a companion of width "3" at start position 25; without a "+" the
                    ' width is "".
                    intPos = st設定.str該当値.IndexOf("%R")
                    If intPos >= 0 Then
                        ReDim aryst複数項目条件(0)
                        aryst複数項目条件(0) = st設定
                        strarySpl = st設定.str該当値.Substring(intPos + 2).Trim.Split("+")
                        If strarySpl.Length >= 2 Then
                            aryst複数項目条件(0).str幅 = strarySpl(1)
                        Else
                            aryst複数項目条件(0).str幅 = ""
                        End If
                        aryst複数項目条件(0).int代替 = 2

                        st設定.int代替 = 1
                    Else
                        intPos = st設定.str該当値.IndexOf("%J")
                        If intPos >= 0 Then
                            ReDim aryst複数項目条件(0)
                            aryst複数項目条件(0) = st設定
                            strarySpl = st設定.str該当値.Substring(intPos + 2).Trim.Split("+")

                            If strarySpl.Length >= 2 Then
                                aryst複数項目条件(0).str幅 = strarySpl(1)
                            Else
                                aryst複数項目条件(0).str幅 = ""
                            End If

                            aryst複数項目条件(0).int結合 = 2
                            ' Attributes starting with "z" are joined with a full-width space, all
                            ' others with a half-width space.
                            If Microsoft.VisualBasic.Left(aryst複数項目条件(0).str属性, 1) = "z" Then
                                aryst複数項目条件(0).str結合区切り = "　"
                            Else
                                aryst複数項目条件(0).str結合区切り = " "
                            End If

                            st設定.str結合区切り = aryst複数項目条件(0).str結合区切り
                            st設定.int結合 = 1
                        Else
                            intPos = st設定.str該当値.IndexOf("%M")
                            If intPos >= 0 Then
                                ' The text after %M is passed untrimmed; 複数項目条件解析 splits it and
                                ' fills both the companion list and the position list.
                                str複数項目条件情報 = st設定.str該当値.Substring(intPos + 2)
                                複数項目条件解析(str複数項目条件情報, st設定, aryst複数項目条件, strarySpl)
                            Else
                                intPos = st設定.str該当値.IndexOf("%j")
                                If intPos >= 0 Then
                                    ReDim aryst複数項目条件(0)
                                    aryst複数項目条件(0) = st設定
                                    strarySpl = st設定.str該当値.Substring(intPos + 2).Trim.Split("+")
                                    If strarySpl.Length >= 2 Then
                                        aryst複数項目条件(0).str幅 = strarySpl(1)
                                    Else
                                        aryst複数項目条件(0).str幅 = ""
                                    End If
                                    aryst複数項目条件(0).int結合 = 2
                                    aryst複数項目条件(0).str結合区切り = ""

                                    st設定.str結合区切り = aryst複数項目条件(0).str結合区切り
                                    st設定.int結合 = 1
                                End If
                            End If
                        End If
                    End If
                    ' The main setting is registered under the trimmed start-position text from
                    ' column 6.
                    obj項目設定管理.設定追加(Me.取込項目一覧データ(6, intIdx).Trim, st設定)

                    ' intPos holds the result of the last marker search, so it is non-negative
                    ' only when one of the four markers matched.
                    If intPos >= 0 Then
                        intLen = 0
                        For int項目位置 = 0 To aryst複数項目条件.GetUpperBound(0)
                            ' Companion i is registered at position text i; a position that does
                            ' not parse as an integer is skipped silently.
                            If Integer.TryParse(strarySpl(int項目位置), intLen) Then
                                obj項目設定管理.設定追加(strarySpl(int項目位置), aryst複数項目条件(int項目位置))
                            End If
                        Next
                    End If


                End If
            Next
            ' Address splitting is enabled only when the box is checked and item 102 is present
            ' but item 103 is not.
            If chk住所１分割.Checked AndAlso _
               bln都道府県 AndAlso Not bln政令指定都市 Then
                obj項目設定管理.オプション_住所１分割 = True
            Else
                obj項目設定管理.オプション_住所１分割 = False
            End If
        End With

    End Sub

    ''' <summary>
    ''' Parses comma-separated "position:read value→registered value" entries. It creates one
    ''' companion setting per distinct non-zero position, widened to the longest read value, stores
    ''' entries that have an arrow as conditions, and takes the entry without an arrow as the
    ''' default registered value.
    ''' </summary>
    Private Sub 複数項目条件解析(ByVal str条件入力内容 As String, ByRef obj項目設定 As Cホスト項目設定管理.st項目設定, ByRef obj項目設定2() As Cホスト項目設定管理.st項目設定, ByRef str位置() As String)

        obj項目設定.int複数項目条件 = 1
        Dim strSep() As String
        Dim intIdx As Integer
        Dim int設定数, int位置 As Integer
        Dim bln位置有効 As Boolean
        Dim bln位置一致 As Boolean
        Dim bln取得他 As Boolean
        Dim strBk項目位置 As String
        Dim strBk読込値 As String
        Dim strBk登録値 As String

        strSep = str条件入力内容.Trim.Split(",")
        int設定数 = 0
        int位置 = -1
        ' Both output arrays start empty; the caller reads their upper bound to know how many
        ' companions were made.
        ReDim str位置(int位置)
        ReDim obj項目設定2(int位置)

        For intIdx = 0 To strSep.Length - 1

            bln位置有効 = True
            ' An entry with no colon, or with the colon first, keeps position "0" and so creates
            ' no companion.
            strBk項目位置 = "0"
            strBk読込値 = ""
            strBk登録値 = ""
            bln取得他 = Me.複数項目条件情報取得(strSep(intIdx), strBk項目位置, strBk読込値, strBk登録値)
            bln位置一致 = False

            If strBk項目位置 <> "" AndAlso strBk項目位置 <> "0" Then

                ' After Exit For, int位置 points at the matching companion, which the width check
                ' below relies on.
                For int位置 = 0 To int設定数 - 1
                    If str位置(int位置) = strBk項目位置 Then
                        bln位置一致 = True
                        Exit For
                    End If
                Next

                If bln位置一致 = False Then
                    int設定数 = int設定数 + 1
                    int位置 = int設定数 - 1
                    ReDim Preserve obj項目設定2(int位置)
                    ReDim Preserve str位置(int位置)
                    obj項目設定2(int位置) = obj項目設定
                    obj項目設定2(int位置).int複数項目条件 = -1
                    ' Starts at one character and grows below. For "30:A→1,30:BC→2,9", one
                    ' companion at "30" ends with width 2, and "9" becomes the default value.
                    obj項目設定2(int位置).str幅 = 1
                    str位置(int位置) = strBk項目位置
                End If

                If CInt(obj項目設定2(int位置).str幅) < strBk読込値.Length Then
                    With obj項目設定2(int位置)
                        .str幅 = strBk読込値.Length.ToString
                    End With
                End If
            End If

            If bln取得他 Then
                obj項目設定.str登録デフォルト値 = strBk登録値
            Else
                ' The condition array grows to the entry's index, so entries without an arrow
                ' leave default slots between conditions.
                ReDim Preserve obj項目設定.複数項目条件情報(intIdx)
                ' A position that is not an integer leaves 0 in the condition and marks the
                ' setting with a validity message.
                bln位置有効 = Integer.TryParse(strBk項目位置, obj項目設定.複数項目条件情報(intIdx).int位置)
                obj項目設定.複数項目条件情報(intIdx).str読込値 = strBk読込値

                obj項目設定.複数項目条件情報(intIdx).str登録値 = strBk登録値

                If bln位置有効 = False Then
                    obj項目設定.str設定不正 = "%Mの位置情報設定不正"
                End If

            End If
        Next

    End Sub

    ''' <summary>
    ''' Splits one entry at the first ":" and then at the first "→". Returns True when there is no
    ''' arrow, i.e. the entry is the default value. For "30:A→1" this gives position "30", read
    ''' value "A", registered value "1" and returns False.
    ''' </summary>
    Private Function 複数項目条件情報取得(ByVal str複数項目設定内容 As String, ByRef str項目位置 As String, ByRef str読込値 As String, ByRef str登録値 As String) As Boolean
        Dim bln他 As Boolean
        Dim intPos As Integer

        intPos = str複数項目設定内容.IndexOf(":")
        If intPos >= 0 Then
            ' A colon or arrow at index 0 leaves the caller's preset value in place.
            If intPos >= 1 Then
                str項目位置 = str複数項目設定内容.Substring(0, intPos).Trim
            End If
            str複数項目設定内容 = str複数項目設定内容.Substring(intPos + 1)
        End If
        intPos = str複数項目設定内容.IndexOf("→")
        If intPos >= 0 Then
            If intPos >= 1 Then
                ' Only trailing spaces are removed, so leading spaces remain part of the read
                ' value; the registered value is kept exactly as entered.
                str読込値 = str複数項目設定内容.Substring(0, intPos).TrimEnd
            End If
            str複数項目設定内容 = str複数項目設定内容.Substring(intPos + 1)
        End If

        str登録値 = str複数項目設定内容

        bln他 = (intPos < 0)

        Return bln他
    End Function

    ''' <summary>
    ''' Default indexed access by column and row; an empty cell reads as "" so callers can call Trim
    ''' without a null check.
    ''' </summary>
    Default Protected Property 取込項目一覧データ(ByVal intCol As Integer, ByVal intRow As Integer) As String
        Get
            Dim objVal As Object = dgv取込項目.Item(intCol, intRow).Value
            If objVal Is Nothing Then
                objVal = ""
            End If
            Return objVal.ToString
        End Get
        Set(ByVal value As String)
            dgv取込項目.Item(intCol, intRow).Value = value
        End Set
    End Property
End Class
