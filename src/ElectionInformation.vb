' Loads election records from the database into an in-memory list and answers lookups, filtered
' listings and selection arrays from it. GetData must run first: it clears the list, reads the
' election table plus three code master tables, joins them row by row and keeps only elections
' whose list category fits the current system mode. The same pass tracks whether every kept
' election shares one execution day and one list category code, exposed through OnlyExecuteDay and
' OnlyListKindCode. The ID lookups go through getElectionIndex, and the array getters hand out
' results built from the list without exposing the list itself.
Option Compare Text
Option Explicit On
Option Strict On

''' <summary>選挙情報を取り扱います</summary>
Public Class ElectionInformation

    ' <summary>デフォルトの選挙人名簿参照時の年齢|当日満年齢を定義します</summary>
    Private Const DEFAULT_VOTING_AGE As Integer = 18

    ' <summary>選挙情報一覧を定義します</summary>
    Private mElection As List(Of ElectionData)

    ' <summary>取り扱う選挙名簿が一種類しか存在しない場合にその執行日を設定します。</summary>
    Private mOnlyExecuteDay As Date

    ' <summary>取り扱う選挙名簿が一種類しか存在しない場合にその分類ｺｰﾄﾞを設定します。</summary>
    Private mOnlyListKindCode As String

    ' <summary>選挙種別に属する公示告示の適用範囲を取得します</summary>
    ''' <param name="intTarget">適用範囲をを取得する選挙の種別を表す選挙種別ｺｰﾄﾞ値を指定します。</param>
    ''' <returns>選挙種別に属する公示告示の適用範囲を表す日数を戻します。</returns>
    Public Shared Function GetDefaultNoticeBackCalc(ByVal intTarget As Integer) As Integer
        ' Integer.MinValue is the sentinel for an undefined kind, and it is passed straight
        ' through so callers can tell "no kind" from a real day count; for example, 5 gives 17, 99
        ' gives 14 and an unlisted code such as 10 falls to Else and gives 7.
        Dim intDays As Integer = Integer.MinValue
        Select Case intTarget
            Case Is = 1, 2, 3, 13   '衆・参・国民投票・都道府県
                intDays = 12
            Case Is = 4, 5, 6, 7    '市・町・村・特別
                intDays = 17
            Case Is = 8, 9          '財産・土地
                intDays = 9
            Case Is = 99            '寄付行為
                intDays = 14
            Case Is = Integer.MinValue  '未定義
                intDays = Integer.MinValue
            Case Else               'その他
                intDays = 7
        End Select
        Return intDays
    End Function

    ''' <summary>クラスのインスタンスを返します</summary>
    Public Sub New()
        ' Starts empty, so every getter returns empty arrays or sentinels until GetData has filled
        ' the list.
        mElection = New List(Of ElectionData)
        mOnlyExecuteDay = Date.MinValue
        mOnlyListKindCode = String.Empty
    End Sub

    ''' <summary>取り扱う選挙名簿が1種類しか存在しない場合にその執行日を返します。</summary>
    ''' <value>1種類しか存在しない場合に選挙名簿の執行日が格納されます。</value>
    Public ReadOnly Property OnlyExecuteDay() As Date
        Get
            ' Date.MinValue here means that nothing is loaded or that the kept elections have more
            ' than one execution day.
            Return mOnlyExecuteDay
        End Get
    End Property

    ''' <summary>取り扱う選挙名簿が一種類しか存在しない場合にその分類ｺｰﾄﾞを返します。</summary>
    ''' <value>1種類しか存在しない場合に選挙名簿の分類コード値が格納されます。</value>
    Public ReadOnly Property OnlyListKindCode() As String
        Get
            ' String.Empty means that nothing is loaded, that the kept elections differ in list
            ' category, or that the first kept election had no matching category row.
            Return mOnlyListKindCode
        End Get
    End Property

    ''' <summary>選挙情報を比較します</summary>
    ''' <param name="datElections">比較する選挙情報クラスを指定します。</param>
    ''' <returns>比較した結果を戻します。</returns>
    Public Function Equals(ByRef datElections As ElectionInformation) As Boolean
        ' The comparison depends on order: both sides must hold the same number of elections, and
        ' item j must equal item j, in load order.
        If (datElections Is Nothing) Then Return False
        ' The parameterless overload passes Date.MinValue and NONE, so this gets every election of
        ' the other instance, unfiltered and in its load order.
        Dim datTarget() As ElectionData = datElections.GetElectionDataArray
        Dim bolReturn As Boolean = (mElection.Count = datTarget.Length)
        Dim j As Integer
        If (bolReturn) Then
            For j = 0 To (mElection.Count - 1)
                bolReturn = mElection(j).Equals(datTarget(j))
                If Not (bolReturn) Then Exit For
            Next j
        End If
        ' Only the local array's slots are cleared here; the other instance's own list is not
        ' touched.
        For j = 0 To (datTarget.Length - 1)
            datTarget(j) = Nothing
        Next j
        datTarget = Nothing
        Return bolReturn
    End Function

    ''' <summary>選挙の一覧を選択形式で取得します</summary>
    ''' <returns>選挙の一覧が格納されたｺｰﾄﾞｲﾝﾃｸﾞﾗｰの配列を戻します。</returns>
    Public Function GetElectionArray() As CodeItemInteger()
        Return Me.GetElectionArray(False)
    End Function

    ''' <summary>選挙の一覧を選択形式で取得します</summary>
    ''' <param name="bolTopEmpty">先頭に未定義を追加する場合は true ですがデフォルトは false に設定されています</param>
    ''' <returns>選挙の一覧が格納されたｺｰﾄﾞｲﾝﾃｸﾞﾗｰの配列を戻します。</returns>
    Public Function GetElectionArray(ByRef bolTopEmpty As Boolean) As CodeItemInteger()
        ' intSeed is the offset of the first election slot: 1 when a blank entry takes index 0,
        ' otherwise 0.
        Dim intSeed As Integer = 0
        Dim datReturn() As CodeItemInteger
        If (mElection.Count > 0) Then
            If (bolTopEmpty) Then
                ' With 3 elections and bolTopEmpty true this makes 4 slots: a blank
                ' CodeItemInteger at 0 and the elections at 1 to 3.
                ReDim datReturn(mElection.Count)
                datReturn(0) = New CodeItemInteger
                intSeed += 1
            Else
                ReDim datReturn(mElection.Count - 1)
            End If
        Else
            If (bolTopEmpty) Then
                ReDim datReturn(0)
                datReturn(0) = New CodeItemInteger
                intSeed += 1
            Else
                ' ReDim to -1 yields a zero-length array rather than Nothing, so callers can
                ' always read Length.
                ReDim datReturn(-1)
            End If
        End If
        Dim i As Integer
        With mElection
            For i = 0 To (.Count - 1)
                With .Item(i)
                    datReturn(i + intSeed) = New CodeItemInteger(.Name, .ID)
                End With
            Next i
        End With
        Return datReturn
    End Function

    ''' <summary>選挙の一覧を選択形式で取得します</summary>
    ''' <returns>選挙の一覧に含まれる選挙種別の配列を戻します。</returns>
    Public Function GetElectionArrayKind() As ElectionKind()
        ' Collects each distinct KindCode once, in the order it is first met in the load order.
        Dim datKind As New List(Of ElectionKind)
        Dim datReturn As ElectionKind()
        With mElection
            Dim i As Integer
            Dim datTarget As ElectionData
            For i = 0 To (.Count - 1)
                datTarget = .Item(i)
                If Not (datKind.Contains(datTarget.KindCode)) Then
                    datKind.Add(datTarget.KindCode)
                End If
            Next i
        End With
        If (datKind.Count > 0) Then
            ReDim datReturn(datKind.Count - 1)
            Dim j As Integer
            For j = 0 To (datKind.Count - 1)
                datReturn(j) = datKind.Item(j)
            Next j
        Else
            ReDim datReturn(-1)
        End If
        ' Clearing the list has no effect on the result, since datReturn already holds its own
        ' array.
        datKind.Clear()
        Return datReturn
    End Function

    ''' <summary>選挙の一覧を選択形式で取得します(正式名称のみ)</summary>
    ''' <returns>選挙の一覧が格納されたｺｰﾄﾞｲﾝﾃｸﾞﾗｰの配列を戻します。</returns>
    Public Function GetElectionArrayOfficialName() As CodeItemInteger()
        Dim datReturn() As CodeItemInteger
        If (mElection.Count > 0) Then
            ReDim datReturn(mElection.Count - 1)
        Else
            ReDim datReturn(-1)
        End If
        Dim i As Integer
        With mElection
            For i = 0 To (.Count - 1)
                With .Item(i)
                    datReturn(i) = New CodeItemInteger(.OfficialName, .ID)
                End With
            Next i
        End With
        Return datReturn
    End Function

    ''' <summary>選挙の一覧を選択形式で取得します(略称のみ)</summary>
    ''' <returns>選挙の一覧が格納されたｺｰﾄﾞｲﾝﾃｸﾞﾗｰの配列を戻します。</returns>
    Public Function GetElectionArrayShortName() As CodeItemInteger()
        Dim datReturn() As CodeItemInteger
        If (mElection.Count > 0) Then
            ReDim datReturn(mElection.Count - 1)
        Else
            ReDim datReturn(-1)
        End If
        Dim i As Integer
        With mElection
            For i = 0 To (.Count - 1)
                With .Item(i)
                    datReturn(i) = New CodeItemInteger(.ShortName, .ID)
                End With
            Next i
        End With
        Return datReturn
    End Function

    ''' <summary>指定されたIDを持つ選挙データを取得します</summary>
    ''' <param name="intID">選挙データを取得する ID を指定します。</param>
    ''' <returns>取得した選挙データを戻します。該当しない場合は NULL が戻ります。</returns>
    Public Function GetElectionData(ByRef intID As Integer) As ElectionData
        ' Unknown IDs come back as the Integer.MinValue sentinel and end up as Nothing for the
        ' caller.
        Dim intTarget As Integer = Me.getElectionIndex(intID)
        If (intTarget = Integer.MinValue) Then Return Nothing
        ' The caller gets the result of Clone rather than the item stored in mElection.
        Return mElection.Item(intTarget).Clone
    End Function

    ''' <summary>選挙の一覧を選択形式で取得します</summary>
    ''' <returns>選挙の一覧が格納された選挙情報の配列を戻します。</returns>
    Public Function GetElectionDataArray() As ElectionData()
        ' Date.MinValue turns off the date filter in the two-argument overload, so every loaded
        ' election is returned.
        Return Me.GetElectionDataArray(Date.MinValue)
    End Function

    ''' <summary>選挙の一覧を選択形式で取得します</summary>
    ''' <param name="isUseWorkKind">既定の処理ではなく選挙区分でソートする場合は true が指定されます。</param>
    ''' <returns>選挙の一覧が格納された選挙情報の配列を戻します。</returns>
    Public Function GetElectionDataArray(ByRef isUseWorkKind As Boolean) As ElectionData()
        ' True orders the copies by 選挙区分 (WorkKindCode), keeping the load order within one.
        ' False sorts them with Array.Sort, which relies on ElectionData's own comparison.
        If isUseWorkKind Then
            Return Me.GetElectionDataArray().OrderBy(Function(datElection) datElection.WorkKindCode).ToArray()
        End If
        ' The parameterless call here resolves to the unfiltered overload, so all elections are
        ' sorted.
        Dim datResult As ElectionData() = Me.GetElectionDataArray()
        Array.Sort(datResult)
        Return datResult
    End Function

    ''' <summary>選挙の一覧を選択形式で取得します</summary>
    ''' <param name="datExecute">未設定の場合は全ての選挙を対象にしますが、執行日の設定がある場合はその日付を条件にします。</param>
    ''' <returns>選挙の一覧が格納された選挙情報の配列を戻します。</returns>
    Public Function GetElectionDataArray(ByRef datExecute As Date) As ElectionData()
        ' NONE turns off the list category filter, so only the date, if one is given, narrows the
        ' result.
        Dim intNoneListKind As ElectionListKind = ElectionListKind.NONE
        Return Me.GetElectionDataArray(datExecute, intNoneListKind)
    End Function

    ''' <summary>選挙の一覧を選択形式で取得します</summary>
    ''' <param name="datExecute">未設定の場合は全ての選挙を対象にしますが、執行日の設定がある場合はその日付を条件にします。</param>
    ''' <param name="intListKind">未設定の場合は全ての選挙名簿を対象にしますが、設定がある場合はその分類を条件にします。</param>
    ''' <returns>選挙の一覧が格納された選挙情報の配列を戻します。</returns>
    Public Function GetElectionDataArray(ByRef datExecute As Date, ByRef intListKind As ElectionListKind) As ElectionData()
        ' Only the date part is used as the match value; a call with 14:00 on some day matches
        ' elections whose ExecuteDay equals midnight of that day.
        Dim datTarget As Date = datExecute.Date
        Dim datSelect As New List(Of Integer)
        With mElection
            Dim i As Integer
            Dim bolExec As Boolean
            For i = 0 To (.Count - 1)
                bolExec = True
                ' The test of whether to filter uses the argument as given, so only exactly
                ' Date.MinValue means "all dates".
                If (DateTime.Compare(datExecute, Date.MinValue) <> 0) Then
                    bolExec = (DateTime.Compare(.Item(i).ExecuteDay, datTarget) = 0)
                End If
                If (bolExec) Then
                    ' The list category test runs only on items that passed the date test; both
                    ' filters must hold for an item to be kept.
                    If (intListKind <> ElectionListKind.NONE) Then
                        bolExec = (.Item(i).ListCode = intListKind)
                    End If
                End If
                ' Indexes are collected first so the result array can be sized exactly before it
                ' is filled.
                If (bolExec) Then datSelect.Add(i)
            Next i
        End With
        Dim datReturn() As ElectionData
        If (datSelect.Count > 0) Then
            ReDim datReturn(datSelect.Count - 1)
        Else
            ReDim datReturn(-1)
        End If
        Dim j As Integer
        With mElection
            For j = 0 To (datSelect.Count - 1)
                ' Each slot takes the result of Clone, in the same relative order as mElection.
                datReturn(j) = .Item(datSelect(j)).Clone()
            Next j
        End With
        Return datReturn
    End Function

    ''' <summary>指定された ID から選挙名称を取得します</summary>
    ''' <param name="intID">選挙名称を取得する選挙の ID を指定します。</param>
    ''' <returns>指定された選挙名称を戻します。</returns>
    Public Function GetElectionName(ByRef intID As Integer) As String
        ' An unknown ID gives String.Empty instead of an error, just as the official and short
        ' name getters below do.
        Dim intTarget As Integer = Me.getElectionIndex(intID)
        If (intTarget = Integer.MinValue) Then Return String.Empty
        Return mElection.Item(intTarget).Name
    End Function

    ''' <summary>指定された ID から選挙正式名称を取得します</summary>
    ''' <param name="intID">選挙正式名称を取得する選挙の ID を指定します。</param>
    ''' <returns>指定された選挙正式名称を戻します。</returns>
    Public Function GetElectionOfficialName(ByRef intID As Integer) As String
        Dim intTarget As Integer = Me.getElectionIndex(intID)
        If (intTarget = Integer.MinValue) Then Return String.Empty
        Return mElection.Item(intTarget).OfficialName
    End Function

    ''' <summary>指定された ID から選挙略称を取得します</summary>
    ''' <param name="intID">選挙略称を取得する選挙の ID を指定します。</param>
    ''' <returns>指定された選挙略称を戻します。</returns>
    Public Function GetElectionShortName(ByRef intID As Integer) As String
        Dim intTarget As Integer = Me.getElectionIndex(intID)
        If (intTarget = Integer.MinValue) Then Return String.Empty
        Return mElection.Item(intTarget).ShortName
    End Function

    ''' <summary>選挙情報を取得します</summary>
    ''' <param name="dbOperate">データベースの操作を行うクラスを指定します。</param>
    Public Sub GetData(ByRef dbOperate As Database)
        ' These checks run before any state is cleared, so a failed precondition leaves the
        ' previously loaded data in place.
        If (dbOperate Is Nothing) Then
            Throw New ExceptionCommon("データベース接続用クラスが準備されていません。")
        End If
        If Not (dbOperate.IsCreated) Then
            Throw New ExceptionCommon("データベース接続が行われていません。")
        End If
        ' Resetting at the start means a reload never mixes old and new records; assigning Nothing
        ' to a Date gives Date.MinValue.
        mElection.Clear()
        mOnlyExecuteDay = Nothing
        mOnlyListKindCode = String.Empty
        '---------------------------------------------------------------
        Dim datElection As DataTable = Nothing
        Dim datKindOfElection As DataTable = Nothing
        Dim datWorkKind As DataTable = Nothing
        Dim datListKind As DataTable = Nothing
        '---------------------------------------------------------------
        Dim datError As MessageDialogErrorException = Nothing
        '---------------------------------------------------------------
        Try
            '選挙情報を取得します
            Dim strSQL As String = "SELECT * FROM [選挙情報] ORDER BY [執行日]ASC,[ID]ASC,[選挙種別]ASC;"
            ' The ORDER BY on 執行日, ID and 選挙種別 sets the load order that Equals, the array getters
            ' and GetElectionArrayKind all follow.
            datElection = dbOperate.GetDataTable(strSQL)
            '選挙種別情報を取得します
            strSQL = "SELECT [c_key]AS[選挙種別],[c_wk]AS[選挙区分],[c_swk]AS[名簿区分],[c_data]AS[既定正式名],[c_seki]AS[既定一般名],[c_ad]AS[既定短縮名] FROM [選挙種別マスタ] ORDER BY [c_key]ASC;"
            datKindOfElection = dbOperate.GetDataTable(strSQL)
            '選挙区分情報を取得します
            strSQL = "SELECT [c_key]AS[選挙区分],[c_data]AS[選挙区分名] FROM [選挙区分マスタ] ORDER BY [c_key]ASC;"
            datWorkKind = dbOperate.GetDataTable(strSQL)
            '名簿区分情報を取得します
            strSQL = "SELECT [c_key]AS[名簿区分],[c_data]AS[名簿区分名] FROM [名簿区分マスタ] ORDER BY [c_key]ASC;"
            datListKind = dbOperate.GetDataTable(strSQL)
            '選挙情報を構築します
            Dim i As Integer
            Dim datItem As ElectionData
            Dim bolAdd As Boolean
            Dim datTemp As System.Data.DataRow()
            For i = 0 To (datElection.Rows.Count - 1)
                datItem = New ElectionData
                ' getInteger turns DBNull or unparsable text into Integer.MinValue instead of
                ' throwing, so a bad cell never stops the load.
                datItem.ID = Me.getInteger(datElection.Rows(i).Item("ID"))
                Try
                    ' Falls back to NONE if the conversion to the enum throws.
                    datItem.KindCode = CType(Me.getInteger(datElection.Rows(i).Item("選挙種別")), ElectionKind)
                Catch ex As Exception
                    datItem.KindCode = ElectionKind.NONE
                End Try
                datItem.ExecuteDay = Me.getDate(datElection.Rows(i).Item("執行日"))
                datItem.OfficialName = Me.getString(datElection.Rows(i).Item("選挙正式名称"))
                datItem.Name = Me.getString(datElection.Rows(i).Item("選挙名称"))
                datItem.ShortName = Me.getString(datElection.Rows(i).Item("選挙略称"))
                datItem.PublicDay = Me.getDate(datElection.Rows(i).Item("公示告示日"))
                datItem.OverseasDeliverStart = Me.getDate(datElection.Rows(i).Item("在外交付開始日"))
                datItem.DeliverStart = Me.getDate(datElection.Rows(i).Item("交付開始日"))
                datItem.DeliverEnd = Me.getDate(datElection.Rows(i).Item("交付終了日"))
                datItem.AcceptStart = Me.getDate(datElection.Rows(i).Item("受理開始日"))
                datItem.VoteStart = Me.getDate(datElection.Rows(i).Item("期日前開始日"))
                datItem.EntryDatum = Me.getDate(datElection.Rows(i).Item("登録基準日"))
                datItem.VotingAge = Me.getInteger(datElection.Rows(i).Item("執行日満年齢"))
                '----------------------------------------
                If (datItem.VotingAge < 0) Then
                    datItem.VotingAge = DEFAULT_VOTING_AGE
                End If
                '----------------------------------------
                '選挙種別情報を取得します
                strSQL = "[選挙種別]='" & AppGlobal.Format.ToStringNumber(CInt(datItem.KindCode), "00") & "'"
                datTemp = datKindOfElection.Select(strSQL)
                ' When no master row matches, the work kind, list code, default names and category
                ' names keep whatever ElectionData starts with.
                If (datTemp IsNot Nothing) Then
                    If (datTemp.Length > 0) Then
                        Try
                            datItem.WorkKindCode = CType(Me.getInteger(datTemp(0).Item("選挙区分")), ElectionWorkKind)
                        Catch ex As Exception
                            datItem.WorkKindCode = ElectionWorkKind.NONE
                        End Try
                        Try
                            datItem.ListCode = CType(Me.getInteger(datTemp(0).Item("名簿区分")), ElectionListKind)
                        Catch ex As Exception
                            datItem.ListCode = ElectionListKind.NONE
                        End Try
                        datItem.DefaultOfficialName = Me.getString(datTemp(0).Item("既定正式名"))
                        datItem.DefaultName = Me.getString(datTemp(0).Item("既定一般名"))
                        datItem.DefaultShortName = Me.getString(datTemp(0).Item("既定短縮名"))
                        '選挙区分を取得します
                        strSQL = "[選挙区分]='" & CInt(datItem.WorkKindCode).ToString & "'"
                        datTemp = datWorkKind.Select(strSQL)
                        If (datTemp IsNot Nothing) Then
                            If (datTemp.Length > 0) Then
                                datItem.WorkKindName = Me.getString(datTemp(0).Item("選挙区分名"))
                            End If
                        End If
                        '名簿区分を取得します
                        strSQL = "[名簿区分]='" & CInt(datItem.ListCode).ToString & "'"
                        ' After this line datTemp holds the 名簿区分 master rows, and the
                        ' single-category check below reads from them.
                        datTemp = datListKind.Select(strSQL)
                        If (datTemp IsNot Nothing) Then
                            If (datTemp.Length > 0) Then
                                datItem.ListName = Me.getString(datTemp(0).Item("名簿区分名"))
                            End If
                        End If
                    End If
                End If
                '対象選挙を検証します
                bolAdd = False
                ' Only elections whose list category suits the current system mode are kept; the
                ' default mode accepts both 通常 and 国民投票 lists.
                Select Case AppGlobal.System.SystemData
                    Case SystemDataKind.農業委員会
                        bolAdd = (datItem.ListCode = ElectionListKind.農業委員会)
                    Case SystemDataKind.海区
                        bolAdd = (datItem.ListCode = ElectionListKind.海区)
                    Case SystemDataKind.財産区
                        bolAdd = (datItem.ListCode = ElectionListKind.財産区)
                    Case SystemDataKind.土地改良区
                        bolAdd = (datItem.ListCode = ElectionListKind.土地改良区)
                    Case Else
                        bolAdd = ((datItem.ListCode = ElectionListKind.通常) Or (datItem.ListCode = ElectionListKind.国民投票))
                End Select
                If (bolAdd) Then mElection.Add(datItem)
                '全て同じ名簿であるかどうかを検証します [V0.2.0]
                If (bolAdd) Then
                    ' The first kept election sets the date; later ones only compare. With days A,
                    ' A, B the value goes A, A, then Date.MinValue, and it never returns from
                    ' Date.MinValue.
                    If (mElection.Count <= 1) Then
                        mOnlyExecuteDay = datItem.ExecuteDay
                    Else
                        If (DateTime.Compare(mOnlyExecuteDay, Date.MinValue) <> 0) Then
                            If (DateTime.Compare(mOnlyExecuteDay, datItem.ExecuteDay) <> 0) Then
                                mOnlyExecuteDay = Date.MinValue
                            End If
                        End If
                    End If
                End If
                '全て同じ選挙種別であるかどうかを検証します [V0.2.0]
                If (bolAdd) Then
                    ' The code is set only from the first kept election; if that one had no
                    ' matching category row it stays empty and later elections cannot set it.
                    If (mElection.Count <= 1) Then
                        If Not (datTemp Is Nothing) Then
                            If (datTemp.Length > 0) Then
                                mOnlyListKindCode = Me.getString(datTemp(0).Item("名簿区分"))
                            End If
                        End If
                    Else
                        ' Once emptied by a mismatch the code stays empty, so any two kept
                        ' elections with different categories clear it for good.
                        If (mOnlyListKindCode.Length > 0) Then
                            If (datTemp IsNot Nothing) Then
                                If (datTemp.Length > 0) Then
                                    Dim strTemp As String = Me.getString(datTemp(0).Item("名簿区分"))
                                    If Not (mOnlyListKindCode.Equals(strTemp)) Then
                                        mOnlyListKindCode = String.Empty
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next i
            '以上
        Catch ex As MessageDialogErrorException
            ' An exception already of the message dialog type is rethrown as is; anything else is
            ' wrapped in ExceptionCommon, keeping the original as the inner exception.
            datError = ex
        Catch ex As Exception
            datError = New ExceptionCommon(ex.Message, ex)
        Finally
            ' The four tables are disposed whether the load succeeded or failed, and those never
            ' created are skipped.
            If (datElection IsNot Nothing) Then
                datElection.Dispose()
                datElection = Nothing
            End If
            If (datKindOfElection IsNot Nothing) Then
                datKindOfElection.Dispose()
                datKindOfElection = Nothing
            End If
            If (datWorkKind IsNot Nothing) Then
                datWorkKind.Dispose()
                datWorkKind = Nothing
            End If
            If (datListKind IsNot Nothing) Then
                datListKind.Dispose()
                datListKind = Nothing
            End If
        End Try
        ' On failure the state is reset before the exception is rethrown, so callers never see a
        ' partly loaded list.
        If (datError IsNot Nothing) Then
            mElection.Clear()
            mOnlyExecuteDay = Nothing
            mOnlyListKindCode = String.Empty
            Throw datError
        End If
    End Sub

    ''' <summary>指定された ID が格納されている位置を戻します</summary>
    ''' <param name="intID">検索を行う選挙の ID を指定します。</param>
    ''' <returns>選挙コードが格納されている位置を戻します。格納されていない場合には Integer.MinValue が格納されます。</returns>
    Private Function getElectionIndex(ByRef intID As Integer) As Integer
        ' A linear scan that returns the first match, so if IDs repeat, later duplicates can't be
        ' reached through the ID lookups.
        With mElection
            Dim i As Integer
            For i = 0 To (.Count - 1)
                If (.Item(i).ID = intID) Then Return i
            Next i
        End With
        ' Integer.MinValue is the not-found sentinel that every ID getter above tests for.
        Return Integer.MinValue
    End Function

    ''' <summary>渡されたオブジェクトを日付に変換します</summary>
    ''' <param name="objValue">オブジェクトを指定します。</param>
    ''' <returns>渡されたオブジェクトが System.Date で変換可能な場合は、その Date を戻します。変換不能な場合は Nothing が戻ります。</returns>
    Private Function getDate(ByRef objValue As Object) As Date
        ' DBNull and failed conversions both give Date.MinValue, the same value the rest of the
        ' class treats as "no date".
        If (IsDBNull(objValue)) Then Return Date.MinValue
        Try
            Return CType(objValue, Date)
        Catch ex As Exception
            Return Date.MinValue
        End Try
    End Function

    ''' <summary>渡されたオブジェクトを整数に変換します</summary>
    ''' <param name="objValue">オブジェクトを指定します。</param>
    ''' <returns>渡されたオブジェクトが解釈可能な場合は、その整数を戻します。解釈不能な場合は Integer.MinValue が戻ります。</returns>
    Private Function getInteger(ByRef objValue As Object) As Integer
        If (IsDBNull(objValue)) Then Return Integer.MinValue
        Dim intReturn As Integer = Integer.MinValue
        ' Uses the application's number parser when one is set up, and plain Integer.TryParse
        ' otherwise.
        If (AppGlobal.Format Is Nothing) Then
            ' TryParse may write to intReturn even when it fails, so the sentinel is set again
            ' explicitly.
            If (Integer.TryParse(objValue.ToString, intReturn) = False) Then
                intReturn = Integer.MinValue
            End If
        Else
            If (AppGlobal.Format.TryParseInteger(objValue.ToString, intReturn) = False) Then
                intReturn = Integer.MinValue
            End If
        End If
        Return intReturn
    End Function

    ''' <summary>渡されたオブジェクトを文字列に変換します</summary>
    ''' <param name="objValue">オブジェクトを指定します。</param>
    ''' <returns>渡されたオブジェクトが変換可能な場合は、その文字列を戻します。変換不能な場合は String.Empty が戻ります。</returns>
    Private Function getString(ByRef objValue As Object) As String
        If (IsDBNull(objValue)) Then Return String.Empty
        Try
            ' A real String is returned as stored, without trimming; any other type goes through
            ' ToString and Trim, so the number 3 becomes "3".
            Return DirectCast(objValue, String)
        Catch ex As Exception
            Return objValue.ToString.Trim
        End Try
    End Function

End Class
