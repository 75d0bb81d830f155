''' <summary>選挙情報格納クラス</summary>
Public Class ElectionData
    Implements IComparable
    ''' <summary>選挙ID</summary>
    Public ID As Integer = Integer.MinValue
    ''' <summary>選挙種類コード</summary>
    Public KindCode As ElectionKind = ElectionKind.NONE
    ''' <summary>選挙事務種類コード</summary>
    Public WorkKindCode As ElectionWorkKind = ElectionWorkKind.NONE
    ''' <summary>選挙等（リスト）種類コード</summary>
    Public ListCode As ElectionListKind = ElectionListKind.NONE
    ''' <summary>選挙事務種類名</summary>
    Public WorkKindName As String = String.Empty
    ''' <summary>選挙等（リスト）種類名</summary>
    Public ListName As String = String.Empty
    ''' <summary>執行日付</summary>
    Public ExecuteDay As Date = Date.MinValue
    ''' <summary>正式名称</summary>
    Public OfficialName As String = String.Empty
    ''' <summary>名称</summary>
    Public Name As String = String.Empty
    ''' <summary>短縮名称</summary>
    Public ShortName As String = String.Empty
    ''' <summary>告示日</summary>
    Public PublicDay As Date = Date.MinValue
    ''' <summary>在外投票開始日</summary>
    Public OverseasDeliverStart As Date = Date.MinValue
    ''' <summary>投票用紙交付開始日</summary>
    Public DeliverStart As Date = Date.MinValue
    ''' <summary>投票用紙交付終了日</summary>
    Public DeliverEnd As Date = Date.MinValue
    ''' <summary>不在者投票開始日</summary>
    Public AcceptStart As Date = Date.MinValue
    ''' <summary>投票日</summary>
    Public VoteStart As Date = Date.MinValue
    ''' <summary>有権者基準日</summary>
    Public EntryDatum As Date = Date.MinValue
    ''' <summary>有権者年齢基準</summary>
    Public VotingAge As Integer = Integer.MinValue
    ''' <summary>デフォルトの正式名称</summary>
    Public DefaultOfficialName As String = String.Empty
    ''' <summary>デフォルトの名称</summary>
    Public DefaultName As String = String.Empty
    ''' <summary>デフォルトの短縮名称</summary>
    Public DefaultShortName As String = String.Empty

    ''' <summary>選挙種類コードの文字列を返す</summary>
    ''' <param name="intKindCode">選挙種類コード</param>
    ''' <returns>選挙種類コードの文字列</returns>
    Public Shared Function KindCodeToString(ByRef intKindCode As ElectionKind) As String
        ' Converts the enum to its Integer value first so that the sign can be tested and the
        ' number formatted. A negative code gives an empty string. Any other code is padded on the
        ' left with zeros to at least two characters: 3 gives "03" and 12 gives "12". PadLeft
        ' never truncates, so a three-digit code such as 123 stays "123". The argument is passed
        ' ByRef but is only read here.
        Dim intCode As Integer = intKindCode
        If intCode < 0 Then
            Return String.Empty
        Else
            Return intCode.ToString.PadLeft(2, "0")
        End If
    End Function

    ''' <summary>選挙種類コードの文字列を返す</summary>
    Public ReadOnly Property KindCodeString() As String
        Get
            ' Uses the shared formatter, so an instance always formats its code the same way as a
            ' direct call to KindCodeToString with the same value.
            Return ElectionData.KindCodeToString(Me.KindCode)
        End Get
    End Property

    ''' <summary>インスタンスを複製する</summary>
    ''' <returns>複製インスタンス</returns>
    Public Function Clone() As ElectionData
        ' Builds a new instance and copies every field declared in the class, one assignment per
        ' field. All fields are value types or immutable strings, so the copy can be changed
        ' without affecting the source. A field added to the class is not copied unless a matching
        ' line is added here.
        Dim datElection As New ElectionData
        datElection.ID = Me.ID
        datElection.KindCode = Me.KindCode
        datElection.WorkKindCode = Me.WorkKindCode
        datElection.ListCode = Me.ListCode
        datElection.WorkKindName = Me.WorkKindName
        datElection.ListName = Me.ListName
        datElection.ExecuteDay = Me.ExecuteDay
        datElection.OfficialName = Me.OfficialName
        datElection.Name = Me.Name
        datElection.ShortName = Me.ShortName
        datElection.PublicDay = Me.PublicDay
        datElection.OverseasDeliverStart = Me.OverseasDeliverStart
        datElection.DeliverStart = Me.DeliverStart
        datElection.DeliverEnd = Me.DeliverEnd
        datElection.AcceptStart = Me.AcceptStart
        datElection.VoteStart = Me.VoteStart
        datElection.EntryDatum = Me.EntryDatum
        datElection.VotingAge = Me.VotingAge
        datElection.DefaultOfficialName = Me.DefaultOfficialName
        datElection.DefaultName = Me.DefaultName
        datElection.DefaultShortName = Me.DefaultShortName
        '戻し
        Return datElection
    End Function

    ''' <summary>相手との比較値を返す</summary>
    ''' <param name="obj">比較インスタンス</param>
    ''' <returns>比較値を返す</returns>
    ''' <remarks>比較順は、執行日付、選挙ID</remarks>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        ' Any argument that is not an ElectionData, including Nothing, falls through to the final
        ' Return 0 and so compares as equal.
        If TypeOf obj Is ElectionData Then
            Dim result As Integer
            Dim datCompare As ElectionData = CType(obj, ElectionData)
            ' The primary key is the whole-day difference between the two execution dates,
            ' truncated toward zero by TimeSpan.Days. An ExecuteDay three days earlier than the
            ' other gives -3 and sorts first. Values less than 24 hours apart give 0 and fall
            ' through to the ID comparison.
            result = Me.ExecuteDay.Subtract(datCompare.ExecuteDay).Days
            If result = 0 Then
                ' On the same day the lower ID sorts first. The result is the sign of the ID
                ' comparison.
                result = Me.ID.CompareTo(datCompare.ID)
            End If
            ' The result can have any magnitude, such as -3 from the day difference, so callers
            ' should rely only on its sign.
            Return result
        End If
        ' Reached only for non-ElectionData arguments, which are neither before nor after this
        ' instance.
        Return 0
    End Function

    ''' <summary>相手との一致状況を返す</summary>
    ''' <param name="datElection">比較インスタンス</param>
    ''' <returns>一致状況</returns>
    Public Function Equals(ByRef datElection As ElectionData) As Boolean
        '前提
        Dim blnEquals As Boolean = (Not datElection Is Nothing)
        '選挙ID
        If blnEquals = True Then blnEquals = (datElection.ID = Me.ID)
        '選挙種類コード
        If blnEquals = True Then blnEquals = (datElection.KindCode = Me.KindCode)
        '執行日付
        If blnEquals = True Then blnEquals = (Date.Compare(datElection.ExecuteDay, Me.ExecuteDay) = 0)
        '正式名称
        If blnEquals = True Then blnEquals = datElection.OfficialName.Equals(Me.OfficialName)
        '名称
        If blnEquals = True Then blnEquals = datElection.Name.Equals(Me.Name)
        '短縮名称
        If blnEquals = True Then blnEquals = datElection.ShortName.Equals(Me.ShortName)
        '告示日
        If blnEquals = True Then blnEquals = (Date.Compare(datElection.PublicDay, Me.PublicDay) = 0)
        '在外投票開始日
        If blnEquals = True Then blnEquals = (Date.Compare(datElection.OverseasDeliverStart, Me.OverseasDeliverStart) = 0)
        '投票用紙交付開始日
        If blnEquals = True Then blnEquals = (Date.Compare(datElection.DeliverStart, Me.DeliverStart) = 0)
        '投票用紙交付終了日
        If blnEquals = True Then blnEquals = (Date.Compare(datElection.DeliverEnd, Me.DeliverEnd) = 0)
        '不在者投票開始日
        If blnEquals = True Then blnEquals = (Date.Compare(datElection.AcceptStart, Me.AcceptStart) = 0)
        '投票日
        If blnEquals = True Then blnEquals = (Date.Compare(datElection.VoteStart, Me.VoteStart) = 0)
        '有権者基準日
        If blnEquals = True Then blnEquals = (Date.Compare(datElection.EntryDatum, Me.EntryDatum) = 0)
        '有権者年齢基準
        If blnEquals = True Then blnEquals = (datElection.VotingAge = Me.VotingAge)
        '戻し
        Return blnEquals
    End Function
End Class
