''' <summary>
''' 画面別実行処理
''' </summary>
''' <remarks></remarks>
Public Class FormIndexOperate

    ''' <summary>
    ''' Top-level form kind, recovered from a form index by integer division by 100. Indexes are
    ''' three-digit numbers such as 102, which is kind 1 (期日前) with screen digit 2. Values run from
    ''' 1 to 8 in declaration order.
    ''' </summary>
    Private Enum FormKind
        期日前 = 1
        当日
        返戻
        不在
        帳票
        管理
        設定
        署名
    End Enum

    ''' <summary>
    ''' Sub-kinds are recovered by integer division by 10, which keeps the hundreds and tens digits.
    ''' Values 40 to 44 belong to kind 4 (不在) and 60 to 63 to kind 6 (管理). For example, index 423
    ''' gives 423 \ 100 = 4 and 423 \ 10 = 42, which is 不在受理.
    ''' </summary>
    Private Enum FormKindSub
        不在直接 = 40
        不在交付
        不在受理
        不在返票
        不在振込

        管理修正 = 60
        管理登録
        管理上流
        管理サーバー
    End Enum

    ''' <summary>
    ''' 受付処理中なのかを返す
    ''' </summary>
    ''' <param name="intIndex">フォームインデックス</param>
    ''' <returns>True:受付中 False:受付中以外</returns>
    ''' <remarks></remarks>
    Public Shared Function IsAccept(ByVal intIndex As Integer) As Boolean
        ' Kinds 1 to 5 count as acceptance work. Kinds 6, 7 and 8 fall through to False, as does
        ' any index below 100, since it divides to 0.
        Select Case (intIndex \ 100)                '最上位は形式値
            Case FormKind.期日前, _
                 FormKind.当日, _
                 FormKind.返戻, _
                 FormKind.不在, _
                 FormKind.帳票

                Return True
        End Select

        Return False

    End Function

    ''' <summary>
    ''' 保守管理の選択なのかを返す
    ''' </summary>
    ''' <param name="intIndex">フォームインデックス</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsMaintenance(ByVal intIndex As Integer) As Boolean
        Select Case (intIndex \ 100)                '最上位は形式値
            ' Kinds 6 and 7 return True, so 7xx indexes are treated as maintenance while IsAccept
            ' rejects them.
            Case FormKind.管理, _
                 FormKind.設定              '転入などで管理の範囲

                Return True
        End Select

        Return False

    End Function

    ''' <summary>
    ''' 帳票なのか
    ''' </summary>
    ''' <param name="intIndex">フォームインデックス</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsPrint(ByVal intIndex As Integer) As Boolean
        Select Case (intIndex \ 100)                '最上位は形式値
            ' Only 5xx indexes match here, and every one of them also passes IsAccept.
            Case FormKind.帳票

                Return True
        End Select

        Return False

    End Function

    ''' <summary>
    ''' 期日前投票のフォームインデックスなのか
    ''' </summary>
    ''' <param name="intIndex">フォームインデックス</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Is期日前(ByVal intIndex As Integer) As Boolean
        ' For example, 104 \ 100 = 1 returns True, while 99 divides to 0 and returns False.
        Return (intIndex \ 100 = FormKind.期日前)
    End Function

    ''' <summary>
    ''' 当日投票のフォームインデックスなのか
    ''' </summary>
    ''' <param name="intIndex">フォームインデックス</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Is当日(ByVal intIndex As Integer) As Boolean
        Return (intIndex \ 100 = FormKind.当日)
    End Function

    ''' <summary>
    ''' 返戻のフォームインデックスなのか
    ''' </summary>
    ''' <param name="intIndex">フォームインデックス</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Is返戻(ByVal intIndex As Integer) As Boolean
        Return (intIndex \ 100 = FormKind.返戻)
    End Function

    ''' <summary>
    ''' 不在のフォームインデックスなのか
    ''' </summary>
    ''' <param name="intIndex">フォームインデックス</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Is不在(ByVal intIndex As Integer) As Boolean
        Return (intIndex \ 100 = FormKind.不在)
    End Function

    Public Shared Function Is不在交付(ByVal intIndex As Integer) As Boolean
        ' Compares only the first two digits, so every index from 410 to 419 matches 不在交付.
        Return (intIndex \ 10 = FormKindSub.不在交付)
    End Function

    Public Shared Function Is不在受理(ByVal intIndex As Integer) As Boolean
        Return (intIndex \ 10 = FormKindSub.不在受理)
    End Function

    Public Shared Function Is不在受理船員(ByVal intIndex As Integer) As Boolean
        ' Matches exactly 422 and 423 (42 * 10 + 2 and + 3). The indexes 420, 421 and 424 do not
        ' match.
        Return (intIndex = FormKindSub.不在受理 * 10 + 2 OrElse intIndex = FormKindSub.不在受理 * 10 + 3)
    End Function

    Public Shared Function Is不在受理交付不要(ByVal intIndex As Integer) As Boolean
        ' Adds 424 to the two indexes of Is不在受理船員, so every index passing that check also passes
        ' this one.
        Return (intIndex = FormKindSub.不在受理 * 10 + 2 OrElse intIndex = FormKindSub.不在受理 * 10 + 3 OrElse intIndex = FormKindSub.不在受理 * 10 + 4)
    End Function

    Public Shared Function Is不在返票以外(ByVal intIndex As Integer) As Boolean
        ' Any 4xx index except exactly 430. Indexes 431 to 439 still return True, because only the
        ' bare sub-kind value times ten is excluded.
        Return (intIndex \ 100 = FormKind.不在 AndAlso Not (intIndex = FormKindSub.不在返票 * 10))
    End Function

    Public Shared Function Is投票受付(ByVal intIndex As Integer) As Boolean
        ' Only the bare kind values 100 and 200, with a zero screen digit.
        Return (intIndex = FormKind.期日前 * 100 OrElse _
                intIndex = FormKind.当日 * 100)
    End Function

    Public Shared Function Is入場券再発行(ByVal intIndex As Integer) As Boolean
        ' Screen 2 of either vote kind, that is 102 or 202.
        Return (intIndex = FormKind.期日前 * 100 + 2 OrElse _
                intIndex = FormKind.当日 * 100 + 2)
    End Function

    Public Shared Function Is期日前投票状態変更(ByVal intIndex As Integer) As Boolean
        ' Every 1xx index except 101 and 104, so 100, 102 and 103 return True.
        Return (intIndex \ 100 = FormKind.期日前 AndAlso Not intIndex = FormKind.期日前 * 100 + 1 AndAlso Not intIndex = FormKind.期日前 * 100 + 4)
    End Function

    Public Shared Function Is当日投票状態変更(ByVal intIndex As Integer) As Boolean
        ' Every 2xx index except 201. Unlike the 期日前 variant, 204 is included here.
        Return (intIndex \ 100 = FormKind.当日 AndAlso Not (intIndex = FormKind.当日 * 100 + 1))
    End Function

    Public Shared Function Is期日前投票実施(ByVal intIndex As Integer) As Boolean
        ' Index 100 always counts. Index 102 counts only while
        ' AppGlobal.System.AcceptReissueAndVote is True. Because Or and And evaluate both sides,
        ' the setting is read even when the index is 100.
        Return (intIndex = FormKind.期日前 * 100 Or (intIndex = FormKind.期日前 * 100 + 2 And AppGlobal.System.AcceptReissueAndVote))
    End Function

    Public Shared Function Is当日投票実施(ByVal intIndex As Integer) As Boolean
        ' Same rule for the 当日 kind: 200 always counts, and 202 counts only while
        ' AppGlobal.System.AcceptReissueAndVote is True.
        Return (intIndex = FormKind.当日 * 100 Or (intIndex = FormKind.当日 * 100 + 2 And AppGlobal.System.AcceptReissueAndVote))
    End Function

    Public Shared Function Is代理投票登録(ByVal intIndex As Integer) As Boolean
        ' Matches 101 and 201, the screens that Is期日前投票状態変更 and Is当日投票状態変更 exclude.
        ' InfoElectionState.IsDateEnabled uses this check to let these screens proceed without a
        ' valid date.
        Return (intIndex = FormKind.期日前 * 100 + 1 OrElse _
                intIndex = FormKind.当日 * 100 + 1)
    End Function

End Class
