' Builds the value of each output field for the host transfer from the current DbDataReader row.
' TstrT is the entry point: it reads the raw value according to the field settings
' (election-specific columns as "t" plus the election number plus the name, movement-reason
' columns with a leading "_", other columns by name), maps coded values through the conversion
' masters, then formats by the last character of 変換区分 and pads or joins the result. Helper
' functions derive the qualification code from the highest-priority movement reason and the
' admission-ticket return flags. 異動事由マスタ取得 and コード変換用マスタ取得 fill the mobj arrays that these helpers
' read, so they must run before any row is formatted. Option Compare Text makes = and Select Case
' comparisons in this file case-insensitive.
Option Compare Text

Imports System.Data.Common

Partial Public Class ホスト連携_ホスト転送
    Inherits ホスト連携_Basis

    '================================================================================
    '   【メンバー変数】
    '================================================================================

    '20111027 稼動自治体コード取得方法を変更

    '転送項目名（遷移先と共通である必要のある項目）

    '================================================================================
    '   【JV2005追加】
    '================================================================================

#Region " 転送項目データの取得 "

#Region " 入場券返送情報（有無／フラグ）出力 "

    ''' <summary>
    ''' Returns "1" or "0" for the presence field. For either flag field it returns "1" or "0" only
    ''' when the presence column is non-empty, and "" otherwise. Example: presence empty, field is
    ''' the return flag, gives "".
    ''' </summary>
    Private Function 入場券返送情報出力(ByVal str出力項目名 As String, ByRef objDR As DbDataReader) As String

        Dim str返送情報 As String = ""
        Dim str有無 As String = ""
        Dim str返送フラグ As String = ""

        ' The presence column is read for every case because both flag outputs depend on it.
        str有無 = NullToSpace(objDR.Item(mstr転送項目_入場券返送情報有無)).ToString()
        Select Case str出力項目名
            Case mstr転送項目_入場券返送情報有無
                If str有無 <> "" Then
                    str返送情報 = "1"
                Else
                    str返送情報 = "0"
                End If

            Case mstr転送項目_入場券返送フラグ
                '返送情報のフラグが立つのは、投票所入場券の返送を行っている選挙のみ
                If str有無 <> "" Then
                    str返送フラグ = NullToSpace(objDR.Item(mstr転送項目_入場券返送フラグ)).ToString()
                    If str返送フラグ <> "" Then
                        str返送情報 = "1"
                    Else
                        str返送情報 = "0"
                    End If
                End If

            Case mstr転送項目_入場券再発行フラグ
                '返送情報のフラグが立つのは、投票所入場券の返送を行っている選挙のみ
                If str有無 <> "" Then
                    str返送フラグ = NullToSpace(objDR.Item(mstr転送項目_入場券再発行フラグ)).ToString()
                    If str返送フラグ <> "" Then
                        str返送情報 = "1"
                    Else
                        str返送情報 = "0"
                    End If
                End If

        End Select

        Return str返送情報

    End Function

#End Region

#Region " 最優先異動事由資格出力 "

    ''' <summary>
    ''' Walks mobj異動事由 in its loaded order (DataI ascending) and stops at the first reason whose
    ''' "_"-prefixed column is non-empty. Codes 11/12/13 are passed over while the transfer-out
    ''' cancellation column is set, so a lower-priority reason can win. The chosen code is then
    ''' mapped to a one-character output code, or "" when nothing matches.
    ''' </summary>
    Private Function 最優先異動事由資格出力(ByRef objDR As DbDataReader) As String
        Dim idx As Integer = 0
        Dim str資格 As String = ""
        Dim str資格NEC As String = ""
        Dim str転出取消 As String = ""
        Dim str転出異動区分 As String = ""
        Dim str異動区分 As String = ""
        Dim str異動事由名 As String = ""

        ' The in-prefecture column takes precedence, and the out-of-prefecture column is read only
        ' when it is empty.
        str転出異動区分 = NullToSpace(objDR.Item("_県内転出")).ToString()
        If str転出異動区分 = "" Then
            str転出異動区分 = NullToSpace(objDR.Item("_県外転出")).ToString()
        End If

        '転出（県内または県外）があり、転出取消がある場合は、転出なしとする
        If str転出異動区分 <> "" _
            AndAlso NullToSpace(objDR.Item("_転出取消")).ToString() <> "" Then
            str転出異動区分 = ""
        End If

        For idx = 0 To mobj異動事由.Length - 1

            Dim intIdx As Integer = idx

            'クエリに利用している異動日の項目名
            str異動事由名 = "_" & mobj異動事由(intIdx).str異動事由名
            str異動区分 = NullToSpace(objDR.Item(str異動事由名)).ToString()

            If str異動区分 <> "" Then
                Select Case str異動区分

                    Case "11", "12", "13"
                        str転出取消 = NullToSpace(objDR.Item("_転出取消")).ToString()
                        If str転出取消 = "" Then
                            ' When the matched reason has no host code, the qualification stays ""
                            ' but the search still ends.
                            If mobj異動事由(intIdx).strホスト側異動事由コード <> "" Then
                                str資格 = str異動区分
                            End If
                            Exit For
                        End If

                    Case Else
                        If mobj異動事由(intIdx).strホスト側異動事由コード <> "" Then
                            str資格 = str異動区分
                        End If
                        Exit For

                End Select

            End If

        Next

        Dim str転入 As String
        ' Code "33" is replaced by the transfer-out movement class when there is one. Otherwise
        ' the first two digits of the destination and operating municipality codes are compared: a
        ' match, or a missing code, gives "13" and a mismatch gives "12". Example: "131016"
        ' against "132012" gives "13", while "271004" against "132012" gives "12".
        If str資格 = "33" Then
            If str転出異動区分 <> "" Then
                str資格 = str転出異動区分
            Else
                '異動先自治体コードがあればそれを参照し、県内・県外からの転入を判断する
                str転入 = NullToSpace(objDR.Item("異動先自治体コード")).ToString()
                If str転入 = "" _
                        OrElse mstr稼動自治体コード = "" _
                        OrElse Strings.Left(str転入, 2) = Strings.Left(mstr稼動自治体コード, 2) Then
                    str資格 = "13"
                Else
                    str資格 = "12"
                End If
            End If
        End If

        ' "32" and "33" yield "3" only when mstr名簿区分 is "0", and "" otherwise. Any code not listed
        ' also yields "".
        Select Case str資格
            Case "14", "52", "34"
                str資格NEC = "0"
            Case "32", "33"
                If mstr名簿区分 = "0" Then
                    str資格NEC = "3"
                End If
            Case "11", "41", "42", "43", "51", "21", "31"
                str資格NEC = "2"
            Case "13"
                str資格NEC = "4"
            Case "12"
                str資格NEC = "5"
        End Select

        Return str資格NEC

    End Function

#End Region

#Region " 異動３ヶ月前チェック "

    ''' <summary>
    ''' Both dates are compared as yyyyMMdd integers, so the result is True when the movement date
    ''' falls on or before mdat３ヶ月前. A null or empty date gives False.
    ''' </summary>
    Private Function 異動日３ヶ月経過(ByVal obj異動日 As Object) As Boolean

        Dim int異動日 As Integer
        Dim intUketsukeDate As Integer

        intUketsukeDate = AppGlobal.Format.ToGG(mdat３ヶ月前, "yyyyMMdd")   '受付日
        異動日３ヶ月経過 = False
        If NullToSpace(obj異動日).ToString <> "" Then
            int異動日 = AppGlobal.Format.ToGG(obj異動日, "yyyyMMdd")
            If int異動日 <= intUketsukeDate Then '３ヶ月以上前か
                異動日３ヶ月経過 = True
            End If
        End If

    End Function

#End Region

#Region " 転送項目からデータを取得 "

    ''' <summary>
    ''' 転送項目に設定されたデータを抽出した項目より取得します。
    ''' </summary>
    ''' <param name="obj転送項目">出力する転送項目オブジェクト</param>
    ''' <param name="objDR">抽出されているデータレコード</param>
    ''' <returns>転送項目に設定されたデータ</returns>       
    ''' <remarks></remarks>
    Private Function TstrT(ByRef obj転送項目 As Cホスト転送管理.st転送項目, _
                           ByRef objDR As DbDataReader, _
                           ByRef bln有効異動データ有無チェック As Boolean, _
                           ByRef bln異動出力データあり As Boolean, _
                           ByRef bln投票出力データあり As Boolean, _
                           ByVal bln次結合 As Boolean, _
                           ByVal str結合 As String _
                           ) As String

        'データの取得
        Dim str取得データ As String = ""
        ' Pad character for the final output. vbNullChar marks values that must not be
        ' right-padded.
        Dim chr結合区切り文字 As Char = " "
        Dim strフィールド名 As String = ""
        Dim str異動事由出力 As String

        Dim obj対象項目 As Object
        Dim bln複数対応 As Boolean = False

        ' When this test fails the raw value stays "", but the formatting below still runs. For
        ' example, "N" with 桁数Int 5 outputs "00000".
        If obj転送項目.フィールド名.Trim <> "" _
            AndAlso obj転送項目.Is抽出実行 = True Then

            '-------------------------------------------------------------------------------------------------------------
            ' 選挙番号があり。同一書式での出力でない場合
            '     ・処理ＩＤが存在する場合のみ出力対象
            '-------------------------------------------------------------------------------------------------------------
            If obj転送項目.選挙番号 <> "" Then

                If obj転送項目.フィールド名 = mstr転送項目_抄本区分AGS Then
                    ' The election kind comes from mint選挙区分 at the election number minus one, so
                    ' election "1" uses index 0. This path does not set bln投票出力データあり.
                    str取得データ = 最優先異動事由出力(objDR, bln異動出力データあり, obj転送項目.フラグOFF値, mint選挙区分(CInt(obj転送項目.選挙番号) - 1))
                Else
                    strフィールド名 = "t" & obj転送項目.選挙番号 & "処理ID"
                    ' An empty "t{n}処理ID" column means the row has no data for that election, and
                    ' the value stays "".
                    If NullToSpace(objDR.Item(strフィールド名)).ToString() = "" Then
                        ' 出力項目がなければ出力対象となるデータではない
                    Else

                        bln投票出力データあり = True

                        Select Case obj転送項目.フィールド名
                            Case mstr転送項目_投票処理区分NEC
                                str取得データ = 投票処理区分出力(obj転送項目.選挙番号, objDR)

                            Case mstr転送項目_投票状態別日付
                                str取得データ = 投票状態別日付出力(obj転送項目.選挙番号, objDR)

                            Case mstr転送項目_投票状態別交付日
                                str取得データ = 投票状態別交付日出力(obj転送項目.選挙番号, objDR)

                            Case Else
                                strフィールド名 = "t" & obj転送項目.選挙番号 & obj転送項目.フィールド名
                                obj対象項目 = objDR.Item(strフィールド名)

                                ' The "日" test comes first. A name ending in "日時" ends in "時", so
                                ' it falls through to the second test.
                                If Strings.Right(obj転送項目.フィールド名, 1) = "日" Then
                                    str取得データ = AppGlobal.Format.ToGG(obj対象項目, "yyyyMMdd")
                                ElseIf Strings.Right(obj転送項目.フィールド名, 2) = "日時" Then
                                    str取得データ = AppGlobal.Format.ToGG(obj対象項目, "yyyyMMddHHmmss")
                                Else
                                    str取得データ = NullToSpace(objDR.Item(strフィールド名)).ToString()
                                End If
                        End Select
                    End If
                End If

                '-------------------------------------------------------------------------------------------------------------
                ' 選挙番号がない場合、異動区分が指定されている場合
                '-------------------------------------------------------------------------------------------------------------
            Else
                ' The return value is not used. The call is made for the flag it sets through
                ' bln異動出力データあり. Clearing the ByRef flag stops later fields of the same record from
                ' repeating the call.
                If bln有効異動データ有無チェック = True Then       '有効な異動データがあった場合
                    str異動事由出力 = 最優先異動事由出力(objDR, bln異動出力データあり, "", CType(0, ElectionWorkKind))
                    bln有効異動データ有無チェック = False
                End If

                strフィールド名 = obj転送項目.フィールド名

                Select Case strフィールド名
                    Case "執行日", "修正日", "入場券返送日", "問い合わせ日", "入場券再発行日"
                        obj対象項目 = objDR.Item(strフィールド名)
                        str取得データ = AppGlobal.Format.ToGG(obj対象項目, "yyyyMMdd")

                    Case "転出異動日"
                        str取得データ = 種別別最優先異動日出力(1, objDR, "異動日")

                    Case "住基異動日"
                        str取得データ = 種別別最優先異動日出力(2, objDR, "異動日")

                    Case "選管異動日"
                        str取得データ = 種別別最優先異動日出力(3, objDR, "異動日")

                    Case "異動日"
                        str取得データ = 種別別最優先異動日出力(0, objDR, "異動日")

                    Case "異動届出日"
                        str取得データ = 種別別最優先異動日出力(0, objDR, "異動届出日")

                    Case "執行日ID"
                        str取得データ = mstr執行日ＩＤ

                    Case mstr転送項目_資格NEC
                        str取得データ = 最優先異動事由資格出力(objDR)

                    Case mstr転送項目_入場券返送情報有無, mstr転送項目_入場券返送フラグ, mstr転送項目_入場券再発行フラグ
                        str取得データ = 入場券返送情報出力(strフィールド名, objDR)

                    Case mstr転送項目_年齢
                        str取得データ = get年齢(objDR)

                    Case Else
                        '異動事由の項目は、項目名称に「_」を付けて取得

                        If Is異動事由項目(strフィールド名) = True Then
                            ' Movement-reason columns are selected with an underscore prefix, the
                            ' same way 最優先異動事由資格出力 reads them.
                            str取得データ = NullToSpace(objDR.Item("_" & strフィールド名)).ToString()
                        Else

                            '==================================================
                            '2010/12/01　HIT8000対応
                            '汎用の項目取得ロジックを適用
                            str取得データ = NullToSpace(objDR.Item(strフィールド名)).ToString()
                            '==================================================

                        End If
                End Select
            End If

            ' The conversion applies to values from both branches. コード変換 returns the value
            ' unchanged when no master row matches.
            Select Case obj転送項目.フィールド名

                Case "投票状態"
                    ' When the checkbox is on, status "6" is mapped directly to "2" and bypasses
                    ' the status master.
                    If Me.chk区分変換.CheckState = CheckState.Checked _
                            AndAlso str取得データ = "6" Then
                        str取得データ = "2"   '仮抹消者は2に置き換える
                    Else
                        str取得データ = コード変換(str取得データ, mobj投票状態)
                    End If

                Case "受付区分"
                    str取得データ = コード変換(str取得データ, mobj受付区分)

                Case "名簿区分"
                    str取得データ = コード変換(str取得データ, mobj名簿区分)

                Case "投票事由"
                    str取得データ = コード変換(str取得データ, mobj投票事由)

            End Select
        End If


        ' Only the last character of 変換区分 decides the format. Under Option Compare Text a
        ' lowercase "w" also selects Case "W".
        Select Case Strings.Right(obj転送項目.変換区分, 1)

            Case "N"
                ' The value is always zero-filled, even when empty. Example: "12" with 桁数Int 5
                ' gives "00012". PadLeft does not shorten longer values.
                str取得データ = str取得データ.Trim.PadLeft(obj転送項目.桁数Int, "0")
                chr結合区切り文字 = vbNullChar

            Case "S"
                ' An empty value stays empty and keeps the space pad character, so it is
                ' space-filled at the end.
                If str取得データ.Trim <> "" Then
                    str取得データ = str取得データ.Trim.PadLeft(obj転送項目.桁数Int, "0")
                    chr結合区切り文字 = vbNullChar
                End If

            Case "C"
            ' Full-width padding is used, and the wide-character conversion happens only for
            ' Shift-JIS output.
            Case "K"
                '全角の時文字コードをShiftJisに変換する
                If 文字コード指定取得() = Cテキストベース.EncodingEnum.ShiftJis Then
                    str取得データ = StrConv(str取得データ, VbStrConv.Wide)
                End If
                chr結合区切り文字 = "　"

            Case "F"
                ' The trimmed value is looked up in フラグ複数, and the output is the trimmed ON or OFF
                ' value.
                str取得データ =
                        IIf(
                            obj転送項目.フラグ複数.Contains(Trim(str取得データ)), Trim(obj転送項目.フラグON値), Trim(obj転送項目.フラグOFF値)
                        ).ToString

            Case "D"
            Case "W"
                ' Only 8-character values are converted. yyyyMMdd is split into yyyy/MM/dd before
                ' ToJP formats it as gyyMMdd.
                If Len(Trim(str取得データ)) = 8 Then
                    '小文字の w は数字表記の元号
                    If Strings.Right(obj転送項目.変換区分, 1).Equals("w") Then
                        str取得データ = AppGlobal.Format.ToJP(Strings.Left(str取得データ, 4) & "/" & Mid(str取得データ, 5, 2) & "/" & Strings.Right(str取得データ, 2), "gyyMMdd", EraNameTextKind.NUMBER)
                    Else
                        str取得データ = AppGlobal.Format.ToJP(Strings.Left(str取得データ, 4) & "/" & Mid(str取得データ, 5, 2) & "/" & Strings.Right(str取得データ, 2), "gyyMMdd", EraNameTextKind.UPPER)
                    End If
                End If
        End Select

        ' Precedence is: a field joined to the next one is only trimmed; a field with join digits
        ' is appended to str結合; otherwise the value is padded unless the pad character is
        ' vbNullChar.
        If bln次結合 = True Then
            str取得データ = Trim(str取得データ)
        ElseIf obj転送項目.結合桁数Int >= 1 Then
            If obj転送項目.変換区分 = mstr変換区分_TJ Then
                ' Example: str結合 "AB", data "CD", 桁数Int 1, separator "-", 結合桁数Int 6. The join
                ' first becomes "AB-", then "AB-CD", and padding makes it "AB-CD-".
                If str結合.Length >= 1 AndAlso str取得データ.Length >= 1 Then '結合元・出力元にデータがある時のみ区切り文字で繋ぐ
                    str結合 &= "".PadLeft(obj転送項目.桁数Int, obj転送項目.結合区切り文字)
                End If
                str取得データ = str結合 & str取得データ
                str取得データ = str取得データ.PadRight(obj転送項目.結合桁数Int, obj転送項目.結合区切り文字)
            Else
                str取得データ = str結合 & str取得データ
            End If
        ElseIf chr結合区切り文字 <> vbNullChar Then
            ' PadRight only lengthens, so values longer than 桁数Int are output in full.
            str取得データ = Trim(str取得データ).PadRight(obj転送項目.桁数Int, chr結合区切り文字)
        End If

        Return str取得データ

    End Function

