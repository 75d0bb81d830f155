' Holds the master code tables, state labels and row colors shared by acceptance screens, and
' turns an elector's acceptance state into what a list row shows. GetElectionEnabled decides
' whether an elector can be accepted on a yyyyMMdd date and fills ByRef outputs (duplicate flag,
' PeriodKind, restrict flag). Callers then pass those outputs to GetCanAcceptElectionColor and
' GetCanAcceptElectionText to get the row's colors and label. DateToInteger makes the integer date
' these checks compare, and GetDefaultAcceptDay supplies the starting day from NowDateTime.
' DisposeMasterData releases every master table and the global elector data, but only once
' FormState has left UNINITIALIZE.
Partial Public Class FormBasisAcceptBase
    Inherits FormBasisContents

#Region " Field "
    ''' <summary>現在日時</summary>
    ''' <remarks></remarks>
    Public NowDateTime As Date

    ''' <summary>選挙人照会区(マスタ)</summary>
    ''' <remarks></remarks>
    Public MstConstituency As Constituency

    ''' <summary>性別(マスタ)</summary>
    ''' <remarks></remarks>
    Public Mst性別() As CodeItemInteger

    ''' <summary>投票区分(マスタ)</summary>
    ''' <remarks></remarks>
    Public Mst投票方法コード() As CodeItemString

    '20131009
    ''' <summary>投票事由コード(マスタ)</summary>
    ''' <remarks>[2013/09/05] 不足のため追加</remarks>
    Public Mst投票事由コード() As CodeItemString

    ''' <summary>請求区分(マスタ)</summary>
    ''' <remarks></remarks>
    Public Mst請求区分コード() As CodeItemString

    ''' <summary>投票区分(マスタ)</summary>
    ''' <remarks></remarks>
    Public Mst投票状態コード() As CodeItemString

    ''' <summary>返送事由(マスタ)</summary>
    ''' <remarks></remarks>
    Public Mst入場券返送理由コード() As CodeItemString

    ''' <summary>再発行事由(マスタ)</summary>
    ''' <remarks></remarks>
    Public Mst入場券再発行理由コード() As CodeItemString

    ''' <summary>不在受理結果(マスタ)</summary>
    ''' <remarks></remarks>
    Public Mst不在受理結果コード() As CodeItemString

    ''' <summary>代理事由(マスタ)</summary>
    ''' <remarks></remarks>
    Public Mst代理事由コード() As CodeItemString

    ''' <summary>続柄(マスタ)</summary>
    ''' <remarks></remarks>
    Public Mst続柄コード() As CodeItemString

    ''' <summary>町丁目(マスタ)</summary>
    ''' <remarks></remarks>
    Public Mst町丁目コード() As CodeItemString

    ''' <summary>返票事由(マスタ)</summary>
    ''' <remarks></remarks>
    Public Mst返票事由コード() As CodeItemString

    ''' <summary>拒否理由(マスタ)</summary>
    ''' <remarks></remarks>
    Public Mst拒否理由コード() As CodeItemString

    ''' <summary>投票区分(マスタ)</summary>
    ''' <remarks></remarks>
    Public Mst不在請求者区分コード() As CodeItemString

    '20100215
    ''' <summary>不在交付方法(マスタ)</summary>
    ''' <remarks></remarks>
    Public Mst不在交付方法コード() As CodeItemString

    '20100315
    ''' <summary>不在受理方法(マスタ)</summary>
    ''' <remarks></remarks>
    Public Mst不在受理方法コード() As CodeItemString

    '20100118
    ''' <summary>受付区分(マスタ)</summary>
    ''' <remarks></remarks>
    Public Mst受付区分コード() As CodeItemString

    ''' <summary>施設コード(マスタ)</summary>
    ''' <remarks></remarks>
    Public Mst施設コード() As CodeItemString

    '20111108
    ''' <summary>非実施選挙ID(マスタ)</summary>
    ''' <remarks></remarks>
    Public Mst非実施選挙ID() As Integer

    '20111118
    ''' <summary>非実施選挙開票区(マスタ)</summary>
    ''' <remarks></remarks>
    Public Mst非実施選挙開票区() As String

    '20131218
    ''' <summary>立会人氏名(マスタ)</summary>
    ''' <remarks></remarks>
    Public Mst立会人氏名() As String

    ''' <summary>立会人適用開始日(マスタ)</summary>
    ''' <remarks></remarks>
    Public Mst立会人対象執行日() As Date
    ''' <summary>
    ''' Date array paired with the witness name masters; DisposeMasterData drops it with the other
    ''' witness fields but clears no elements first.
    ''' </summary>
    Public Mst立会人対象投票日() As Date

    ''' <summary>
    ''' Tells whether witness master data is present; DisposeMasterData puts it back to False along
    ''' with the witness arrays.
    ''' </summary>
    Public Has立会人マスタ As Boolean

    '20131223
    ''' <summary>バーコード書込項目(マスタ)</summary>
    ''' <remarks></remarks>
    Public Mstラベル出力項目() As LabelItem
    ''' <summary>
    ''' Second label item array; on disposal its elements are reset to LabelItem.バーコード rather than
    ''' Nothing, and then the array itself is dropped.
    ''' </summary>
    Public Mstラベル出力項目追記() As LabelItem

    '20131223
    ''' <summary>立会人氏名(素)</summary>
    ''' <remarks></remarks>
    Public Def立会人氏名() As String

    '20131116
    ''' <summary>有効選挙人状態(値)：期日前投票済</summary>
    ''' <remarks></remarks>
    Protected Const ENABLED_TEXT_期日前投票済 As String = "期日前"

    ''' <summary>有効選挙人状態(値)：当日投票済</summary>
    ''' <remarks></remarks>
    Protected Const ENABLED_TEXT_当日投票済 As String = "投票済"

    ''' <summary>有効選挙人状態(値)：不在交付済</summary>
    ''' <remarks></remarks>
    Protected Const ENABLED_TEXT_不在交付済 As String = "交付"

    ''' <summary>有効選挙人状態(値)：不在受理済</summary>
    ''' <remarks></remarks>
    Protected Const ENABLED_TEXT_不在受理済 As String = "受理"

    '20100923
    '''<summary>有効選挙人状態(値)：不在交付無効</summary>
    ''' <remarks></remarks>
    Protected Const ENABLED_TEXT_不在交付無効 As String = "交付無効"

    '20100923
    '''<summary>有効選挙人状態(値)：不在受理無効</summary>
    ''' <remarks></remarks>
    Protected Const ENABLED_TEXT_不在受理無効 As String = "受理無効"

    '20131116
    ''' <summary>有効選挙人状態(値)：拒否済</summary>
    ''' <remarks></remarks>
    Protected Const ENABLED_TEXT_拒否済 As String = "拒否"

    ''' <summary>有効選挙人状態(値)：保留中</summary>
    ''' <remarks></remarks>
    Protected Const ENABLED_TEXT_保留中 As String = "保留"

    ''' <summary>有効選挙人状態(値)：受付日外</summary>
    ''' <remarks></remarks>
    Protected Const ENABLED_TEXT_受付日外 As String = "受付日外"

