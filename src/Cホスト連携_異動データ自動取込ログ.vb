' Reads, records and marks as checked the log entries of automatic change-data imports, stored as
' host linkage rows under data ID "A9". データ検索 groups rows by c_key into one record each, can
' filter them by start time, and exposes the results through データ件数 and データ. データ登録 writes one new
' record under a fresh key, and ログ確認状態更新 rewrites the check state of the given records. Both
' writers open transactions with BeginTransEx and run the work on every command returned. They
' report success only if every command succeeded and EndTransEx also returned True.
Option Compare Text
Public Class Cホスト連携_異動データ自動取込ログ
    Inherits Cホスト連携管理2

    ''' <summary>
    ''' Filled by データ検索 and cleared at its start. Valid indexes for データ run from 0 to データ件数 - 1.
    ''' </summary>
    Private mlstデータ As New List(Of st異動データ自動取込ログ)

    Friend ReadOnly Property データ件数() As Integer
        Get
            データ件数 = mlstデータ.Count
        End Get
    End Property

    Friend ReadOnly Property データ(ByVal intIndex As Integer) As st異動データ自動取込ログ
        Get
            データ = mlstデータ(intIndex)
        End Get
    End Property

    ''' <summary>
    ''' Both bounds are optional. An unset bound adds no condition, so with neither bound every row
    ''' under the data ID is read.
    ''' </summary>
    Friend Function データ検索(Optional ByVal dat抽出日付From As Date = Nothing, Optional ByVal dat抽出日付To As Date = Nothing) As Boolean

        Dim f As Boolean

        Dim arySetTemp() As stホスト連携情報 = Nothing
        Dim setTemp As stホスト連携情報 = Nothing

        Dim lngMaxCount As Integer = -1
        Dim strWhere As String
        Dim strデータID_WK As String = ""

        Dim datデータ As New st異動データ自動取込ログ

        mlstデータ.Clear()

        strWhere = ""

        If (dat抽出日付From <> Nothing) Then
            ' From is inclusive. c_seki holds date-time text, which compares at or above the bare
            ' date of its own day.
            strWhere &= "c_seki >= " & Me.SqlString(AppGlobal.Format.ToGG(dat抽出日付From, "yyyy/MM/dd"), False)
        End If

        If (dat抽出日付To <> Nothing) Then
            If (strWhere <> "") Then
                strWhere &= " AND "
            End If
            ' To is widened to "before the next day", so entries at any time on the To day are
            ' included.
            strWhere &= "c_seki < " & Me.SqlString(AppGlobal.Format.ToGG(CDate(dat抽出日付To).AddDays(1), "yyyy/MM/dd"), False)
        End If

        f = ホスト連携情報データ検索(ホスト連携情報データID, arySetTemp, strWhere)

        If (f) Then

            For i As Integer = 0 To arySetTemp.GetUpperBound(0)
                setTemp = arySetTemp(i)

                ' Rows with the same trimmed c_key are merged into one record. A new key adds the
                ' record built so far, except the initial unused one, whose データID is still unset.
                If (strデータID_WK <> setTemp.c_key.Trim) Then
                    If (datデータ.データID <> "") Then
                        mlstデータ.Add(datデータ)
                    End If

                    strデータID_WK = setTemp.c_key.Trim
                    datデータ = New st異動データ自動取込ログ
                    datデータ.データID = strデータID_WK
                End If

                ' CInt throws on a non-numeric c_skey. Only item 1 is mapped; other items are
                ' ignored.
                Select Case (CInt(setTemp.c_skey))
                    Case (データ項目ID.グループ1)
                        datデータ.取込ファイル保存先 = setTemp.c_data
                        datデータ.処理結果 = setTemp.c_ad1
                        AppGlobal.Format.TryParseInteger(setTemp.c_wk, datデータ.正常件数)
                        AppGlobal.Format.TryParseInteger(setTemp.c_swk, datデータ.論理エラー件数)
                        AppGlobal.Format.TryParseInteger(setTemp.c_ad, datデータ.登録エラー件数)
                        Dim datDate As Date
                        ' An unparsable start time leaves 自動取込開始日時 at its default.
                        If (AppGlobal.Format.TryParseDate(setTemp.c_seki, datDate)) Then
                            datデータ.自動取込開始日時 = datDate
                        End If
                        datデータ.確認状態 = setTemp.c_scd
                End Select

            Next

        End If

        ' Adds the last record, which no later key change flushed.
        If (datデータ.データID <> "") Then
            mlstデータ.Add(datデータ)
        End If

        Return f

    End Function

    Friend Structure st異動データ自動取込ログ
        Public データID As String
        Public 取込ファイル保存先 As String
        Public 処理結果 As String
        Public 正常件数 As Integer
        Public 論理エラー件数 As Integer
        Public 登録エラー件数 As Integer
        Public 自動取込開始日時 As DateTime
        Public 自動取込終了日時 As DateTime
        Public 確認状態 As String
    End Structure

    Private Enum データ項目ID
        グループ1 = 1 : 項目最大 = 1
    End Enum


    Friend Enum ログ確認状態enum
        未確認 = 0
        確認済 = 1
    End Enum

    ''' <summary>
    ''' Runs the updates through each command of the transaction set. The result is True only when
    ''' every command updated all entries and the transaction also ended successfully.
    ''' </summary>
    Friend Function ログ確認状態更新(ByRef lst確認状態 As List(Of st異動データ自動取込ログ)) As Boolean

        Dim fncReturn As Boolean = False

        Dim fncTran As Boolean
        Dim lngRecordCount As Integer = 0

        処理内容 = "異動データ自動取込ログデータ確認状態更新"
        mstrエラー内容 = ""
        実行SQL = ""
        発生例外 = Nothing

        Try

            BeginTransEx(mobjTransaction, mobjCommand)

            For i As Integer = 0 To mobjTransaction.Length - 1
                If (Not ホスト連携情報データ確認状態更新(mobjCommand(i), lst確認状態, lngRecordCount)) Then
                    Exit Try
                End If
                ' Success is set only on reaching the last command, so an early exit passes False
                ' to EndTransEx.
                If (i = mobjTransaction.Length - 1) Then
                    fncReturn = True
                End If
            Next

        Catch ex As Exception
            発生例外 = ex
            If (mstrエラー内容 = "") Then mstrエラー内容 = 処理内容 & "でエラーが発生しました。"
            Exit Try
        End Try

        ' EndTransEx runs even after an exception. Its result replaces only a successful outcome,
        ' so an earlier failure stays False with its error text kept.
        fncTran = EndTransEx(fncReturn, mobjTransaction, mobjCommand)
        If (fncReturn = True) Then
            fncReturn = fncTran
        End If

        Return fncReturn

    End Function

    ''' <summary>
    ''' Issues one UPDATE per entry, setting c_scd on the item-1 row of that entry's key. An empty
    ''' list returns False.
    ''' </summary>
    Private Function ホスト連携情報データ確認状態更新(ByRef objCommand As System.Data.Common.DbCommand, ByRef lst確認状態 As List(Of st異動データ自動取込ログ), ByRef int処理件数 As Integer) As Boolean

        Dim fncReturn As Boolean = False
        Dim strSql As String = ""

        Dim strWhere As String = ""

        int処理件数 = 0

        For i As Integer = 0 To lst確認状態.Count - 1
            strSql = ""

            strSql = strSql & "UPDATE ホスト連携情報"
            strSql = strSql & " SET"
            strSql = strSql & " c_scd = " & Me.SqlString(lst確認状態(i).確認状態, False)
            strSql = strSql & " WHERE"
            strSql = strSql & " c_id = " & Me.SqlString(Me.ホスト連携情報データID, False)
            strSql = strSql & " AND c_key = " & Me.SqlString(lst確認状態(i).データID, False)
            strSql = strSql & " AND c_skey = " & Me.SqlString("1", False)
            Try

                ' int処理件数 sums the affected rows for this command only, because it is reset at the
                ' top.
                int処理件数 = int処理件数 + SQL実行EX(objCommand, strSql, 30)
                If (i = lst確認状態.Count - 1) Then
                    fncReturn = True
                End If

            Catch ex As Exception
                発生例外 = ex
                mstrエラー内容 = "ホスト連携情報の更新でエラーが発生しました。"
                Exit Try
            End Try
            ' The caller cleared 発生例外, so only the catch above sets it, and that stops the
            ' remaining updates.
            If (発生例外 IsNot Nothing) Then
                Exit For
            End If
        Next

        Return (fncReturn)

    End Function

    ''' <summary>
    ''' obj異動データ自動取込ログ is passed ByRef, so the caller gets back the assigned データID.
    ''' </summary>
    Friend Function データ登録(ByRef obj異動データ自動取込ログ As st異動データ自動取込ログ) As Boolean

        Dim fncReturn As Boolean = False

        Dim fncTran As Boolean

        処理内容 = "異動データ自動取込ログデータ登録"
        mstrエラー内容 = ""
        実行SQL = ""
        発生例外 = Nothing

        Try
            BeginTransEx(mobjTransaction, mobjCommand)

            For i As Integer = 0 To mobjTransaction.Length - 1
                If (Not データ登録SUB(mobjCommand(i), obj異動データ自動取込ログ)) Then
                    Exit Try
                End If
                If (i = mobjTransaction.Length - 1) Then
                    fncReturn = True
                End If
            Next

        Catch ex As Exception
            発生例外 = ex
            If (mstrエラー内容 = "") Then mstrエラー内容 = 処理内容 & "でエラーが発生しました。"
            Exit Try
        End Try

        fncTran = EndTransEx(fncReturn, mobjTransaction, mobjCommand)
        If (fncReturn = True) Then
            fncReturn = fncTran
        End If

        Return fncReturn

    End Function

    Private Function データ登録SUB(ByRef objCommand As System.Data.Common.DbCommand, ByRef obj登録データ As st異動データ自動取込ログ) As Boolean
        Dim lngReturn As Integer = 0
        Dim fncReturn As Boolean = True
        Dim fncTrn As Boolean = False
        Dim strSQL As String = ""
        Dim str最大key As String = ""

        ' The key comes from ホスト連携情報c_key最大値取得 with the width of 14 set in New. It is fetched
        ' through the same command, so it runs inside the transaction.
        fncReturn = ホスト連携情報c_key最大値取得(ホスト連携情報データID, str最大key, ホスト連携情報c_key桁数, objCommand)
        If (fncReturn) Then
            obj登録データ.データID = str最大key
        End If

        If (fncReturn) Then
            Dim stHostInfo(0) As stホスト連携情報
            Dim intHostIndex As Integer = 0

            stHostInfo(intHostIndex).c_key = obj登録データ.データID
            ' ToString("d") writes the enum as its number, "1", which is the c_skey that データ検索 and
            ' the check-state update look for.
            stHostInfo(intHostIndex).c_skey = データ項目ID.グループ1.ToString("d")

            stHostInfo(intHostIndex).c_data = obj登録データ.取込ファイル保存先
            stHostInfo(intHostIndex).c_ad1 = obj登録データ.処理結果

            stHostInfo(intHostIndex).c_wk = obj登録データ.正常件数.ToString
            stHostInfo(intHostIndex).c_swk = obj登録データ.論理エラー件数.ToString
            stHostInfo(intHostIndex).c_ad = obj登録データ.登録エラー件数.ToString
            ' The start time is stored with seconds, and the date-only bounds in データ検索 compare
            ' against this text.
            stHostInfo(intHostIndex).c_seki = AppGlobal.Format.ToGG(obj登録データ.自動取込開始日時, "yyyy/MM/dd HH:mm:ss")

            stHostInfo(intHostIndex).c_scd = obj登録データ.確認状態

            fncReturn = ホスト連携情報データ登録(objCommand, ホスト連携情報データID, stHostInfo, lngReturn)
        End If


        Return (fncReturn)

    End Function

    ''' <summary>
    ''' Data ID "A9" scopes every read and write here, and 14 is the c_key width for new keys.
    ''' </summary>
    Public Sub New()
        ホスト連携情報データID = "A9"
        ホスト連携情報c_key桁数 = 14
    End Sub


End Class