#End Region

#End Region

    Private Sub Set_On(ByRef objTextbox As ControlBasisTextbox)

    End Sub

    Private Sub Set_Off(ByRef objTextbox As ControlBasisTextbox)

    End Sub

    Private Sub Set_On(ByRef objTextbox As ControlBasisTextboxDate)

    End Sub

    Private Sub Set_Off(ByRef objTextbox As ControlBasisTextboxDate)

    End Sub

    ''' <summary>
    ''' The folder of the current path is passed to the save dialog as its starting location.
    ''' Example: "C:\out\a.txt" gives "C:\out". A path with no backslash, or one only at index 0,
    ''' gives "".
    ''' </summary>
    Private Sub cmd参照_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd参照.Click

        Dim strFileName As String = ""
        Dim objファイルダイアログ As New Cファイルダイアログ

        Dim str出力ファイル As String = ""
        Dim str位置 As Integer

        With txt出力ファイル.Text
            str位置 = .LastIndexOf("\")
            If str位置 > 0 Then
                str出力ファイル = .Substring(0, str位置)
            End If
        End With


        With objファイルダイアログ
            If .ファイル保存(str出力ファイル, strFileName) = True Then
                txt出力ファイル.Text = strFileName
            Else
                ' A cancelled dialog leaves the error text empty, so nothing is shown and the path
                ' is kept.
                If .strエラー情報 <> "" Then
                    ShowErrorBox(AppGlobal.User, "ファイル指定時にエラーが発生しました" & vbCrLf & "(" & .strエラー情報 & ")")
                End If
            End If

        End With

    End Sub

#Region " マスタ取得 "

    ''' <summary>
    ''' 異動事由マスタの一覧を取得する
    ''' </summary>
    ''' <param name="str名簿区分">名簿区分</param>
    ''' <param name="obj異動事由">異動事由マスタ一覧の格納先</param>
    ''' <returns>処理結果</returns>
    ''' <remarks></remarks>
    Private Function 異動事由マスタ取得(ByVal str名簿区分 As String, _
                              ByRef obj異動事由() As st異動事由 _
                              ) As Boolean

        Dim intIdx1 As Integer
        Dim intIdx2 As Integer = -1
        Dim strSQL As String
        ' Single quotes are doubled because the ID is concatenated into the SQL text. Example:
        ' 名簿区分 "0" gives "CHR01".
        Dim strコードＩＤ As String = "CHR" & Replace(str名簿区分, "'", "''") & "1"

        Dim objDT As DataTable = Nothing

        Dim objException As MessageDialogErrorException = Nothing

        '======================================================================
        ' 2010.10.20
        ' 異動事由マスタ SQL構文修正 
        '======================================================================
        Select Case AppGlobal.System.SystemData
            Case SystemDataKind.一般

            Case SystemDataKind.舞台装置
            Case SystemDataKind.農業委員会
            Case SystemDataKind.海区
        End Select

        strSQL = "SELECT * FROM 異動事由マスタ "

        strSQL &= " WHERE ID IN ('CHR00','" & strコードＩＤ & "')"
        ' Rows come back in DataI order, and 最優先異動事由資格出力 relies on this order as the priority of
        ' movement reasons.
        strSQL &= " ORDER BY DataI"

        ' The array starts empty (upper bound -1), so it has length 0 when no rows are returned.
        ReDim obj異動事由(intIdx2)
        Try

            objDT = AppGlobal.DB.GetDataTable(strSQL)
            If (objDT.Rows.Count > 0) Then

                For intIdx1 = 0 To objDT.Rows.Count - 1
                    intIdx2 = intIdx2 + 1
                    ReDim Preserve obj異動事由(intIdx2)
                    With obj異動事由(intIdx2)
                        .str異動事由種別 = GetString(objDT.Rows(intIdx1).Item("ID"))
                        .str異動事由コード = GetString(objDT.Rows(intIdx1).Item("CodeI"))
                        .strホスト側異動事由コード = GetString(objDT.Rows(intIdx1).Item("CodeS"))
                        .str優先順位 = GetInteger(objDT.Rows(intIdx1).Item("DataI"))
                        .str異動事由名 = GetString(objDT.Rows(intIdx1).Item("DataS"))
                    End With
                Next

            End If

        Catch ex As MessageDialogErrorException
            ' Errors are kept and reported only after Finally has disposed the table. The function
            ' then returns False.
            objException = ex
        Catch ex As Exception
            objException = New ExceptionDbSelect(ex.Message, ex)
        Finally
            If (objDT IsNot Nothing) Then
                objDT.Dispose()
                objDT = Nothing
            End If
        End Try

        If (objException IsNot Nothing) Then

            ShowErrorBox(AppGlobal.User, _
                         "異動事由マスタデータの取得中にエラーが発生しました。", _
                         objException, _
                         strSQL)

            Return False
        End If


        Return True

    End Function

    ''' <summary>
    ''' Returns a comma-separated, quoted list of internal status codes that have a host code, e.g.
    ''' "'1','3'", or "" when none do.
    ''' </summary>
    Private Function 抽出対象投票状態設定() As String

        Dim intIdx1 As Integer

        抽出対象投票状態設定 = ""
        For intIdx1 = 0 To mobj投票状態.Length - 1
            Dim intIdx2 As Integer = intIdx1

            If mobj投票状態(intIdx2).strホスト側コード <> "" Then
                If 抽出対象投票状態設定 <> "" Then
                    抽出対象投票状態設定 &= ","
                End If

                抽出対象投票状態設定 = 抽出対象投票状態設定 & "'" & mobj投票状態(intIdx2).str内部コード & "'"
            End If
        Next
    End Function

    ''' <summary>
    ''' Linear search that returns the host code of the first matching row, or the input unchanged
    ''' when nothing matches.
    ''' </summary>
    Private Function コード変換(ByVal str内部コード As String, _
                              ByRef objマスタ() As stコード変換マスタ _
                              ) As String

        Dim intIdx1 As Integer

        コード変換 = str内部コード
        For intIdx1 = 0 To objマスタ.Length - 1
            Dim intIdx2 As Integer = intIdx1

            If objマスタ(intIdx2).str内部コード = str内部コード Then
                コード変換 = objマスタ(intIdx2).strホスト側コード
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' The four masters are loaded in order and loading stops at the first failure. The status
    ''' filter is built only when all four succeed.
    ''' </summary>
    Private Function コード変換用マスタ取得() As Boolean

        コード変換用マスタ取得 = False

        コード変換用マスタ取得 = マスタデータ取得("ホスト変換名簿区分マスタ", mobj名簿区分)
        If コード変換用マスタ取得 = True Then
            コード変換用マスタ取得 = マスタデータ取得("ホスト変換投票状態マスタ", mobj投票状態)
        End If
        If コード変換用マスタ取得 = True Then
            コード変換用マスタ取得 = マスタデータ取得("ホスト変換受付区分マスタ", mobj受付区分)
        End If
        If コード変換用マスタ取得 = True Then
            コード変換用マスタ取得 = マスタデータ取得("ホスト変換投票事由マスタ", mobj投票事由)
        End If

        If コード変換用マスタ取得 = True Then
            mstr抽出対象投票状態 = 抽出対象投票状態設定()
        End If

    End Function


#End Region


End Class