#Region "選挙人一覧状態定数(色)"
    '--------------------------------------------------------------------------------
    '   選挙人一覧状態定数(色)

    ''' <summary>選挙人一覧状態色(受付可)</summary>
    ''' <remarks></remarks>
    Protected VOTE_ENABLED_COLOR_BACK As Color

    ''' <summary>選挙人一覧状態色(受付可)</summary>
    ''' <remarks></remarks>
    Protected VOTE_ENABLED_COLOR_FORE As Color

    ''' <summary>選挙人一覧状態色(当日投票済・期日前投票済)</summary>
    ''' <remarks></remarks>
    Protected VOTE_VOTED_COLOR_BACK As Color

    ''' <summary>選挙人一覧状態色(当日投票済・期日前投票済)</summary>
    ''' <remarks></remarks>
    Protected VOTE_VOTED_COLOR_FORE As Color

    '20100923
    '''<summary>選挙人一覧状態色(不在交付済・不在受理済)</summary>
    ''' <remarks></remarks>
    Protected VOTE_DELIVERED_COLOR_BACK As Color

    '20100923
    '''<summary>選挙人一覧状態色(不在交付済・不在受理済)</summary>
    ''' <remarks></remarks>
    Protected VOTE_DELIVERED_COLOR_FORE As Color

    ''' <summary>選挙人一覧状態色(受付不可)</summary>
    ''' <remarks></remarks>
    Protected VOTE_DISENABLED_COLOR_BACK As Color

    ''' <summary>選挙人一覧状態色(受付不可)</summary>
    ''' <remarks></remarks>
    Protected VOTE_DISENABLED_COLOR_FORE As Color

    '20100823
    ''' <summary>選挙人一覧状態色(受付不可(開票区外))</summary>
    ''' <remarks></remarks>
    Protected VOTE_DISENABLED_RESTRICT_COLOR_BACK As Color

    '20100823
    ''' <summary>選挙人一覧状態色(受付不可(開票区外))</summary>
    ''' <remarks></remarks>
    Protected VOTE_DISENABLED_RESTRICT_COLOR_FORE As Color

