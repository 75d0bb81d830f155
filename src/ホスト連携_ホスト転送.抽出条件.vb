' Runs the extraction-condition part of the host transfer screen. Checkbox changes go to 基本抽出条件設定,
' which leaves one main condition checked, clears the vote-status boxes when another condition
' wins, and then copies the result onto the opt option controls. Vote-status boxes are found by a
' shared name prefix, both to attach their CheckedChanged handler and to test whether any is
' checked. They are saved to and loaded from a settings array whose slots 1 to 10 hold "1" when
' set. The file-join button reads the current transfer settings first and passes format, character
' code, line-break and width values to a separate dialog.
Option Compare Text
Option Strict ON
Option Explicit ON
Imports Microsoft.VisualBasic
Imports System.Data.Common
Imports System.Data.OleDb

Partial Public Class ホスト連携_ホスト転送
    Inherits ホスト連携_Basis
    ' 機能：ホスト転送
    ' 備考：なし
    '
    '─────────────────────────────────────

#Region "変数領域"

    ''' <summary>
    ''' Column positions for transfer item settings. 入力開始列 and 入力終了列 reuse the values 1 and 7 of
    ''' 変換区分 and OFF値, so they mark a range of columns rather than columns of their own.
    ''' </summary>
    Private Enum col
        項目ID = 0
        変換区分 = 1
        桁数 = 2
        選挙番号 = 3
        項目名 = 4
        フラグ = 5
        ON値 = 6
        OFF値 = 7
        表示順 = 8
        ソート = 9

        入力開始列 = 1 ' Excelから項目設定読み込み時に対象
        入力終了列 = 7
    End Enum

    Private Enum BomIndex
        BOMあり = 0
        BOMなし = 1
    End Enum

    Private Structure stコード変換マスタ
        Dim str内部コード As String 'コード
        Dim strホスト側コード As String '対応する（入力）コード
    End Structure

    Private Structure st付帯項目情報
        Friend 付帯項目番号 As String
        Friend 付帯項目名 As String
    End Structure

    Private Structure st入場券返送情報
        Friend 項目名 As String
        Friend 抽出項目名 As String
    End Structure

    Private Structure st名簿区分別執行日
        Friend 名簿区分 As String
        Friend 執行日 As String
    End Structure

    Private Structure st執行日ＩＤ
        Friend 執行日ＩＤ As String
        Friend 執行日 As Date
    End Structure

    Private Structure st異動事由
        Dim str異動事由種別 As String
        Dim str異動事由コード As String
        Dim strホスト側異動事由コード As String
        Dim str優先順位 As Integer
        Dim str異動事由名 As String
    End Structure

    ''' <summary>
    ''' cmd転送ﾌｧｲﾙ結合_Click compares these values with cmbファイル形式.SelectedIndex, so member order must
    ''' follow the order of the combo items.
    ''' </summary>
    Private Enum ファイル形式Index
        固定長 = 0
        ＣＳＶ
    End Enum

    Private Enum 出力順Index
        名簿番号順 = 0
        個人番号順
    End Enum

    Private Enum 改行有無Index
        あり = 0
        なし
    End Enum

    Private Enum 文字コードIndex
        Unicode = 0
        UnicodeBE
        SJis
        UTF
    End Enum

    Private Enum 文字数バイト数
        文字数 = 0
        バイト数
    End Enum

