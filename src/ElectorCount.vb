' Loads male and female elector counts for each poll district and each election from a given date,
' then answers count lookups from memory. RefreshData checks its inputs and clears the old state
' through Dispose. It builds the list of poll codes and runs one grouped query per election. For
' each code it sums the rows by sex into an ElectorData entry. GetCount and IsCount scan those
' entries and return 0 or False until mInitialize is set at the end of a successful refresh.
' Dispose resets everything; it runs from the constructor, before each refresh and after a failed
' one. Option Compare Text affects only comparisons made with operators in this file, not
' String.Equals.
Option Compare Text

''' <summary>有権者数情報を保持するクラス</summary>
Public Class ElectorCount
    ''' <summary>人数保持用</summary>
    Private mCountList As List(Of ElectorData) = Nothing
    ''' <summary>初期化済み判断用</summary>
    Private mInitialize As Boolean
    ''' <summary>執行日付保持用</summary>
    Private mExecuteDay As Date

    ''' <summary>コンストラクタ</summary>
    Public Sub New()
        '初期化
        Me.Dispose()
    End Sub

    ''' <summary>初期化済みの状況を返す</summary>
    Public ReadOnly Property Initialize() As Boolean
        Get
            ' Becomes True only when RefreshData reaches its end without an exception. Dispose
            ' sets it back to False.
            Return Me.mInitialize
        End Get
    End Property

    ''' <summary>対象の執行日付を返す</summary>
    Public ReadOnly Property ExecuteDay() As Date
        Get
            ' Returns Date.MinValue while not initialized, so no date from a previous load is
            ' reported after Dispose or a failed refresh.
            If Me.mInitialize = True Then
                Return Me.mExecuteDay
            Else
                Return Date.MinValue
            End If
        End Get
    End Property

    ''' <summary>解放・初期化を行う</summary>
    Public Sub Dispose()
        '対象執行日付を初期化
        Me.mExecuteDay = Date.MinValue
        '初期化フラグを初期化
        Me.mInitialize = False
        'リストを初期化
        If Me.mCountList Is Nothing = False Then
            ' Sets each item to Nothing and then drops the list. mCountList is Nothing whenever
            ' mInitialize is False after Dispose, which is why the lookups test mInitialize before
            ' touching the list.
            Dim iX As Integer
            For iX = 0 To Me.mCountList.Count - 1
                Me.mCountList.Item(iX) = Nothing
            Next iX
            Me.mCountList.Clear()
            Me.mCountList = Nothing
        End If
    End Sub

    ''' <summary>人数を返す</summary>
    ''' <param name="intElectionID">選挙ID</param>
    ''' <param name="strPollCode">投票区コード</param>
    ''' <param name="intSex">性別区分コード</param>
    ''' <returns>人数を返す</returns>
    Public Function GetCount(ByRef intElectionID As Integer, _
                              ByRef strPollCode As String, _
                              ByRef intSex As Integer) As Long
        '未初期化なら対象外
        If Me.mInitialize = False Then Return 0
        'データの数だけ繰り返し .ElectionIDで判断
        Dim iX As Integer
        ' Linear scan in which the first entry matching both the election ID and the poll code
        ' wins. The poll code is matched with String.Equals, which is ordinal and case-sensitive,
        ' so Option Compare Text does not apply to it.
        For iX = 0 To Me.mCountList.Count - 1
            With Me.mCountList.Item(iX)
                If .ElectionID = intElectionID AndAlso _
                    .PollCode.Equals(strPollCode) = True Then
                    '人数を返す
                    Return .CountNumber(intSex)
                End If
            End With
        Next iX
        ' No matching entry gives 0, the same value as a loaded count of zero; use IsCount to tell
        ' these cases apart.
        Return 0
    End Function

    ''' <summary>人数が計上されているか返す</summary>
    ''' <param name="intElectionID">選挙ID</param>
    ''' <param name="strPollCode">投票区コード</param>
    ''' <returns>計上有り無しを返す</returns>
    Public Function IsCount(ByRef intElectionID As Integer, _
                             ByRef strPollCode As String) As Boolean
        '未初期化なら対象外
        If Me.mInitialize = False Then Return False
        'データの数だけ繰り返し .ElectionIDで判断
        Dim iX As Integer
        ' Uses the same match rule as GetCount but only reports whether an entry exists. Every
        ' listed poll code gets an entry during a refresh, even one with no rows.
        For iX = 0 To Me.mCountList.Count - 1
            With Me.mCountList.Item(iX)
                If .ElectionID = intElectionID AndAlso _
                    .PollCode.Equals(strPollCode) = True Then
                    Return True
                End If
            End With
        Next iX
        Return False
    End Function

    ''' <summary>情報をリフレッシュする</summary>
    ''' <param name="frmOwner">親フォーム</param>
    ''' <param name="dbOperate">操作接続クラス</param>
    ''' <param name="elElection">選挙情報保持クラス</param>
    ''' <param name="datExecuteDay">取得対象日付(インスタンス時間は00:00:00固定)</param>
    ''' <param name="isGetAll">全ての日付を取得する場合は専用相手の投票区コードを対象にしない</param>
    Public Sub RefreshData(ByRef frmOwner As FormBasis, _
                           ByRef dbOperate As Database, _
                           ByRef elElection As ElectionInformation, _
                           ByRef datExecuteDay As Date, _
                           Optional ByVal isGetAll As Boolean = False)
        ' Passed as False to both query builders for every election.
        Const _DEL_WITH_OVERSEAS As Boolean = False
        Dim datMaxExecuteDay As Date
        Dim strPresetPollCode As String
        Dim arrElection() As ElectionData
        Dim exeException As MessageDialogErrorException = Nothing
        Dim dtbGet As System.Data.DataTable = Nothing
        Dim lstPollCodes As List(Of String) = Nothing
        Dim strSql As String = String.Empty
        '判断
        If dbOperate Is Nothing Then
            ' These checks run before Dispose, so a missing argument throws while the previously
            ' loaded data stays usable.
            Throw New ExceptionCommon("データベース接続用クラスが準備されていません。")
        End If
        If dbOperate.IsCreated() = False Then
            Throw New ExceptionCommon("データベース接続が行われていません。")
        End If
        If elElection Is Nothing Then
            Throw New ExceptionCommon("選挙情報保持クラスが準備されていません。")
        End If
        '事前に初期化
        Me.Dispose()
        '選挙情報を取得
        '※取得後、IDがシフトアウトされる場合もある(立候補登録促進等)為
        '　基準日からの選挙を対象とする為、1つ目のデータ(＝基準日)を抽出する
        arrElection = elElection.GetElectionDataArray(datExecuteDay.Date)
        '未抽出なら
        If arrElection.Length < 1 Then
            ' No elections from the given date on leaves the object cleared and uninitialized. The
            ' method returns before the form is disabled, so there is nothing to restore.
            arrElection = Nothing
            Exit Sub
        End If
        '---------------------------------------------
        'ウェイトカーソル設定とカーソルを変更
        Dim blnEnabled As Boolean = False
        ' Remembers whether the owner was enabled. Only then is it disabled here and re-enabled at
        ' the end, so a form that was already disabled stays disabled.
        If Not frmOwner Is Nothing Then blnEnabled = frmOwner.Enabled
        If blnEnabled = True Then
            frmOwner.Enabled = False
            frmOwner.UseWaitCursor = True
            frmOwner.Cursor = Cursors.WaitCursor
        End If
        '情報取得中のラベルと表示インスタンスを作成・設定し、前面へ
        Dim pnlMessage As Panel = Nothing
        Dim lblMessage As Label = Nothing
        If frmOwner IsNot Nothing Then
            Dim bsBase As FormBasisAccept = Nothing
            ' The theme colours come from the owner when it is a FormBasisAccept. For a plain
            ' FormBasis whose Name equals the literal, they come from the My.Forms default
            ' instance instead. Any other owner gets no message panel.
            If TypeOf frmOwner Is FormBasisAccept Then
                bsBase = CType(frmOwner, FormBasisAccept)
            ElseIf TypeOf frmOwner Is FormBasis And frmOwner.Name = "投票状況一覧" Then
                '[C][T] 定型ではない為、専用判断
                bsBase = My.Forms.FormBasisAccept
            End If
            If bsBase IsNot Nothing Then
                lblMessage = New Label
                lblMessage.Text = "情報の読み込み中です。しばらくお待ちください..."
                lblMessage.AutoSize = False
                lblMessage.Left = 0
                lblMessage.Top = 0
                lblMessage.Width = 500
                lblMessage.Height = 200
                lblMessage.TextAlign = ContentAlignment.MiddleCenter
                lblMessage.BackColor = bsBase.ThemaSubBackColor
                lblMessage.ForeColor = bsBase.ThemaSubForeColor
                '
                pnlMessage = New Panel
                pnlMessage.BorderStyle = BorderStyle.FixedSingle
                pnlMessage.BackColor = lblMessage.BackColor
                pnlMessage.ForeColor = lblMessage.ForeColor
                pnlMessage.Width = lblMessage.Width
                pnlMessage.Height = lblMessage.Height
                ' Centres the panel in the client area with integer division. A client width of
                ' 1000 and a panel width of 500 give Left = 0 + (1000 - 500) \ 2 = 250.
                pnlMessage.Left = frmOwner.ClientRectangle.Left + (frmOwner.ClientRectangle.Width - pnlMessage.Width) \ 2
                pnlMessage.Top = frmOwner.ClientRectangle.Top + (frmOwner.ClientRectangle.Height - pnlMessage.Height) \ 2
                pnlMessage.Controls.Add(lblMessage)
                frmOwner.Controls.Add(pnlMessage)
                pnlMessage.BringToFront()
                ' Lets the panel paint before the long queries below block the UI thread.
                Application.DoEvents()
                '元に戻す
                If blnEnabled = True Then frmOwner.Cursor = Cursors.WaitCursor
            End If
        End If
        '初期化
        Me.mCountList = New List(Of ElectorData)
        strPresetPollCode = String.Empty
        '投票状況一覧に対する対応
        If isGetAll = False AndAlso AppGlobal.Terminal IsNot Nothing AndAlso AppGlobal.Terminal.ModeKind = TerminalModeKind.SPECIFIC Then
            strPresetPollCode = AppGlobal.Terminal.PollsCode
        End If
        Try
            'メイン処理
            'SQL文用投票区コード羅列と強制投票区コードの準備
            lstPollCodes = New List(Of String)
            ' A preset code gives a single-entry list. Otherwise the list holds every distinct
            ' code from the ledger table in ascending order.
            If strPresetPollCode.Length > 0 Then
                lstPollCodes.Add(strPresetPollCode)
            Else
                strSql = "SELECT DISTINCT [投票区コード] FROM [選挙人台帳] " & _
                        "  ORDER BY [投票区コード] ASC;"
                dtbGet = dbOperate.GetDataTable(strSql)
                For iX As Integer = 0 To dtbGet.Rows.Count - 1
                    ' getString turns a DBNull code into an empty string, so such a district is
                    ' still listed.
                    lstPollCodes.Add(Me.getString(dtbGet.Rows(iX).Item("投票区コード")))
                Next iX
                dtbGet.Dispose()
                dtbGet = Nothing
                strSql = String.Empty
            End If
            '対象選挙IDが相手となる当日投票・繰越使用する場合の処理戻り値
            Dim fncTouJituRedirectSQL As Func(Of System.Data.DataTable, Dictionary(Of String, IEnumerable(Of System.Data.DataRow))) =
                Function(d) d.AsEnumerable.
                        GroupBy(Function(r) r.Field(Of String)("TOHYO_KU")).
                        ToDictionary(Function(g) g.Key, Function(g) g.AsEnumerable)
            ' The first and last codes bound the range given to the query builders. With isGetAll
            ' both stay empty, and with a single code the end stays empty. An empty code list
            ' makes lstPollCodes(0) throw, which reaches the caller as ExceptionCommon through the
            ' Catch below.
            Dim strPollCode1st As String = String.Empty
            Dim strPollCodeEnd As String = String.Empty
            If isGetAll = False Then
                strPollCode1st = lstPollCodes(0)
                If lstPollCodes.Count > 1 Then strPollCodeEnd = lstPollCodes(lstPollCodes.Count - 1)
            End If
            '全選挙に対して基本情報を作成・追加
            datMaxExecuteDay = arrElection(0).ExecuteDay
            ' For each election, the query result is grouped by TOHYO_KU into a dictionary from
            ' poll code to its rows, so each code below is a single lookup.
            For iX2 As Integer = 0 To arrElection.Count - 1
                Dim strElectionID As String = arrElection(iX2).ID.ToString   '繰り越しで使用
                Dim lstTouJituSQL As Dictionary(Of String, IEnumerable(Of System.Data.DataRow)) =
                    fncTouJituRedirectSQL(K_TOUJITU_YUKEN_GLOBAL_MULTI(strElectionID, arrElection(iX2).WorkKindCode, "2", arrElection(iX2).ListCode, arrElection(iX2).ExecuteDay, Date.MinValue, strPollCode1st, strPollCodeEnd, _DEL_WITH_OVERSEAS))
                Dim lstTouTenSQL As Dictionary(Of String, IEnumerable(Of System.Data.DataRow)) = Nothing
                '
                If arrElection(iX2).WorkKindCode = ElectionWorkKind.県政 And AppGlobal.System.TransPrefAddVoter = TransPrefAddVoterKind.VOTED_ADD Then
                    ' Runs the additional query only for 県政 elections when TransPrefAddVoter is
                    ' VOTED_ADD; otherwise lstTouTenSQL stays Nothing.
                    lstTouTenSQL = fncTouJituRedirectSQL(K_TOUJITU_TEN_GLOBAL_MULTI(strElectionID, arrElection(iX2).ListCode, arrElection(iX2).ExecuteDay, Date.MinValue, strPollCode1st, strPollCodeEnd, _DEL_WITH_OVERSEAS, True))
                End If
                '呼び出し元に対して戻って行っているか不明なので前面へ
                If Not frmOwner Is Nothing Then
                    ' Raises the owner after each election's query and pumps messages, then
                    ' reapplies the wait cursor that DoEvents may have reset.
                    frmOwner.BringToFront()
                    Application.DoEvents()
                    '元に戻す
                    If blnEnabled = True Then frmOwner.Cursor = Cursors.WaitCursor
                End If
                '
                For iX3 As Integer = 0 To lstPollCodes.Count - 1
                    ' Both totals are overwritten by Sum on every pass, so no value carries over
                    ' between poll codes.
                    Dim lngDataM As Long      '男
                    Dim lngDataF As Long      '女
                    'データセットを現在の対象に
                    strPresetPollCode = lstPollCodes(iX3)
                    'データを抽出
                    Dim arrGetData As System.Data.DataRow() = If(lstTouJituSQL.ContainsKey(strPresetPollCode), lstTouJituSQL(strPresetPollCode).ToArray(), New System.Data.DataRow() {})
                    ' Rows with 性別 1 count as male and rows with 2 as female; any other value is
                    ' in neither total. For example, rows (1,120), (2,130) and (1,5) give M = 125
                    ' and F = 130. A code with no rows gives an empty array and zero counts. Sum
                    ' adds in Integer before the result is widened to Long.
                    Dim enumGetDataM = From r As System.Data.DataRow In arrGetData _
                                       Where r.Field(Of Byte)("性別") = 1
                                       Select r.Field(Of Integer)("TCNT")
                    Dim enumGetDataF = From r As System.Data.DataRow In arrGetData _
                                       Where r.Field(Of Byte)("性別") = 2
                                       Select r.Field(Of Integer)("TCNT")
                    lngDataM = enumGetDataM.Sum()
                    lngDataF = enumGetDataF.Sum()
                    '↓県政＆全員移載の場合の対応
                    If arrElection(iX2).WorkKindCode = ElectionWorkKind.県政 And AppGlobal.System.TransPrefAddVoter = TransPrefAddVoterKind.VOTED_ADD Then
                        '既存人数を取得する際に使用するSQLで対象があれば
                        If lstTouTenSQL IsNot Nothing AndAlso lstTouTenSQL.ContainsKey(strPresetPollCode) Then
                            'データを抽出
                            Dim arrGetDataAdd As System.Data.DataRow() = lstTouTenSQL(strPresetPollCode).ToArray()
                            ' Adds the second query's counts for the same poll code onto the
                            ' totals from the first query.
                            Dim enumGetDataMAdd = From r As System.Data.DataRow In arrGetDataAdd _
                                               Where r.Field(Of Byte)("性別") = 1
                                               Select r.Field(Of Integer)("TCNT")
                            Dim enumGetDataFAdd = From r As System.Data.DataRow In arrGetDataAdd _
                                               Where r.Field(Of Byte)("性別") = 2
                                               Select r.Field(Of Integer)("TCNT")
                            lngDataM += enumGetDataMAdd.Sum()
                            lngDataF += enumGetDataFAdd.Sum()
                        End If
                    End If
                    '追加
                    mCountList.Add(New ElectorData(arrElection(iX2).ID, arrElection(iX2).ExecuteDay, strPresetPollCode, lngDataM, lngDataF))
                Next iX3
            Next iX2
        Catch exeException
            'キャプチャー
        Catch ex As Exception
            ' A MessageDialogErrorException is caught straight into exeException. Any other
            ' exception is wrapped with its message, and the original is kept as the inner
            ' exception. Both are rethrown only after the UI has been restored.
            exeException = New ExceptionCommon(ex.Message, ex)
        Finally
            ' Releases the temporary table, the code list and the local election array whether or
            ' not the load succeeded.
            If Not dtbGet Is Nothing Then
                dtbGet.Dispose()
                dtbGet = Nothing
            End If
            If Not lstPollCodes Is Nothing Then
                lstPollCodes.Clear()
                lstPollCodes = Nothing
            End If
            If Not arrElection Is Nothing Then
                For iX As Integer = 0 To arrElection.Length - 1
                    arrElection(iX) = Nothing
                Next iX
                arrElection = Nothing
            End If
        End Try
        ' Removes and disposes the message label and panel after the Try block, before any
        ' rethrow, so the overlay does not remain on the form.
        If Not frmOwner Is Nothing AndAlso Not pnlMessage Is Nothing Then
            pnlMessage.Controls.Remove(lblMessage)
            lblMessage.Dispose()
            lblMessage = Nothing
            frmOwner.Controls.Remove(pnlMessage)
            pnlMessage.Dispose()
            pnlMessage = Nothing
        End If
        '元に戻す
        If blnEnabled = True Then
            ' Restores the cursor and the enabled state only when this method changed them.
            frmOwner.Cursor = Cursors.Default
            frmOwner.UseWaitCursor = False
            frmOwner.Enabled = True
        End If
        '通常例外
        If exeException IsNot Nothing Then
            'コレクションを解放
            Me.Dispose()
            '例外発生
            Throw exeException
        End If
        '執行日付の設定
        If Date.Compare(datExecuteDay, Date.MinValue) <> 0 Then
            ' Stores only the date part of the requested day. When Date.MinValue was passed, the
            ' first election's date is stored instead.
            Me.mExecuteDay = datExecuteDay.Date
        Else
            Me.mExecuteDay = datMaxExecuteDay.Date
        End If
        '初期化状況設定
        Me.mInitialize = True
    End Sub

    ''' <summary>文字列を返す</summary>
    ''' <param name="objValue">値(DBの値)</param>
    ''' <returns>文字列を返す</returns>
    Private Function getString(ByRef objValue As Object) As String
        ' DBNull gives an empty string. A String is returned as it is, without trimming. Any other
        ' type makes DirectCast throw and falls back to ToString with Trim. Nothing is not DBNull,
        ' so it is returned as Nothing.
        If IsDBNull(objValue) = True Then
            Return String.Empty
        Else
            Dim strValue As String
            Try
                strValue = DirectCast(objValue, String)
            Catch ex As Exception
                strValue = objValue.ToString.Trim
            End Try
            Return strValue
        End If
    End Function

    ''' <summary>人数クラス 調整は別で取得出来るようにしている為、男女人数のみ</summary>
    Private Class ElectorData
        ''' <summary>選挙ID</summary>
        Private mElectionID As Integer
        ''' <summary>対象執行日付</summary>
        Private mExecuteDay As Date
        ''' <summary>投票区コード</summary>
        Private mPollCode As String
        ''' <summary>人数</summary>
        Private mCountNumber() As Long

        ''' <summary>コンストラクタ</summary>
        ''' <param name="intElectionID">選挙ID</param>
        ''' <param name="datExecuteDay">対象執行日付(時間部分は00:00:00)</param>
        ''' <param name="strPollCode">投票区コード</param>
        ''' <param name="lngCountM">男性人数</param>
        ''' <param name="lngCountF">女性人数</param>
        Public Sub New(ByRef intElectionID As Integer, _
                       ByRef datExecuteDay As Date, _
                       ByRef strPollCode As String, _
                       ByRef lngCountM As Long, _
                       ByRef lngCountF As Long)
            '保持
            Me.mElectionID = intElectionID
            ' The counts array keeps the male count at index 0 and the female count at index 1;
            ' CountNumber depends on this order.
            Me.mExecuteDay = datExecuteDay
            Me.mPollCode = strPollCode
            Me.mCountNumber = New Long() {lngCountM, lngCountF}
        End Sub

        ''' <summary>選挙IDを返す</summary>
        Public ReadOnly Property ElectionID() As Integer
            Get
                Return Me.mElectionID
            End Get
        End Property

        ''' <summary>対象執行日付を返す</summary>
        Public ReadOnly Property ExecuteDay() As Date
            Get
                Return Me.mExecuteDay
            End Get
        End Property

        ''' <summary>投票区コードを返す</summary>
        Public ReadOnly Property PollCode() As String
            Get
                Return Me.mPollCode
            End Get
        End Property

        ''' <summary>人数を返す</summary>
        ''' <param name="intKind">性別区分コード</param>
        ''' <returns>人数を返す</returns>
        Public Function CountNumber(ByRef intKind As Integer) As Long
            ' Code 1 returns the male count and code 2 the female count. Any other code returns
            ' the sum, so with M = 125 and F = 130 a code of 0 returns 255.
            Select Case intKind
                Case 1
                    Return Me.mCountNumber(0)
                Case 2
                    Return Me.mCountNumber(1)
                Case Else
                    Return Me.mCountNumber(0) + Me.mCountNumber(1)
            End Select
        End Function
    End Class
End Class
