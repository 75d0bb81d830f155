Option Compare Text

''' <summary>
''' The settings of the automatic change import, one row per setting pattern in ホスト連携情報 (c_id "A8",
''' next to the log's "A9"). The screens use the newest pattern, データ(0).
''' </summary>
Partial Public Class Cホスト連携_異動データ自動取込設定
    Inherits Cホスト連携管理2

    ''' <summary>異動データ自動取込の処理状態 (画面の処理状態表示)。</summary>
    Public Enum 取込処理状態
        画面初期表示 = 0
        操作待ち
        取込実行中
        取込実行完了
        取込実行中止
        エラー発生
    End Enum

    ''' <summary>
    ''' Each field maps to one column of stホスト連携情報: 設定パターン番号 is c_key, 異動データファイル名 c_data, and so on.
    ''' データ検索 and データ登録 use the same mapping.
    ''' </summary>
    Friend Structure st異動データ自動取込設定
        Public 設定パターン番号 As String
        Public 使用レイアウト番号 As String
        Public 実行バッチパターン番号 As String
        Public 異動データ監視フォルダ As String
        Public 異動データ保存先フォルダ As String
        Public 異動データファイル名 As String
        Public 取込対象名簿区分 As String
        Public 取込対象執行日 As String
    End Structure

    ''' <summary>
    ''' データ検索 fills this list, newest pattern first, because the query orders by c_key descending.
    ''' </summary>
    Private mlstデータ As New List(Of st異動データ自動取込設定)

    Friend ReadOnly Property データ件数() As Integer
        Get
            Return mlstデータ.Count
        End Get
    End Property

    ''' <summary>
    ''' The index goes straight to the List, so an index outside 0 to データ件数 - 1 throws.
    ''' </summary>
    Friend ReadOnly Property データ(ByVal intIndex As Integer) As st異動データ自動取込設定
        Get
            Return mlstデータ(intIndex)
        End Get
    End Property

    ''' <summary>処理状態ラベルの表示文字列 (画面初期表示は空白)。</summary>
    Friend ReadOnly Property 設定値_処理状態(ByVal enm処理状態 As 取込処理状態) As String
        Get
            ' Every state except the initial one shows its member name as the label text.
            Return If(enm処理状態 = 取込処理状態.画面初期表示, "", enm処理状態.ToString)
        End Get
    End Property

    Friend Function データ検索() As Boolean
        Dim arySetTemp() As stホスト連携情報 = Nothing

        ' The list is cleared before the query runs, so a failed search leaves it empty rather
        ' than stale.
        mlstデータ.Clear()
        If Not ホスト連携情報データ検索(ホスト連携情報データID, arySetTemp) Then Return False

        For Each setTemp As stホスト連携情報 In arySetTemp
            Dim datデータ As New st異動データ自動取込設定
            ' Only the key is trimmed; the other columns are copied as read.
            datデータ.設定パターン番号 = setTemp.c_key.Trim
            datデータ.異動データファイル名 = setTemp.c_data
            datデータ.異動データ監視フォルダ = setTemp.c_wk
            datデータ.異動データ保存先フォルダ = setTemp.c_swk
            datデータ.実行バッチパターン番号 = setTemp.c_ad
            datデータ.使用レイアウト番号 = setTemp.c_seki
            datデータ.取込対象名簿区分 = setTemp.c_scd
            datデータ.取込対象執行日 = setTemp.c_ad1
            mlstデータ.Add(datデータ)
        Next
        Return True
    End Function

    ''' <summary>
    ''' A blank 設定パターン番号 registers a new pattern and returns its number in the structure;
    ''' otherwise the pattern's row is replaced. On failure strエラーメッセージ receives エラー内容.
    ''' </summary>
    Friend Function データ登録(ByRef obj設定 As st異動データ自動取込設定, ByRef strエラーメッセージ As String) As Boolean
        Dim fncReturn As Boolean = False
        Dim fncTran As Boolean
        Dim int処理件数 As Integer

        処理内容 = "異動データ自動取込設定データ登録"
        mstrエラー内容 = ""
        実行SQL = ""
        発生例外 = Nothing

        Try
            BeginTransEx(mobjTransaction, mobjCommand)

            ' A blank number takes the next key on the first command inside the transaction. With
            ' the width of 5 set in New, a highest key of "00007" gives "00008", which is written
            ' back into obj設定.
            If obj設定.設定パターン番号 = "" AndAlso
               Not ホスト連携情報c_key最大値取得(ホスト連携情報データID, obj設定.設定パターン番号, ホスト連携情報c_key桁数, mobjCommand(0)) Then
                Exit Try
            End If

            Dim stHostInfo(0) As stホスト連携情報
            With stHostInfo(0)
                .c_key = obj設定.設定パターン番号
                .c_skey = "1"
                .c_data = obj設定.異動データファイル名
                .c_wk = obj設定.異動データ監視フォルダ
                .c_swk = obj設定.異動データ保存先フォルダ
                .c_ad = obj設定.実行バッチパターン番号
                .c_seki = obj設定.使用レイアウト番号
                .c_scd = obj設定.取込対象名簿区分
                .c_ad1 = obj設定.取込対象執行日
            End With

            ' Each database in the transaction gets a delete of the pattern's rows and then an
            ' insert. A new key deletes nothing, and an existing key is replaced with a single row
            ' whose c_skey is "1".
            For i As Integer = 0 To mobjTransaction.Length - 1
                If Not ホスト連携情報データ削除(mobjCommand(i), ホスト連携情報データID, obj設定.設定パターン番号) OrElse
                   Not ホスト連携情報データ登録(mobjCommand(i), ホスト連携情報データID, stHostInfo, int処理件数) Then
                    Exit Try
                End If
            Next
            fncReturn = True

        Catch ex As Exception
            発生例外 = ex
            If (mstrエラー内容 = "") Then mstrエラー内容 = 処理内容 & "でエラーが発生しました。"
        End Try

        ' EndTransEx receives the outcome of the work. Its own result replaces fncReturn only when
        ' the work succeeded, so an earlier failure is never turned into success.
        fncTran = EndTransEx(fncReturn, mobjTransaction, mobjCommand)
        If (fncReturn = True) Then
            fncReturn = fncTran
        End If
        If Not fncReturn Then strエラーメッセージ = mstrエラー内容

        Return fncReturn
    End Function

    ''' <summary>
    ''' These values fix the c_id that every query in this class uses and the width of new pattern
    ''' numbers.
    ''' </summary>
    Public Sub New()
        ホスト連携情報データID = "A8"
        ホスト連携情報c_key桁数 = 5
    End Sub

End Class