#End Region


    ''' <summary>
    ''' Runs after a condition checkbox changes. Checking one of the seven main boxes unchecks the
    ''' other six and clears every vote-status box. Checking a vote-status box unchecks only the
    ''' seven main boxes, so several vote-status boxes can stay checked together.
    ''' </summary>
    Private Sub 基本抽出条件設定(ByRef chk抽出条件 As CheckBox)
        ' Exits before the copying below, so a disabled sender leaves the opt controls unchanged.
        If chk抽出条件.Enabled = False Then Exit Sub

        ' Unchecking a box skips the clearing and only recomputes the options from the boxes that
        ' stay checked.
        If chk抽出条件.Checked = True Then
            Select Case chk抽出条件.Name
                Case chk選挙人条件_修正日.Name
                    ' オプションの設定チェック一緒に変えるように
                    chk投票条件_交付受理日.Checked = False
                    chk抽出条件_どれか.Checked = False
                    chk抽出条件_全件.Checked = False
                    chk抽出条件_どれもない.Checked = False
                    chk抽出条件_どちらか.Checked = False
                    clearChk投票状態()
                Case chk選挙人条件_異動処理日.Name
                    chk投票条件_交付受理日.Checked = False
                    chk抽出条件_どれか.Checked = False
                    chk抽出条件_全件.Checked = False
                    chk抽出条件_どれもない.Checked = False
                    chk抽出条件_どちらか.Checked = False
                    clearChk投票状態()
                Case chk投票条件_交付受理日.Name
                    chk選挙人条件_修正日.Checked = False
                    chk選挙人条件_異動処理日.Checked = False
                    chk抽出条件_どれか.Checked = False
                    chk抽出条件_全件.Checked = False
                    chk抽出条件_どちらか.Checked = False
                    chk抽出条件_どれもない.Checked = False
                    clearChk投票状態()
                Case chk抽出条件_どれか.Name
                    chk選挙人条件_修正日.Checked = False
                    chk選挙人条件_異動処理日.Checked = False
                    chk投票条件_交付受理日.Checked = False
                    chk抽出条件_全件.Checked = False
                    chk抽出条件_どれもない.Checked = False
                    chk抽出条件_どちらか.Checked = False
                    clearChk投票状態()
                Case chk抽出条件_どちらか.Name
                    chk選挙人条件_修正日.Checked = False
                    chk選挙人条件_異動処理日.Checked = False
                    chk投票条件_交付受理日.Checked = False
                    chk抽出条件_全件.Checked = False
                    chk抽出条件_どれもない.Checked = False
                    chk抽出条件_どれか.Checked = False
                    clearChk投票状態()
                Case chk抽出条件_全件.Name
                    chk選挙人条件_修正日.Checked = False
                    chk選挙人条件_異動処理日.Checked = False
                    chk投票条件_交付受理日.Checked = False
                    chk抽出条件_どれか.Checked = False
                    chk抽出条件_どれもない.Checked = False
                    chk抽出条件_どちらか.Checked = False
                    clearChk投票状態()
                Case chk抽出条件_どれもない.Name
                    chk選挙人条件_修正日.Checked = False
                    chk選挙人条件_異動処理日.Checked = False
                    chk投票条件_交付受理日.Checked = False
                    chk抽出条件_どれか.Checked = False
                    chk抽出条件_全件.Checked = False
                    chk抽出条件_どちらか.Checked = False
                    clearChk投票状態()
                Case Else
                    ' Only vote-status boxes reach this test. Any other unlisted checkbox clears
                    ' nothing.
                    If is投票状態CheckBox(chk抽出条件) = True Then
                        chk選挙人条件_修正日.Checked = False
                        chk選挙人条件_異動処理日.Checked = False
                        chk投票条件_交付受理日.Checked = False
                        chk抽出条件_どれか.Checked = False
                        chk抽出条件_全件.Checked = False
                        chk抽出条件_どれもない.Checked = False
                        chk抽出条件_どちらか.Checked = False
                    End If
            End Select
        End If

        ' These four copies are made first, and the chain below may override them. For example,
        ' どちらか turns opt選挙人条件_異動日 on even though chk選挙人条件_異動処理日 is unchecked.
        opt選挙人条件_修正日.Checked = chk選挙人条件_修正日.Checked
        opt選挙人条件_異動日.Checked = chk選挙人条件_異動処理日.Checked
        opt投票条件_交付受理済.Checked = chk投票条件_交付受理日.Checked
        opt選挙人条件_返戻.Checked = chk抽出条件_どちらか.Checked

        ' Branch order sets priority: どれもない, then the two date boxes, then 交付受理日, then any vote
        ' status, then どれか, どちらか and 全件. If nothing is checked, no branch runs, and the options
        ' other than the four copied above keep their earlier values.
        If chk抽出条件_どれもない.Checked = True Then
            opt選挙人条件_修正日.Checked = False
            opt選挙人条件_異動日.Checked = False
            opt選挙人条件_全件.Checked = False
            opt投票条件_全件.Checked = False
            opt抽出形式_通常.Checked = True
        ElseIf chk選挙人条件_修正日.Checked = True OrElse chk選挙人条件_異動処理日.Checked = True Then
            opt選挙人条件_全件.Checked = False
            opt投票条件_全件.Checked = True
            opt抽出形式_投票台帳条件なし.Checked = True
        ElseIf chk投票条件_交付受理日.Checked = True Then
            opt選挙人条件_全件.Checked = True
            opt抽出形式_通常.Checked = True
        ElseIf is投票状態Checked() = True Then
            opt選挙人条件_全件.Checked = True
            opt抽出形式_通常.Checked = True
        ElseIf chk抽出条件_どれか.Checked = True Then
            opt選挙人条件_修正日.Checked = True
            opt選挙人条件_異動日.Checked = True
            opt選挙人条件_全件.Checked = False
            opt投票条件_全件.Checked = True
            opt抽出形式_OR連結.Checked = True
        ElseIf chk抽出条件_どちらか.Checked = True Then
            opt選挙人条件_修正日.Checked = False
            opt選挙人条件_異動日.Checked = True
            opt選挙人条件_返戻.Checked = True
            opt選挙人条件_全件.Checked = False
            opt投票条件_全件.Checked = True
            opt抽出形式_OR連結.Checked = True
        ElseIf chk抽出条件_全件.Checked = True Then
            opt選挙人条件_全件.Checked = True
            opt投票条件_全件.Checked = True
            opt抽出形式_OR連結.Checked = True

        End If

    End Sub

    '―――――――――――――――――――
    '　機能：呼出　
    '　引数：
    '　戻値：
    '―――――――――――――――――――
    Private Sub lbl変換区分_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbl変換区分.Click

        ' Tag serves as the open/closed flag. It is empty when collapsed, and when expanded it
        ' holds the original label text so that text can be restored. Tag must not be Nothing
        ' before the first click, because ToString is called on it. Both layouts put the grid's
        ' bottom at 640 (294+346 and 63+577), so only its top edge moves.
        If lbl変換区分.Tag.ToString = "" Then
            With Me.lbl変換区分
                .Tag = .Text
                .Text = "変換区分の説明を閉じる"
            End With
            With Me.lst変換区分
                .Width = 892
            End With
            With Me.dgv転送項目
                .Top = 294
                .Height = 346
            End With

        Else
            lbl変換区分.Text = lbl変換区分.Tag.ToString
            lbl変換区分.Tag = ""
            With Me.lst変換区分
                .Width = 302
            End With
            With Me.dgv転送項目
                .Top = 63
                .Height = 577
            End With
        End If

        ' The label follows the list's width in both states.
        lbl変換区分.Width = lst変換区分.Width

    End Sub

    '―――――――――――――――――――
    ' 機能：生年月日から年齢取得
    ' 引数：
    ' 戻値：
    '――――――――――――――――――
    Private Function get年齢(ByRef objDR As DbDataReader) As String

        Dim int年齢 As Integer = 0
        Dim str年齢 As String = String.Empty

        ' Age is taken as of the day after mdat執行日. A negative result is returned as an empty
        ' string rather than a number.
        int年齢 = Me.GetDateIntAge(objDR("生年月日"), mdat執行日.AddDays(1))

        If int年齢 < 0 Then
            Return ""
        Else
            str年齢 = int年齢.ToString
        End If

        Return str年齢

    End Function

    ''' <summary>
    ''' Only the first character decides: T or J counts as an extraction conversion type. An empty
    ''' string throws, because index 0 does not exist.
    ''' </summary>
    Private Function is抽出変換区分(ByVal str変換区分 As String) As Boolean
        Dim blnRtn As Boolean = False
        Select Case str変換区分(0)
            Case "T"c
                blnRtn = True
            Case "J"c
                blnRtn = True
            Case Else
        End Select
        Return blnRtn
    End Function


    ''' <summary>
    ''' Reverses set抽出条件_投票状態. Each slot from 1 to 10 holding "1" adds the checkbox mapped to that
    ''' slot, and slot 0 is never read. For example, "1" in slots 2 and 6 returns 受理 and 期日前. The
    ''' array needs at least 11 elements.
    ''' </summary>
    Private Function getListChk投票状態(ByVal obj転送設定 As Cホスト転送管理.st転送設定) As System.Collections.Generic.List(Of CheckBox)
        Dim lstCheckBox As New System.Collections.Generic.List(Of CheckBox)
        For i As Integer = 1 To 10
            If obj転送設定.投票台帳抽出条件投票状態(i) = "1" Then
                Select Case i
                    Case 1
                        lstCheckBox.Add(chk投票状態_交付)
                    Case 2
                        lstCheckBox.Add(chk投票状態_受理)
                    Case 3
                        lstCheckBox.Add(chk投票状態_返票)
                    Case 4
                        lstCheckBox.Add(chk投票状態_保留)
                    Case 5
                        lstCheckBox.Add(chk投票状態_拒否)
                    Case 6
                        lstCheckBox.Add(chk投票状態_期日前)
                    Case 7
                        lstCheckBox.Add(chk投票状態_当日投票)
                    Case 8
                        lstCheckBox.Add(chk投票状態_交付無効)
                    Case 9
                        lstCheckBox.Add(chk投票状態_受理無効)
                    Case 10
                        lstCheckBox.Add(chk投票状態_名簿対照)
                End Select
            End If
        Next
        Return lstCheckBox
    End Function

    Private Sub set抽出条件_投票状態(ByRef obj転送設定 As Cホスト転送管理.st転送設定)
        ' A new 11-element array (indexes 0 to 10) replaces any earlier one. Unchecked boxes
        ' therefore leave Nothing instead of "0", and slot 0 stays unused.
        obj転送設定.投票台帳抽出条件投票状態 = New String(10) {}
        If chk投票状態_交付.Checked = True Then obj転送設定.投票台帳抽出条件投票状態(1) = "1"
        If chk投票状態_受理.Checked = True Then obj転送設定.投票台帳抽出条件投票状態(2) = "1"
        If chk投票状態_返票.Checked = True Then obj転送設定.投票台帳抽出条件投票状態(3) = "1"
        If chk投票状態_保留.Checked = True Then obj転送設定.投票台帳抽出条件投票状態(4) = "1"
        If chk投票状態_拒否.Checked = True Then obj転送設定.投票台帳抽出条件投票状態(5) = "1"
        If chk投票状態_期日前.Checked = True Then obj転送設定.投票台帳抽出条件投票状態(6) = "1"
        If chk投票状態_当日投票.Checked = True Then obj転送設定.投票台帳抽出条件投票状態(7) = "1"
        If chk投票状態_交付無効.Checked = True Then obj転送設定.投票台帳抽出条件投票状態(8) = "1"
        If chk投票状態_受理無効.Checked = True Then obj転送設定.投票台帳抽出条件投票状態(9) = "1"
        If chk投票状態_名簿対照.Checked = True Then obj転送設定.投票台帳抽出条件投票状態(10) = "1"
    End Sub

    Private Sub clearChk投票状態()
        chk投票状態_期日前.Checked = False
        chk投票状態_交付.Checked = False
        chk投票状態_受理.Checked = False
        chk投票状態_当日投票.Checked = False
        chk投票状態_名簿対照.Checked = False
        chk投票状態_返票.Checked = False
        chk投票状態_交付無効.Checked = False
        chk投票状態_受理無効.Checked = False
        chk投票状態_保留.Checked = False
        chk投票状態_拒否.Checked = False
    End Sub

    Private Function is投票状態Checked() As Boolean

        ' Scans only the direct children of pnl基本抽出条件_投票台帳, so vote-status boxes placed in another
        ' container are not seen.
        For Each ctrl As Control In pnl基本抽出条件_投票台帳.Controls
            If is投票状態CheckBox(ctrl) = True Then
                If DirectCast(ctrl, CheckBox).Checked = True Then
                    Return True
                End If
            End If
        Next

        Return False

    End Function

    Private Function is投票状態CheckBox(ByVal pCtrl As System.Windows.Forms.Control) As Boolean
        ' Matches on the first seven characters of chk投票状態_期日前's name, which is the prefix
        ' chk投票状態. The DirectCast calls in the callers rely on every control with this prefix
        ' being a CheckBox.
        Return pCtrl.Name.StartsWith(chk投票状態_期日前.Name.Substring(0, 7))
    End Function

    Private Sub chk投票状態_CheckedChanged(sender As Object, e As EventArgs)
        ' This handler has no Handles clause. setEventHandlerChk投票状態 attaches it to each
        ' vote-status box.
        Dim chk As CheckBox = DirectCast(sender, CheckBox)
        基本抽出条件設定(chk)
    End Sub

    ''' <summary>
    ''' Call this once. Each call adds another handler to every vote-status box, so a second call
    ''' would run 基本抽出条件設定 twice per change.
    ''' </summary>
    Private Sub setEventHandlerChk投票状態()
        For Each ctrl As Control In pnl基本抽出条件_投票台帳.Controls
            If is投票状態CheckBox(ctrl) = True Then
                AddHandler DirectCast(ctrl, CheckBox).CheckedChanged, AddressOf chk投票状態_CheckedChanged
            End If
        Next
    End Sub

    ''' <summary>
    ''' Settings are read first because the line-break flag and the item widths come from them.
    ''' Format, character code and file name are read directly from the controls. The dialog is
    ''' disposed explicitly because a form shown with ShowDialog is not disposed when it closes.
    ''' </summary>
    Private Sub cmd転送ﾌｧｲﾙ結合_Click(sender As Object, e As EventArgs) Handles cmd転送ﾌｧｲﾙ結合.Click
        Dim stcTran As New Cホスト転送管理.st転送設定
        Dim arrT転送項目() As Cホスト転送管理.st転送項目 = Nothing
        転送設定内容取得(stcTran, arrT転送項目)

        Dim frm As New ホスト連携_転送ファイル結合
        ' Any index other than ＣＳＶ, including -1 when nothing is selected, is passed as fixed
        ' length.
        If cmbファイル形式.SelectedIndex = ファイル形式Index.ＣＳＶ Then
            frm._ファイル形式 = ホスト連携_転送ファイル結合.enmファイル形式.CSV
        Else
            frm._ファイル形式 = ホスト連携_転送ファイル結合.enmファイル形式.固定長
        End If
        frm._文字コード = 文字コード指定取得()
        frm._Is改行あり = stcTran.Is最終項目改行
        frm._文字数 = count文字数(arrT転送項目)
        frm._転送ファイル = txt出力ファイル.Text.Trim
        frm.ShowDialog(Me)
        frm.Dispose()
    End Sub

    ''' <summary>
    ''' Sums the record width from the item settings. A "&amp;H" item counts as 1, mstr変換区分_TJ items
    ''' add nothing, and every other item adds its 桁数Int. For example, "&amp;H" plus items of 5 and
    ''' 3 digits give 9. Under Option Compare Text, the "&amp;H" match ignores case.
    ''' </summary>
    Private Function count文字数(ByVal obj転送項目() As Cホスト転送管理.st転送項目) As Integer
        Dim 文字数 As Integer = 0
        For i As Integer = 0 To obj転送項目.Count - 1
            Select Case obj転送項目(i).変換区分
                Case "&H"
                    文字数 += 1
                Case mstr変換区分_TJ
                    ' 処理なし
                Case Else
                    文字数 += obj転送項目(i).桁数Int
            End Select
        Next
        Return 文字数
    End Function

End Class