#End Region

    '20100323
    ''' <summary>「返票済」(選挙人状態)</summary>
    ''' <remarks></remarks>
    Protected USE_ENABLED_TEXT_返票済 As String

    ''' <summary>画面状態(受付)</summary>
    ''' <remarks></remarks>
    Protected FormState As FormAcceptStateKind = FormAcceptStateKind.UNINITIALIZE

#End Region 'Field

#Region " メソッド "

    ''' <summary>
    ''' <para>処理名称 : DateToInteger関数</para>
    ''' <para>機能概要 : 日付型を数値(yyyyMMdd)にします。</para>
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function DateToInteger(ByRef datDate As Date) As Integer
        ' Date.MinValue maps to Integer.MinValue, so an unset date compares below any real
        ' yyyyMMdd value.
        If datDate = Date.MinValue Then
            Return Integer.MinValue
        End If
        ' Date.MaxValue maps to Integer.MaxValue, so an open-ended date compares above any real
        ' yyyyMMdd value.
        If datDate = Date.MaxValue Then
            Return Integer.MaxValue
        End If

        ' The date is formatted with the yyyyMMdd pattern, so larger integers mean later days and
        ' plain integer comparison (as in GetIsCanFutureMove) follows date order; the ByRef
        ' argument is only read, never changed.
        Dim i As Integer = Integer.MinValue
        ' If the formatted text does not parse, the result is Integer.MinValue, the same value as
        ' an unset date, so callers cannot tell the two apart.
        If Not AppGlobal.Format.TryParseInteger(AppGlobal.Format.ToGG(datDate, "yyyyMMdd"), i) Then
            Return Integer.MinValue
        End If
        Return i
    End Function

    ''' <summary>
    ''' <para>処理名称 : DisposeMasterData関数</para>
    ''' <para>機能概要 : 
    '''  選挙人以外の配列をすべてNothing(null)に置き換えます。
    ''' </para>
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub DisposeMasterData()
        ' Before the form is initialized nothing is released, not even the barcode master or
        ' AppGlobal.Elector, so calling this early is a no-op.
        If Me.FormState = FormAcceptStateKind.UNINITIALIZE Then Return

        Dim i As Integer

        ' Each array gets the same two-step treatment: its elements are set to Nothing here, and
        ' the field itself is set to Nothing further down; a Nothing array is skipped, so any
        ' subset may be loaded.
        If Not Me.Mst性別 Is Nothing Then
            For i = 0 To Me.Mst性別.Length - 1
                Me.Mst性別(i) = Nothing
            Next
        End If
        If Not Me.Mst投票方法コード Is Nothing Then
            For i = 0 To Me.Mst投票方法コード.Length - 1
                Me.Mst投票方法コード(i) = Nothing
            Next
        End If

        If Not Me.Mst投票事由コード Is Nothing Then
            For i = 0 To Me.Mst投票事由コード.Length - 1
                Me.Mst投票事由コード(i) = Nothing
            Next
        End If

        If Not Me.Mst請求区分コード Is Nothing Then
            For i = 0 To Me.Mst請求区分コード.Length - 1
                Me.Mst請求区分コード(i) = Nothing
            Next
        End If

        If Not Me.Mst投票状態コード Is Nothing Then
            For i = 0 To Me.Mst投票状態コード.Length - 1
                Me.Mst投票状態コード(i) = Nothing
            Next
        End If

        If Not Me.Mst入場券返送理由コード Is Nothing Then
            For i = 0 To Me.Mst入場券返送理由コード.Length - 1
                Me.Mst入場券返送理由コード(i) = Nothing
            Next
        End If

        If Not Me.Mst入場券再発行理由コード Is Nothing Then
            For i = 0 To Me.Mst入場券再発行理由コード.Length - 1
                Me.Mst入場券再発行理由コード(i) = Nothing
            Next
        End If

        If Not Me.Mst不在受理結果コード Is Nothing Then
            For i = 0 To Me.Mst不在受理結果コード.Length - 1
                Me.Mst不在受理結果コード(i) = Nothing
            Next
        End If

        If Not Me.Mst代理事由コード Is Nothing Then
            For i = 0 To Me.Mst代理事由コード.Length - 1
                Me.Mst代理事由コード(i) = Nothing
            Next
        End If

        If Not Me.Mst続柄コード Is Nothing Then
            For i = 0 To Me.Mst続柄コード.Length - 1
                Me.Mst続柄コード(i) = Nothing
            Next
        End If

        If Not Me.Mst町丁目コード Is Nothing Then
            For i = 0 To Me.Mst町丁目コード.Length - 1
                Me.Mst町丁目コード(i) = Nothing
            Next
        End If

        If Not Me.Mst返票事由コード Is Nothing Then
            For i = 0 To Me.Mst返票事由コード.Length - 1
                Me.Mst返票事由コード(i) = Nothing
            Next
        End If

        If Not Me.Mst拒否理由コード Is Nothing Then
            For i = 0 To Me.Mst拒否理由コード.Length - 1
                Me.Mst拒否理由コード(i) = Nothing
            Next
        End If

        If Not Me.Mst不在請求者区分コード Is Nothing Then
            For i = 0 To Me.Mst不在請求者区分コード.Length - 1
                Me.Mst不在請求者区分コード(i) = Nothing
            Next
        End If

        '20100215
        If Not Me.Mst不在交付方法コード Is Nothing Then
            For i = 0 To Me.Mst不在交付方法コード.Length - 1
                Me.Mst不在交付方法コード(i) = Nothing
            Next
        End If

        '20100315
        If Not Me.Mst不在受理方法コード Is Nothing Then
            For i = 0 To Me.Mst不在受理方法コード.Length - 1
                Me.Mst不在受理方法コード(i) = Nothing
            Next
        End If


        '20100118
        If Not Me.Mst受付区分コード Is Nothing Then
            For i = 0 To Me.Mst受付区分コード.Length - 1
                Me.Mst受付区分コード(i) = Nothing
            Next
        End If

        If Not Me.Mst施設コード Is Nothing Then
            For i = 0 To Me.Mst施設コード.Length - 1
                Me.Mst施設コード(i) = Nothing
            Next
        End If

        '20111108
        If Not Me.Mst非実施選挙開票区 Is Nothing Then
            For i = 0 To Me.Mst非実施選挙開票区.Length - 1
                Me.Mst非実施選挙開票区(i) = Nothing
            Next
        End If

        '20131218
        If Not Me.Mst立会人氏名 Is Nothing Then
            For i = 0 To Me.Mst立会人氏名.Length - 1
                Me.Mst立会人氏名(i) = Nothing
            Next
        End If

        ' Label item elements are reset to LabelItem.バーコード instead of Nothing, and the array
        ' reference is dropped afterwards.
        If Not Me.Mstラベル出力項目 Is Nothing Then
            For i = 0 To Me.Mstラベル出力項目.Length - 1
                Me.Mstラベル出力項目(i) = LabelItem.バーコード
            Next
        End If

        If Not Me.Mstラベル出力項目追記 Is Nothing Then
            For i = 0 To Me.Mstラベル出力項目追記.Length - 1
                Me.Mstラベル出力項目追記(i) = LabelItem.バーコード
            Next
        End If

        ' The field references are cleared only after the element loops above, so those loops
        ' still find the arrays they empty.
        Me.MstConstituency = Nothing

        Me.Mst性別 = Nothing
        Me.Mst投票方法コード = Nothing
        Me.Mst投票事由コード = Nothing
        Me.Mst請求区分コード = Nothing
        Me.Mst投票状態コード = Nothing
        Me.Mst入場券返送理由コード = Nothing
        Me.Mst入場券再発行理由コード = Nothing
        Me.Mst不在受理結果コード = Nothing
        Me.Mst代理事由コード = Nothing
        Me.Mst続柄コード = Nothing
        Me.Mst町丁目コード = Nothing
        Me.Mst返票事由コード = Nothing
        Me.Mst拒否理由コード = Nothing
        Me.Mst不在請求者区分コード = Nothing

        Me.Mst不在交付方法コード = Nothing
        Me.Mst不在受理方法コード = Nothing

        Me.Mst受付区分コード = Nothing

        Me.Mst施設コード = Nothing

        ' The ID array and the two date arrays get no element loop; only their references are
        ' dropped here.
        Me.Mst非実施選挙ID = Nothing
        Me.Mst非実施選挙開票区 = Nothing

        Me.Mst立会人氏名 = Nothing
        Me.Mst立会人対象執行日 = Nothing
        Me.Mst立会人対象投票日 = Nothing

        ' Resetting this flag together with the witness arrays keeps it from claiming witness data
        ' that has just been released.
        Me.Has立会人マスタ = False

        Me.Mstラベル出力項目 = Nothing
        Me.Mstラベル出力項目追記 = Nothing

        Me.Def立会人氏名 = Nothing

        'バーコードマスタデータ
        Me.DisposeMasterDataBarcode()

        ' The shared elector data held in AppGlobal is disposed as the last step, after the
        ' form-level masters and the barcode master.
        AppGlobal.Elector.Dispose()
    End Sub

    ''' <summary>
    ''' <para>処理名称 : GetCanAcceptElectionColor関数</para>
    ''' <para>機能概要 : 
    '''  選挙人は受付可能かをプロパティから確認し、背景色と文字色を返します。
    ''' </para>
    ''' </summary>
    ''' <param name="isEnabled">受付状態(Boolean)参照ByRef</param>
    ''' <param name="intDisenabledKind">受付状態(Integer)参照ByRef</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function GetCanAcceptElectionColor(ByRef isEnabled As Boolean, ByRef intDisenabledKind As PeriodKind, ByRef isRestrictAccept As Boolean) As Color()
        ' The defaults are the acceptable-row colors, and they are returned unchanged whenever
        ' isEnabled is True, whatever kind is passed.
        Dim backColor As Color = VOTE_ENABLED_COLOR_BACK
        Dim foreColor As Color = VOTE_ENABLED_COLOR_FORE

        If Not isEnabled Then
            ' 営業時間外でなく、受付できない場合
            Select Case intDisenabledKind

                ' Already-voted kinds, including absentee accepted, share the voted colors, while
                ' absentee delivered gets its own delivered colors.
                Case PeriodKind.期日前投票済, PeriodKind.当日投票済, PeriodKind.不在受理済
                    backColor = VOTE_VOTED_COLOR_BACK
                    foreColor = VOTE_VOTED_COLOR_FORE

                Case PeriodKind.不在交付済
                    backColor = VOTE_DELIVERED_COLOR_BACK
                    foreColor = VOTE_DELIVERED_COLOR_FORE

                ' Out-of-area kinds always get the restrict colors, whatever the isRestrictAccept
                ' flag says.
                Case PeriodKind.受付可能開票区外, PeriodKind.受付可能端末行政区外, PeriodKind.受付可能端末開票区外
                    backColor = VOTE_DISENABLED_RESTRICT_COLOR_BACK
                    foreColor = VOTE_DISENABLED_RESTRICT_COLOR_FORE

                Case PeriodKind.投票者登録日外
                    backColor = VOTE_DISENABLED_COLOR_BACK
                    foreColor = VOTE_DISENABLED_COLOR_FORE

                Case PeriodKind.その他
                    backColor = VOTE_DISENABLED_COLOR_BACK
                    foreColor = VOTE_DISENABLED_COLOR_FORE

                ' GetElectionEnabled can return False only because HasRestrictAccept is true,
                ' leaving the kind as the earlier checks set it; this branch gives such rows the
                ' restrict colors and every other unlisted kind the plain disabled colors.
                Case Else
                    If isRestrictAccept Then
                        backColor = VOTE_DISENABLED_RESTRICT_COLOR_BACK
                        foreColor = VOTE_DISENABLED_RESTRICT_COLOR_FORE
                    Else
                        backColor = VOTE_DISENABLED_COLOR_BACK
                        foreColor = VOTE_DISENABLED_COLOR_FORE
                    End If
            End Select
        End If

        ' Index 0 is the background color and index 1 the foreground color; callers must read the
        ' two-element array in that order.
        Dim retColor(1) As Color
        retColor(0) = backColor
        retColor(1) = foreColor

        Return retColor
    End Function

    ''' <summary>
    ''' <para>処理名称 : GetCanAcceptElectionText関数</para>
    ''' <para>機能概要 : 
    '''  選挙人は受付可能かをプロパティから確認し、表記文字列を返します。
    ''' </para>
    ''' </summary>
    ''' <param name="isEnabled">受付状態(Boolean)参照ByRef</param>
    ''' <param name="intDisenabledKind">受付状態(Integer)参照ByRef</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function GetCanAcceptElectionText(ByRef isEnabled As Boolean, ByRef intDisenabledKind As PeriodKind, ByRef isRestrictAccept As Boolean,
                                                ByRef intVoteState As VoteStateKind, ByRef isVoterEnabled As Boolean, ByRef isElectionEnabled As Boolean) As String
        Dim strText As String = String.Empty

        ' A recorded vote state wins over isEnabled and the kind; for example VoteStateKind.当日
        ' yields "投票済" even when isEnabled is True.
        Select Case intVoteState
            Case VoteStateKind.期日前
                strText = ENABLED_TEXT_期日前投票済

            Case VoteStateKind.当日
                strText = ENABLED_TEXT_当日投票済

            Case VoteStateKind.交付
                strText = ENABLED_TEXT_不在交付済

            Case VoteStateKind.受理
                strText = ENABLED_TEXT_不在受理済

            Case VoteStateKind.交付無効
                strText = ENABLED_TEXT_不在交付無効

            Case VoteStateKind.受理無効
                strText = ENABLED_TEXT_不在受理無効

            Case VoteStateKind.返票
                ' The returned-ballot text comes from an instance field, not a constant, so it is
                ' whatever value the field holds when this is called.
                strText = Me.USE_ENABLED_TEXT_返票済

            Case VoteStateKind.拒否
                strText = ENABLED_TEXT_拒否済

            Case VoteStateKind.保留
                strText = ENABLED_TEXT_保留中

            ' The period kind is consulted only when the vote state matches none of the cases
            ' above.
            Case Else
                If isEnabled Then
                    ' "可" is the only label for an acceptable elector whose vote state is not
                    ' recorded.
                    strText = "可"

                Else
                    Select Case intDisenabledKind
                        Case PeriodKind.期日前投票済
                            strText = ENABLED_TEXT_期日前投票済

                        Case PeriodKind.当日投票済
                            strText = ENABLED_TEXT_当日投票済

                        Case PeriodKind.不在交付済
                            strText = ENABLED_TEXT_不在交付済

                        Case PeriodKind.不在受理済
                            strText = ENABLED_TEXT_不在受理済

                        Case PeriodKind.交付無効
                            strText = ENABLED_TEXT_不在交付無効

                        Case PeriodKind.受理無効
                            strText = ENABLED_TEXT_不在受理無効

                        Case PeriodKind.返票済
                            strText = Me.USE_ENABLED_TEXT_返票済

                        Case PeriodKind.拒否済
                            strText = ENABLED_TEXT_拒否済

                        Case PeriodKind.保留中
                            strText = ENABLED_TEXT_保留中

                        ' Moved-out kinds (prefecture outside, inside, abroad) all show "不可".
                        Case PeriodKind.県外転出, PeriodKind.県内転出, PeriodKind.国外転出
                            '20160423 表示名称変更
                            strText = "不可"

                        ' Out-of-area kinds get an empty label, so such a row is marked only by
                        ' the restrict colors from GetCanAcceptElectionColor.
                        Case PeriodKind.受付可能開票区外, PeriodKind.受付可能端末行政区外, PeriodKind.受付可能端末開票区外
                            strText = ""

                        Case PeriodKind.投票者登録日外
                            strText = "不可"

                        Case PeriodKind.職権消除
                            strText = "不可"

                        Case PeriodKind.その他
                            strText = "不可"

                        ' For unlisted kinds a restricted elector gets an empty label; otherwise
                        ' "受付日外" appears only when both the voter and election flags are True, and
                        ' "不可" when either one is False.
                        Case Else
                            If isRestrictAccept Then
                                strText = ""
                            Else
                                If isVoterEnabled And isElectionEnabled Then
                                    strText = ENABLED_TEXT_受付日外
                                Else
                                    strText = "不可"
                                End If
                            End If
                    End Select
                End If
        End Select

        Return strText
    End Function


    ''' <summary>
    ''' <para>処理名称 : GetStringComboboxDataSource関数</para>
    ''' <para>機能概要 : 
    '''  コンボボックス標準データソースから除外コードをもつコードを抽出します。
    ''' </para>
    ''' </summary>
    ''' <param name="itemMaster">コンボボックス標準データソース</param>
    ''' <param name="strDeleteCodes">除外対象コード配列</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function GetStringComboboxDataSource(ByRef itemMaster() As CodeItemString, ByRef strDeleteCodes() As String) As CodeItemString()
        ' マスタ無し
        If itemMaster Is Nothing Then Return itemMaster

        ' 除外対象なし
        If strDeleteCodes Is Nothing Then Return itemMaster
        ' When nothing is excluded, the caller gets the same master array instance back, not a
        ' copy; only the filtered path returns cloned items.
        If strDeleteCodes.Length < 1 Then Return itemMaster

        Dim aryList As ArrayList = New ArrayList
        Dim i As Integer
        Dim isNeedless As Boolean
        Dim x As Integer
        ' Each master item is compared against every exclusion code, so the work grows as master
        ' length times exclusion count.
        For i = 0 To itemMaster.Length - 1
            isNeedless = False

            For x = 0 To strDeleteCodes.Length - 1
                ' A code is dropped only on an exact Equals match; for example master codes A, B,
                ' C with exclusions {B} give A and C.
                If itemMaster(i).Code.Equals(strDeleteCodes(x)) = True Then
                    isNeedless = True
                    Exit For
                End If
            Next

            If isNeedless = False Then
                aryList.Add(itemMaster(i))
            End If
        Next

        ' ここまで
        Dim retMaster() As CodeItemString = Nothing
        ' If every code is excluded, the result is an empty array rather than Nothing, so callers
        ' can bind it without a null check.
        If aryList.Count < 1 Then
            retMaster = New CodeItemString() {}
        Else
            ReDim retMaster(aryList.Count - 1)
            For i = 0 To aryList.Count - 1
                ' Kept items are cloned, so changing the returned entries leaves the master array
                ' untouched.
                retMaster(i) = CType(aryList(i), CodeItemString).Clone()
            Next
        End If

        ' 終了
        aryList.Clear()
        aryList = Nothing

        Return retMaster
    End Function

    ''' <summary>
    ''' <para>処理名称 : GetDefaultAcceptDay関数</para>
    ''' <para>機能概要 : 
    '''  現在の処理日付を取得します。
    ''' </para>
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function GetDefaultAcceptDay() As Date
        ' The time of day is stripped from NowDateTime, which must already be set or the date part
        ' of Date's default value is returned.
        Dim retDate As Date = Me.NowDateTime.Date

        '20180410
        If AppGlobal.System.AcceptExecuteUseDefault Then
            If AppGlobal.Election.OnlyExecuteDay <> Date.MinValue Then
                retDate = AppGlobal.Election.OnlyExecuteDay
            End If
        End If

        Return retDate
    End Function

    ''' <summary>
    ''' <para>処理名称 : GetElectionEnabled関数</para>
    ''' <para>機能概要 : 
    '''  選挙人が受付対象か調べます。
    ''' </para>
    ''' </summary>
    ''' <param name="intDate">作業日時(yyyyMMdd)</param>
    ''' <param name="isUseDate">作業日時を含めるかどうか</param>
    ''' <param name="staVoter">選挙人状態</param>
    ''' <param name="staElection">選挙状態</param>
    ''' <param name="retIsDouble">重複選挙状態戻り(Boolean)参照ByRef</param>
    ''' <param name="retDisenabledKind">受付状態(Integer)参照ByRef</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function GetElectionEnabled(ByRef intDate As Integer, ByRef isUseDate As Boolean, _
                                          ByRef staVoter As InfoVoterState, ByRef staElection As InfoElectionState, _
                                          ByRef retIsDouble As Boolean, ByRef retDisenabledKind As PeriodKind, _
                            ByRef retRestrictAccept As Boolean) As Boolean
        ' All ByRef outputs are reset first, so a caller reusing variables never sees values from
        ' a previous elector.
        retIsDouble = False
        retDisenabledKind = PeriodKind.NONE
        retRestrictAccept = False

        Dim isEnabled As Boolean
        With staVoter
            ' The voter check runs first, using the election's work kind code, the date and this
            ' form's Index, and it may set the duplicate flag and the kind.
            isEnabled = .IsDateEnabled(staElection.Election.WorkKindCode, _
                                       intDate, retIsDouble, retDisenabledKind, Me.Index)
        End With

        '20130423 この分岐が抜けてたので追加するも法律単位でメニュー分かれたらいらないかも
        If Not isEnabled Then
            ' A voter refused by the date check can still be let through by the special-case rule,
            ' which is decided from the kind just returned.
            isEnabled = Me.IsVoterEnabledSpecialCase(retDisenabledKind)
        End If

        If isEnabled Then
            ' The election's own date check runs only for an accepted voter and may overwrite the
            ' kind the voter check set.
            isEnabled = staElection.IsDateEnabled(intDate, retDisenabledKind, Me.Index)
        End If

        '20110516 非表示選挙
        If Not isUseDate Then
            isEnabled = False
            retDisenabledKind = PeriodKind.その他
        End If

        '20111108
        If isEnabled Then
            retRestrictAccept = staVoter.HasRestrictAccept
            isEnabled = Not retRestrictAccept
        End If

        ' The final result is also stored on the election state, so this call changes staElection
        ' as a side effect.
        staElection.ShowEnabledState = isEnabled

        Return isEnabled
    End Function

    '20100915
    ''' <summary>
    ''' <para>処理名称 : GetIsCanFutureMove関数</para>
    ''' <para>機能概要 : 
    '''  将来日に移動可能かを返します。
    ''' </para>
    ''' </summary>
    ''' <param name="intMoveDate">作業日時(yyyyMMdd)</param>
    ''' <param name="intExecuteDay">予備処理日時(yyyyMMdd)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function GetIsCanFutureMove(ByRef intMoveDate As Integer, ByRef intExecuteDay As Integer) As Boolean
        ' Moving is refused only when all three hold: the move date is earlier than the execute
        ' day (for example one less in yyyyMMdd form), this form's Index counts as 不在, and the
        ' AbsenceLapseImmediately setting is on.
        If intMoveDate < intExecuteDay AndAlso FormIndexOperate.Is不在(Me.Index) AndAlso AppGlobal.System.AbsenceLapseImmediately Then
            Return False
        End If
        Return True
    End Function

#End Region 'メソッド

End Class
