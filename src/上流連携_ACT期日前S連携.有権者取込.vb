' Replaces the server's elector ledger data with rows read from a local source database. T_有権者取り込み
' first clears three server tables, then reads each sendai row joined with its memo (senmem) and
' return (senbak) rows. 選挙人台帳登録データ設定 turns each row into a ledger structure, using 異動情報設定, 異動情報追加
' and データ変換, and collects per-row logic errors as text built by 論理エラー情報編集. The loop then registers
' the structure through C選挙人台帳管理 and counts the outcome, and registration failures are formatted
' by 登録エラーログ編集 and written by 登録エラーログ出力. Option Compare Text makes this file's string "=" and "<>"
' tests case-insensitive, but Dictionary lookups keep their own comparer.
Option Compare Text

Imports System.Text
Imports Microsoft.Office.Interop
Imports Mirenia.Constants
Imports System.Data.Common

Partial Public Class 上流連携_ACT期日前S連携
    Inherits 上流連携_Basis


    ''' <summary>
    ''' 選挙人台帳転入
    ''' </summary>
    ''' <param name="cmdServer">サーバー接続Command</param>
    ''' <param name="cmdMdb">MDB接続Command</param>
    ''' <param name="dat執行日">執行日</param>
    ''' <param name="str名簿区分">名簿区分</param>
    ''' <returns>エラー情報構造体</returns>
    ''' <remarks>通常、各指示メソッドから呼ばれる</remarks>
    Private Function T_有権者取り込み(ByRef cmdServer As DbCommand,
                                  ByRef cmdMdb As DbCommand,
                                  ByVal dat執行日 As DateTime,
                                  ByVal str名簿区分 As String) As stエラー情報
        ' Returned to the caller; it keeps its default (no error) unless the Catch block fills it.
        Dim stcエラー情報 As New stエラー情報
        Dim ddrMdb As DbDataReader = Nothing                      ' データリーダー(Mdb)
        Dim intCount As Integer                             ' 件数
        Dim blnKey_登録Select As Boolean                    ' SELECTの結果
        Dim intCnt As Integer                               ' 各処理で取り扱う件数用
        Dim adoDb As CDB
        Dim stc選挙人台帳 As C選挙人台帳管理.st選挙人台帳
        Dim clss選挙人台帳管理 As C選挙人台帳管理
        Dim sqlString As String                             ' 実行SQL文字列
        Dim sbエラー As New System.Text.StringBuilder                  ' 論理名表示用StringBuilder 
        Dim sb論理エラー As New StringBuilder               ' 論理エラー内容格納用StringBuilder
        Dim sb登録エラー As New StringBuilder
        Dim intCountMdb As Integer
        Dim blnKey_DBAction As Boolean
        Dim blnKey_DELEAction As Boolean
        Dim strProcess As String = ""                    ' 処理過程
        Dim strログ管理 As String = ""
        ' Assigning Nothing to a structure gives every counter the value zero.
        Dim stc処理件数 As st処理件数 = Nothing             ' 処理件数用構造体
        Dim strログタイトル As String = "選挙人台帳情報"         ' 処理件数ログ項目名称

        取り込み開始時処理(strログタイトル, True)

        '●ＡＤＯ設定
        adoDb = Nothing
        ' Any database kind other than SQL Server gets the Jet wrapper.
        If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
            AdoDB設定("S", adoDb)
        Else
            AdoDB設定("J", adoDb)
        End If
        ' The manager gets both the ADO wrapper and cmdServer, so its registrations run on the
        ' same command that performs the deletes below.
        clss選挙人台帳管理 = New C選挙人台帳管理(adoDb)

        With clss選挙人台帳管理
            .SetDbCommand(cmdServer)
            ' This string-to-enum conversion runs before the Try, so a failure here goes to the
            ' caller instead of into stcエラー情報.
            .名簿区分 = CType(str名簿区分, ElectionListKind)
            .執行日 = dat執行日
        End With

        stc選挙人台帳 = Nothing
        sqlString = ""
        ddrMdb = Nothing

        ' An exception in any step below, from the deletes to the read loop, is stored in
        ' stcエラー情報. The reader is still closed and the end-of-import processing still runs after
        ' the Try.
        Try
            'サーバー側の削除処理
            strProcess = "サーバー側の選挙人台帳の削除"
            処理状態表示(strProcess)
            strログ管理 = Now.ToLongTimeString & "選挙人台帳　全件削除開始"
            ' The server tables are cleared before the source is read, so the import replaces data
            ' instead of merging it. A failure here stops the import before any reading.
            sqlString = SqlDeleteAll("選挙人台帳")
            cmdServer.CommandText = sqlString

            ' ExecuteNonQuery returns the affected row count, which goes into the log text.
            intCount = cmdServer.ExecuteNonQuery()
            strログ管理 = strログ管理 + vbCrLf + Now.ToLongTimeString & "選挙人台帳　全件削除終了 " + intCount.ToString + " 件"

            'サーバー側の削除処理
            strProcess = "サーバー側の選挙人異動情報の削除"
            処理状態表示(strProcess)
            strログ管理 = strログ管理 + vbCrLf + Now.ToLongTimeString & "選挙人異動情報 全件削除開始"
            sqlString = SqlDeleteAll("選挙人異動情報")
            cmdServer.CommandText = sqlString

            intCount = cmdServer.ExecuteNonQuery()
            strログ管理 = strログ管理 + vbCrLf + Now.ToLongTimeString & "選挙人異動情報 全件削除終了 " + intCount.ToString + " 件"

            'サーバー側の削除処理
            strProcess = "サーバー側の入場券返送情報の削除"
            処理状態表示(strProcess)
            strログ管理 = strログ管理 + vbCrLf + Now.ToLongTimeString & "入場券返送情報 全件削除開始"
            sqlString = SqlDeleteAll("入場券返送情報")
            cmdServer.CommandText = sqlString

            intCount = cmdServer.ExecuteNonQuery()
            strログ管理 = strログ管理 + vbCrLf + Now.ToLongTimeString & "入場券返送情報 全件削除終了 " + intCount.ToString + " 件"

            ''-----------------------------------------------------------------------------
            '' 選挙人台帳情報の取り込み
            ''-----------------------------------------------------------------------------
            '●ローカル側の件数読み込み処理
            strProcess = "指定されたＤＢからの選挙人台帳情報の件数読み込み"
            処理状態表示(strProcess)
            strログ管理 = strログ管理 + vbCrLf + Now.ToLongTimeString & "sendai 件数取得開始"

            ' The count only sets the progress bar maximum; the loop below runs until Read returns
            ' False.
            sqlString = "SELECT COUNT(*) AS cnt FROM sendai"
            cmdMdb.CommandText = sqlString
            intCountMdb = DbDataInt32(cmdMdb.ExecuteScalar())

            strログ管理 = strログ管理 + vbCrLf + Now.ToLongTimeString & "sendai 件数取得終了 " + intCountMdb.ToString + " 件"
            進捗表示(0, intCountMdb)

            'ローカル側のデータ読み出し
            strProcess = "指定されたＤＢからの選挙人台帳情報の読み込み"
            処理状態表示(strProcess)
            strログ管理 = strログ管理 + vbCrLf + Now.ToLongTimeString & "sendai 読込開始"

            ' LEFT JOINs keep sendai rows that have no memo or return record, and their m_ and b_
            ' columns then arrive empty. A sendai row matching several senmem or senbak rows is
            ' read once per match.
            sqlString = "SELECT * FROM sendai as d"
            sqlString = sqlString & " LEFT JOIN senmem as m"
            sqlString = sqlString & " ON m_hd = d_hd AND m_kojin = d_kojin"
            sqlString = sqlString & " LEFT JOIN senbak as b"
            sqlString = sqlString & " ON b_hdid = d_hd AND b_wkey = d_kojin AND b_sday = d_sday"
            cmdMdb.CommandText = sqlString
            ddrMdb = cmdMdb.ExecuteReader()

            Do While ddrMdb.Read
                ' Exit Try leaves the loop and the Try without setting error information, so a
                ' cancelled import returns no error and keeps the counts reached so far.
                If mbln取込中止 Then
                    Exit Try
                End If
                stc処理件数.読込 += 1
                ' Writes one progress line to the log text every 10000 rows.
                If stc処理件数.読込 Mod 10000 = 0 Then
                    strログ管理 = strログ管理 + vbCrLf + Now.ToLongTimeString & "sendai 読込終了 " + stc処理件数.読込.ToString + " 件"
                End If

                '正常時のデータ設定
                strProcess = "指定されたＤＢからの選挙人台帳情報の読み込み"

                ' Both builders collect text for one row only, so they are emptied before each
                ' row.
                sb論理エラー.Length = 0             '論理エラー内容クリア
                sb登録エラー.Length = 0            '登録エラー内容クリア
                ' Returns False only when the personal code is missing; other problems only add
                ' text to sb論理エラー.
                blnKey_DELEAction = 選挙人台帳登録データ設定(ddrMdb, stc選挙人台帳, sb論理エラー)

                ' A header with a separator and the personal code is put in front of the row's
                ' error lines. A row without a personal code shows 個人コード「Null」.
                If sb論理エラー.Length <> 0 Then
                    ' 論理エラー内容出力
                    sbエラー.Length = 0
                    sbエラー.Append(vbCrLf & "----------------------------------------")
                    sbエラー.Append(vbCrLf & "個人コード「" & stc選挙人台帳.個人番号 & "」")
                    sb論理エラー.Insert(0, sbエラー.ToString)
                    mlog取り込み.単純ログ出力(sb論理エラー.ToString)
                End If

                'サーバー側への登録処理
                strProcess = "サーバー側の選挙人台帳の登録"

                ' Reset for each row so a row that is not registered is never counted with the
                ' previous row's result.
                blnKey_登録Select = False
                blnKey_DBAction = False
                If blnKey_DELEAction Then
                    With clss選挙人台帳管理     'サーバー側の取り込み処理ルーチン
                        blnKey_DBAction = .選挙人台帳登録(stc選挙人台帳, False, False)
                    End With
                End If

                ' Rows with logic errors are still registered, except a row without a personal code,
                ' which is not registered and counts as a logic error. Each row read adds exactly one to
                ' 正常登録, 論理エラー or 登録エラー, so after a full run 読込 equals the sum of the three. A row
                ' that has logic errors but fails to register counts only as a registration error.
                If Not blnKey_DELEAction Then
                    stc処理件数.論理エラー += 1
                ElseIf blnKey_DBAction Then
                    If (sb論理エラー.Length <> 0) Then
                        stc処理件数.論理エラー += 1
                    Else
                        stc処理件数.正常登録 += 1
                    End If
                Else
                    stc処理件数.登録エラー += 1

                    With clss選挙人台帳管理
                        ' If the exception message repeats the error text, a generic message is
                        ' used instead, because 登録エラーログ編集 already writes the exception message as
                        ' the detail line.
                        Dim strエラー As String = .エラー内容

                        ' エラーログ作成
                        If Not IsNothing(.発生例外) AndAlso .発生例外.Message = strエラー Then
                            strエラー = "選挙人台帳情報の登録でエラーが発生しました。"
                        End If

                        登録エラーログ編集(sb登録エラー, strエラー, .発生例外, .実行SQL)

                        登録エラーログ出力(sb登録エラー.ToString)
                    End With
                End If

                ' 進捗表示・件数表示
                進捗表示(stc処理件数.読込, 0) 'ステータスバー
                処理件数表示(lbl読込件数_有権者, stc処理件数.読込)
                処理件数表示(lbl正常件数_有権者, stc処理件数.正常登録)
                処理件数表示(lbl論理エラー件数_有権者, stc処理件数.論理エラー)
                処理件数表示(lbl登録エラー件数_有権者, stc処理件数.登録エラー)
            Loop

        Catch ex As Exception
            '例外が発生した時の処理
            stcエラー情報.Isエラー = True
            ' strProcess names the step in progress; inside the loop it is the read or the
            ' register step of the current row.
            stcエラー情報.strメッセージ = strProcess & "でエラーが発生しました。"
            stcエラー情報.objException = ex
            ' During the loop this still holds the source SELECT, because registration SQL is kept
            ' by the manager and logged separately.
            stcエラー情報.strエラーSql = sqlString
        End Try

        ' The reader stays Nothing if the failure came before ExecuteReader; otherwise it is
        ' closed after a normal end, a cancel or an exception.
        If Not ddrMdb Is Nothing Then ddrMdb.Close()

        strログ管理 = strログ管理 + vbCrLf + Now.ToLongTimeString & "sendai 読込終了 " + stc処理件数.読込.ToString + " 件"

        ' 処理件数ログ出力
        取り込み終了時処理(strログタイトル, stc処理件数, True)

        Return stcエラー情報

    End Function

    ''' <summary>
    ''' Only the codes "S" and "J" assign a wrapper; any other code leaves objAdoDB as the caller
    ''' passed it.
    ''' </summary>
    Private Sub AdoDB設定(ByVal strDbType As String,
                          ByRef objAdoDB As CDB)
        Select Case strDbType
            Case "S"                            'サーバー側設定処理
                objAdoDB = New CDB_SqlServer
            Case "J"                            '移行元設定処理
                objAdoDB = New CDB_Jet
        End Select

    End Sub

    ''' <summary>
    ''' Maps one joined row onto the ledger structure. Most missing required values, bad dates,
    ''' over-length texts and unknown codes only add logic-error text, and the row is still
    ''' registered. Only a missing personal code makes the result False, and then the row is not
    ''' registered.
    ''' </summary>
    Private Function 選挙人台帳登録データ設定(ByRef ddrMdb As DbDataReader,
                                  ByRef obj選挙人台帳 As C選挙人台帳管理.st選挙人台帳,
                                  ByRef sb論理エラー As StringBuilder) As Boolean
        Dim blnKey As Boolean = True          '設定OKキー True：OK　False：エラー
        Dim dat作業日付 As DateTime
        Dim str_改行無し As String = Nothing
        Dim obj_データ As Object = Nothing
        Dim str_wk As String

        ' 構造体初期化
        obj選挙人台帳 = Nothing
        obj選挙人台帳.データ設定 = True                                ' 一時データ設定TRUEでスタート（全てつっかえ棒、帳票出力判定）
        ' Starts with an empty array (upper bound -1), so 異動情報追加 can use Length as the next free
        ' index.
        obj選挙人台帳.異動情報 = New C選挙人台帳管理.st選挙人異動情報(-1) {}

        'カラム処理(1/2)'----------------------------------------------------------------------------------------------------
        '個人番号
        obj選挙人台帳.個人番号 = DbDataString(ddrMdb("d_kojin"), Nothing)
        If IsNothing(obj選挙人台帳.個人番号) = True Then
            ' Stores "Null" so the caller's log header has text to show for this row.
            obj選挙人台帳.個人番号 = "Null"
            sb論理エラー.Append(論理エラー情報編集("個人番号(d_kojin)", "Null", "必須項目データ未設定"))
            blnKey = False
        End If
        '投票区
        obj選挙人台帳.投票区 = DbDataString(ddrMdb("d_tou"), Nothing)
        If IsNothing(obj選挙人台帳.投票区) = True Then
            sb論理エラー.Append(論理エラー情報編集("投票区(d_tou)", "Null", "必須項目データ未設定"))
        End If
        '簿冊番号
        obj選挙人台帳.簿冊番号 = DbDataString(ddrMdb("d_bo"), Nothing)

        '頁番号
        obj選挙人台帳.頁番号 = DbDataString(ddrMdb("d_pj"), Nothing)

        '行番号
        obj選挙人台帳.行番号 = DbDataString(ddrMdb("d_gyo"), Nothing)
        If IsNothing(obj選挙人台帳.行番号) = True Then
            sb論理エラー.Append(論理エラー情報編集("行(d_gyo)", "Null", "必須項目データ未設定"))
        End If
        '性別
        obj選挙人台帳.性別 = DbDataString(ddrMdb("d_sex"), Nothing)
        If IsNothing(obj選挙人台帳.性別) = True Then
            sb論理エラー.Append(論理エラー情報編集("性別(d_sex)", "Null", "必須項目データ未設定"))
        End If
        'バーコード
        obj選挙人台帳.バーコード = DbDataString(ddrMdb("d_wkey"), Nothing)
        '在外選挙人証の番号
        obj選挙人台帳.在外選挙人証番号 = DbDataString(ddrMdb("d_zaigai"), Nothing)
        '世帯（連番）
        obj選挙人台帳.世帯コード = DbDataString(ddrMdb("d_setai"), Nothing)
        '続柄コード
        obj選挙人台帳.続柄コード = DbDataString(ddrMdb("d_zokugaracd"), Nothing)
        'カナ氏名
        obj選挙人台帳.カナ氏名 = DbDataString(ddrMdb("d_kana"), Nothing)
        If IsNothing(obj選挙人台帳.カナ氏名) = True Then
            sb論理エラー.Append(論理エラー情報編集("カナ氏名(d_kana)", "Null", "必須項目データ未設定"))
        End If
        '漢字氏名
        obj選挙人台帳.漢字氏名 = DbDataString(ddrMdb("d_kanji"), Nothing)
        If IsNothing(obj選挙人台帳.漢字氏名) = True Then
            sb論理エラー.Append(論理エラー情報編集("漢字氏名(d_kanji)", "Null", "必須項目データ未設定"))
        End If

        '生年月日
        str_wk = DbDataString(ddrMdb("d_bday"), Nothing)
        ' In VB, Nothing compares equal to "", so both a null and an empty value are reported as
        ' missing here.
        If str_wk <> "" Then
            If 数値形式日付to日付(str_wk, dat作業日付) = True Then
                ' Dates of birth, move-in and movement dates are stored as "yyyyMMdd" text, while
                ' the correction and return dates below use "yyyy/MM/dd".
                obj選挙人台帳.生年月日 = AppGlobal.Format.ToGG(dat作業日付, "yyyyMMdd")
            Else
                sb論理エラー.Append(論理エラー情報編集("生年月日(d_bday)", str_wk, "不正日付"))
            End If
        Else
            sb論理エラー.Append(論理エラー情報編集("生年月日(d_bday)", "Null", "必須項目データ未設定"))
        End If

        '現住所(郵便番号)
        obj選挙人台帳.現住所郵便番号 = DbDataString(ddrMdb("d_gyubin"), Nothing)
        ' Hyphens are removed with no length check, so "123-4567" is stored as "1234567".
        If IsNothing(obj選挙人台帳.現住所郵便番号) = False Then
            obj選挙人台帳.現住所郵便番号 = obj選挙人台帳.現住所郵便番号.Replace("-", "")
        End If
        '現住所１
        str_wk = DbDataString(ddrMdb("d_gad1"), Nothing)
        ' The 80-character limit is applied first, then the result is checked for a missing
        ' required value.
        obj選挙人台帳.現住所１ = 文字数制限取り込み("現住所１(d_gad1)", 80, str_wk, sb論理エラー)
        If IsNothing(obj選挙人台帳.現住所１) = True Then
            sb論理エラー.Append(論理エラー情報編集("現住所１(d_gad1)", "Null", "必須項目データ未設定"))
        End If
        '現住所２
        str_wk = DbDataString(ddrMdb("d_gad2"), Nothing)
        obj選挙人台帳.現住所２ = 文字数制限取り込み("現住所２(d_gad2)", 80, str_wk, sb論理エラー)

        '転入届出日
        str_wk = DbDataString(ddrMdb("d_inday"), Nothing)
        ' Unlike the date of birth, an empty move-in notification date is not an error.
        If str_wk <> "" Then
            If 数値形式日付to日付(str_wk, dat作業日付) = True Then
                obj選挙人台帳.転入届出日 = AppGlobal.Format.ToGG(dat作業日付, "yyyyMMdd")
            Else
                sb論理エラー.Append(論理エラー情報編集("転入届出日(d_inday)", str_wk, "不正日付"))
            End If
        End If

        '前住所自治体コード
        obj選挙人台帳.前住所自治体コード = DbDataString(ddrMdb("d_ijcd"), Nothing)
        '前住所郵便番号
        str_wk = DbDataString(ddrMdb("d_iyubin"), Nothing)
        If IsNothing(str_wk) = False Then
            ' Hyphens are removed before the 7-character limit, so "123-4567" fits after it
            ' becomes "1234567".
            str_wk = str_wk.Replace("-", "")
        End If
        obj選挙人台帳.前住所郵便番号 = 文字数制限取り込み("前住所郵便番号(d_iyubin)", 7, str_wk, sb論理エラー)
        '前住所１
        str_wk = DbDataString(ddrMdb("d_iad1"), Nothing)
        obj選挙人台帳.前住所１ = 文字数制限取り込み("前住所１(d_iad1)", 80, str_wk, sb論理エラー)

        '前住所２
        str_wk = DbDataString(ddrMdb("d_iad2"), Nothing)
        obj選挙人台帳.前住所２ = 文字数制限取り込み("前住所２(d_iad2)", 80, str_wk, sb論理エラー)
        '異動先自治体コード
        obj選挙人台帳.異動先自治体コード = DbDataString(ddrMdb("d_mjcd"), Nothing)
        '異動先郵便番号
        obj選挙人台帳.異動先郵便番号 = DbDataString(ddrMdb("d_myubin"), Nothing)
        '異動先住所１
        str_wk = DbDataString(ddrMdb("d_mad1"), Nothing)
        obj選挙人台帳.異動先住所１ = 文字数制限取り込み("異動先住所１(d_mad1)", 80, str_wk, sb論理エラー)
        '異動先住所２
        str_wk = DbDataString(ddrMdb("d_mad2"), Nothing)
        obj選挙人台帳.異動先住所２ = 文字数制限取り込み("異動先住所２(d_mad2)", 80, str_wk, sb論理エラー)

        '選挙人属性（属性を変換）
        obj選挙人台帳.選挙人属性 = データ変換(ddrMdb, "d_zok", Nothing, "", mdic属性_選挙人属性, "属性→選挙人属性", sb論理エラー)

        '在宅／代理補助者氏名更新日
        obj選挙人台帳.在宅代理補助者氏名 = DbDataString(ddrMdb("d_dairi"), Nothing)

        'メモ
        str_wk = DbDataString(ddrMdb("m_mem1"), Nothing)
        ' The memo is set only when a senmem row matched. Each CR+LF becomes "↓" before the
        ' 200-character check, so a line break counts as one character: "ab"+CRLF+"c" becomes
        ' "ab↓c", which is 4 characters.
        If IsNothing(str_wk) = False Then
            str_wk = str_wk.Replace(vbCrLf, "↓")   'CR+LFを↓に置き換え
            obj選挙人台帳.メモ = 文字数制限取り込み("メモ１(m_mem1)", 200, str_wk, sb論理エラー)
        End If

        '特定外字フラグ
        obj選挙人台帳.特定外字フラグ = DbDataString(ddrMdb("d_gaiji"), Nothing)

        'カラム処理(2/2)'----------------------------------------------------------------------------------------------------

        ' 修正情報登録区分 = 1
        obj選挙人台帳.Is修正情報登録 = True

        '-----------------------------------------------------------------------------------------------
        '修正日
        str_wk = DbDataString(ddrMdb("d_hday"), Nothing)
        If str_wk <> "" Then
            If 数値形式日付to日付(str_wk, dat作業日付) = False Then
                sb論理エラー.Append(論理エラー情報編集("修正日(d_hday)", str_wk, "不正日付"))
            Else
                obj選挙人台帳.修正日 = AppGlobal.Format.ToGG(dat作業日付, "yyyy/MM/dd")
            End If
        End If

        '修正理由
        obj選挙人台帳.修正理由 = データ変換(ddrMdb, "d_hjiu", Nothing, "", mdic修正事由_修正理由, "修正事由→修正理由", sb論理エラー)

        '資格区分  無資格（0）
        obj選挙人台帳.資格区分 = "0"

        '異動情報の設定
        異動情報設定(ddrMdb, obj選挙人台帳, sb論理エラー)

        '返送受付日
        str_wk = DbDataString(ddrMdb("b_opday"), Nothing)
        ' Set only when a senbak row matched with a valid date. An invalid date logs an error and
        ' leaves the return flag, date and reason unset.
        If str_wk <> "" Then
            If 数値形式日付to日付(str_wk, dat作業日付) = False Then
                sb論理エラー.Append(論理エラー情報編集("返送受付日(b_opday)", str_wk, "不正日付"))
            Else
                obj選挙人台帳.Is入場券返送項目あり = True
                obj選挙人台帳.入場券返送日 = AppGlobal.Format.ToGG(dat作業日付, "yyyy/MM/dd")
                obj選挙人台帳.入場券返送理由 = DbDataString(ddrMdb("b_opcd"), Nothing)
            End If
        End If

        obj選挙人台帳.データ設定 = False      '一時データ設定TRUEを解除

        ' False only when the personal code was missing.
        Return blnKey
    End Function

    ''' <summary>
    ''' Tries four movement entries in a fixed order: transfer-out and resident registry with kind
    ''' "0", then election-board 1 and 2 with kind "1". Only entries whose reason yields a value are
    ''' added, so the array can end with zero to four items.
    ''' </summary>
    Private Sub 異動情報設定(ByRef ddrMdb As DbDataReader,
                          ByRef obj選挙人台帳 As C選挙人台帳管理.st選挙人台帳,
                          ByRef sb論理エラー As StringBuilder)
        Dim str異動区分_異動事由コード As String = ""
        Dim str異動区分_異動日 As String = ""
        Dim str異動区分_異動届出日 As String = ""
        Dim list_異動日 As New List(Of String)
        Dim str異動区分_異動日_転出異動日 As String = ""

        '転出 列名指定
        異動情報追加("d_outjiu", "0", "d_outmday", "転出異動日", "d_outtmday", "転出届出日", ddrMdb, obj選挙人台帳, sb論理エラー)

        '住基 列名指定
        異動情報追加("d_jjiu", "0", "d_jmday", "住基異動日", "d_jtmday", "住基届出日", ddrMdb, obj選挙人台帳, sb論理エラー)

        '登録 列名指定
        '異動区分＝選管、異動区分種別 = 異動以前名簿登録
        異動情報追加("d_sjiu1", "1", "d_smday1", "選管異動日１", "d_stmday1", "選管届出日１", ddrMdb, obj選挙人台帳, sb論理エラー)

        '取込データ移送
        異動情報追加("d_sjiu2", "1", "d_smday2", "選管異動日２", "", "", ddrMdb, obj選挙人台帳, sb論理エラー)

    End Sub

    ''' <summary>
    ''' Adds one movement entry to the end of the array when the reason column gives a value after
    ''' conversion. For example, after the transfer-out entry is added the length is 1, so the
    ''' resident-registry entry goes to index 1.
    ''' </summary>
    Private Sub 異動情報追加(ByVal str列名_異動事由コード As String,
                           ByVal str異動事由種別 As String,
                           ByVal str列名_異動日 As String,
                           ByVal str項目名_異動日 As String,
                           ByVal str列名_異動届出日 As String,
                           ByVal str項目名_異動届出日 As String,
                           ByRef ddrMdb As DbDataReader,
                           ByRef obj選挙人台帳 As C選挙人台帳管理.st選挙人台帳,
                           ByRef sb論理エラー As StringBuilder)
        Dim iCount As Integer = obj選挙人台帳.異動情報.Length
        Dim dat作業日付 As DateTime
        Dim str_wk As String = ""
        Dim str異動区分_異動届出日 As String = ""
        Dim str異動区分_異動日 As String = ""
        Dim str異動区分_異動事由コード As String = ""

        str異動区分_異動日 = ""
        str異動区分_異動届出日 = ""
        str異動区分_異動事由コード = ""

        str異動区分_異動事由コード = DbDataString(ddrMdb(str列名_異動事由コード), Nothing)

        '選挙人異動情報の書き込み    
        If str異動区分_異動事由コード <> "" Then
            ' An unknown code logs an error and makes the result Nothing, so no entry is added for
            ' it.
            str異動区分_異動事由コード = データ変換(ddrMdb, str列名_異動事由コード, Nothing, "", mdic異動事由_異動事由, "異動事由→異動事由", sb論理エラー)
        End If
        If IsNothing(str異動区分_異動事由コード) = False Then
            ' ReDim Preserve grows the array by one and keeps the entries already added.
            ReDim Preserve obj選挙人台帳.異動情報(iCount)

            '異動事由区分処理
            obj選挙人台帳.異動情報(iCount).異動事由種別 = str異動事由種別
            obj選挙人台帳.異動情報(iCount).異動事由コード = str異動区分_異動事由コード

            '異動日（異動年月日）
            str異動区分_異動日 = DbDataString(ddrMdb(str列名_異動日), Nothing)
            If str異動区分_異動日 <> "" Then
                ' A bad date logs an error but the entry stays, with its date left unset.
                If 数値形式日付to日付(str異動区分_異動日, dat作業日付) = True Then
                    obj選挙人台帳.異動情報(iCount).異動日 = AppGlobal.Format.ToGG(dat作業日付, "yyyyMMdd")
                Else
                    sb論理エラー.Append(論理エラー情報編集(str項目名_異動日 & "(" & str列名_異動日 & ")", str異動区分_異動日, "不正日付"))
                End If
            End If

            '異動届出日
            If str列名_異動届出日 <> "" Then
                str異動区分_異動届出日 = DbDataString(ddrMdb(str列名_異動届出日), Nothing)
                If str異動区分_異動届出日 <> "" Then
                    If 数値形式日付to日付(str異動区分_異動届出日, dat作業日付) = True Then
                        obj選挙人台帳.異動情報(iCount).異動届出日 = AppGlobal.Format.ToGG(dat作業日付, "yyyyMMdd")
                    Else
                        sb論理エラー.Append(論理エラー情報編集(str項目名_異動届出日 & "(" & str列名_異動届出日 & ")", str異動区分_異動届出日, "不正日付"))
                    End If
                End If
            End If

        End If

    End Sub

    Private Function 現在日時() As String
        ' Current date and time as "yyyy/MM/dd HH:mm:ss" text.
        Return AppGlobal.Format.ToGG(Now, "yyyy/MM/dd HH:mm:ss")
    End Function

    Private Sub 登録エラーログ出力(ByVal strログデータ As String)

        With mlog登録エラー

            ' The file name is set and the header written only on a call that finds the log path
            ' empty, before the first data.
            If .パス_取込ログ = "" Then
                .ファイル名指定初期設定(mstrログ名_登録エラー, "")
                .単純ログ出力(mstrログヘッダー)
            End If
            .単純ログ出力(strログデータ)

        End With

    End Sub

    ''' <summary>
    ''' Wraps the single SQL string into a one-element array and passes it to the array overload.
    ''' </summary>
    Private Sub 登録エラーログ編集(ByRef sb登録エラー As System.Text.StringBuilder, ByVal strエラー内容 As String, ByRef 発生例外 As Mirenia.MessageDialogErrorException, ByRef 実行SQL As String)
        登録エラーログ編集(sb登録エラー, strエラー内容, 発生例外, New String() {実行SQL})
    End Sub

    ''' <summary>
    ''' Adds a separator, the error text, the exception message if there is one, and the SQL
    ''' statements. With two statements A and B the SQL part reads "実行SQL", tab, A, then a new line,
    ''' tab, B. An empty array writes no SQL line.
    ''' </summary>
    Private Sub 登録エラーログ編集(ByRef sb登録エラー As StringBuilder, ByVal strエラー内容 As String, ByRef 発生例外 As Exception, ByRef 実行SQL() As String)
        sb登録エラー.Append(vbCrLf & "----------------------------------------")

        sb登録エラー.Append(vbCrLf & "エラー内容" & vbTab & strエラー内容)

        If Not IsNothing(発生例外) Then
            sb登録エラー.Append(vbCrLf & "エラー詳細" & vbTab & 発生例外.Message)
        End If

        If 実行SQL.Length >= 1 Then
            sb登録エラー.Append(vbCrLf & "実行SQL" & vbTab)
            For i As Integer = 0 To 実行SQL.Length - 1
                If i >= 1 Then
                    sb登録エラー.Append(vbCrLf & vbTab)
                End If
                sb登録エラー.Append(実行SQL(i))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Each entry starts with CR+LF and a tab, so appended entries form indented lines. For example
    ''' ("性別(d_sex)", "Null", "必須項目データ未設定") gives a line with 列「性別(d_sex)」, データ「Null」 and
    ''' エラー内容「必須項目データ未設定」 separated by tabs.
    ''' </summary>
    Private Function 論理エラー情報編集(ByVal str列 As String, ByVal strデータ As String, ByVal strエラー内容 As String) As String
        Return vbCrLf & vbTab & "列「" & str列 & "」" & _
                           vbTab & "データ「" & strデータ & "」" & _
                           vbTab & "エラー内容「" & strエラー内容 & "」"
    End Function

    ''' <summary>
    ''' Trims the column value. If the conversion table has entries, the trimmed value is looked up:
    ''' a missing key logs an error and gives Nothing, and a found key gives the mapped value. With
    ''' no table or an empty one, the trimmed value is returned unchanged, so " 12 " gives "12". A
    ''' null or blank value gives Nothing.
    ''' </summary>
    Private Function データ変換(ByRef ddrMdb As DbDataReader, ByVal str列名 As String, ByRef dicマスタ As Dictionary(Of String, String), ByVal strマスタ名 As String, ByRef dic変換テーブル As Dictionary(Of String, String), ByVal str変換テーブル名 As String, ByRef sb論理エラー As StringBuilder) As String
        Dim キー As String = Nothing
        Dim 結果 As String = Nothing
        Dim 値 As String = DbDataString(ddrMdb(str列名), Nothing)

        If IsNothing(値) = False AndAlso 値.Trim <> "" Then
            キー = 値.Trim

            If Not IsNothing(キー) Then
                If Not IsNothing(dic変換テーブル) AndAlso dic変換テーブル.Count >= 1 Then
                    If dic変換テーブル.TryGetValue(キー, 結果) = False Then
                        sb論理エラー.Append(論理エラー情報編集(str列名, キー, "変換マスタ(" & str変換テーブル名 & ")に未登録"))
                    End If
                Else
                    結果 = キー
                End If
            End If
        End If

        Return 結果
    End Function

    ''' <summary>
    ''' Combines the date of the first value with the time of the second, down to the millisecond.
    ''' </summary>
    Private Function 日時値(ByVal datDate As DateTime, ByVal datTime As DateTime) As DateTime
        Return New DateTime(datDate.Year, datDate.Month, datDate.Day, datTime.Hour, datTime.Minute, datTime.Second, datTime.Millisecond)
    End Function

    Private Function 端末値() As String
        ' The local computer name as reported by Windows Forms.
        Return System.Windows.Forms.SystemInformation.ComputerName
    End Function


End Class
