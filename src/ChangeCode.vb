' Turns a raw CHANGE_CODE value into one of three enums (ChangeCodeKind00, ChangeCodeKind01,
' ChangeCodeKind91), then decides for each enum whether a record with that code keeps suffrage.
' The GetChangeKind functions take the data in: each accepts DBNull, strings or other values, and
' falls back to its enum's NONE whenever conversion fails. Their results feed the matching
' HasSuffrage function, which is a Select Case over the code. Only the 00 variant also looks at
' the election work kind, the election kind, sysSetting and AppGlobal.System. GetCodeID builds
' CODE_ID text on its own, and all members are Shared, so the class keeps no state.
Option Compare Text
Option Strict On
Option Explicit On

Public Class ChangeCode
    ''' <summary>
    ''' [Read]旧異動事由コードを取得します.
    ''' </summary>
    ''' <param name="objCode">CHANGE_CODEの値</param>
    ''' <returns>旧異動事由コード</returns>
    Public Shared Function GetChangeKind00(ByVal objCode As Object) As ChangeCodeKind00
        ' A DBNull value returns NONE before any conversion is tried. A Nothing argument instead
        ' fails at objCode.GetType inside the Try, so it also ends as NONE.
        If IsDBNull(objCode) Then Return ChangeCodeKind00.NONE

        Try
            Dim intCode As Int32
            ' Only an exact String goes through AppGlobal.Format.ParseInteger. Every other type
            ' goes through the VB CType conversion to Int32.
            If objCode.GetType Is GetType(String) Then
                intCode = AppGlobal.Format.ParseInteger(CStr(objCode))
            Else
                intCode = CType(objCode, Int32)
            End If
            ' The cast does not check that the number is a defined member. An unlisted code such
            ' as 999 comes back as an enum value with no name, and HasSuffrage00 then sends it to
            ' Case Else, which returns True.
            Return CType(intCode, ChangeCodeKind00)
        Catch ex As Exception
            ' Every failure, whether from parsing, an invalid cast or an overflow, is reported as
            ' NONE, so a caller cannot tell a missing code from a bad one.
            Return ChangeCodeKind00.NONE
        End Try
    End Function

    ''' <summary>
    ''' [Read]新異動事由種別を取得します.
    ''' </summary>
    ''' <param name="objCode">CHANGE_CODEの値</param>
    ''' <returns>新異動事由コード</returns>
    Public Shared Function GetChangeKind01(ByVal objCode As Object) As ChangeCodeKind01
        ' Same conversion path and fallbacks as GetChangeKind00, but the result is a
        ' ChangeCodeKind01.
        If IsDBNull(objCode) Then Return ChangeCodeKind01.NONE

        Try
            Dim intCode As Int32
            If objCode.GetType Is GetType(String) Then
                intCode = AppGlobal.Format.ParseInteger(CStr(objCode))
            Else
                intCode = CType(objCode, Int32)
            End If
            Return CType(intCode, ChangeCodeKind01)
        Catch ex As Exception
            Return ChangeCodeKind01.NONE
        End Try
    End Function

    ''' <summary>
    ''' [Read]選挙名義種別を取得します.
    ''' </summary>
    ''' <param name="objCode">CHANGE_CODEの値</param>
    ''' <returns>選挙名義種別</returns>
    Public Shared Function GetChangeKind91(ByVal objCode As Object) As ChangeCodeKind91
        ' Same conversion path and fallbacks as GetChangeKind00, but the result is a
        ' ChangeCodeKind91.
        If IsDBNull(objCode) Then Return ChangeCodeKind91.NONE

        Try
            Dim intCode As Int32
            If objCode.GetType Is GetType(String) Then
                intCode = AppGlobal.Format.ParseInteger(CStr(objCode))
            Else
                intCode = CType(objCode, Int32)
            End If
            Return CType(intCode, ChangeCodeKind91)
        Catch ex As Exception
            Return ChangeCodeKind91.NONE
        End Try
    End Function

    ''' <summary>
    ''' [Read]選挙資格の有無を取得する. 旧異動事由コードの
    ''' </summary>
    ''' <param name="enmChange">旧異動事由コード</param>
    ''' <param name="enmElectionWork">選挙事務種別</param>
    ''' <param name="sysSetting">システム設定</param>
    ''' <returns>True: 資格あり, False: 資格なし</returns>
    Public Shared Function HasSuffrage00(ByVal enmChange As ChangeCodeKind00, _
                                         ByVal enmElectionWork As ElectionWorkKind, _
                                         ByRef sysSetting As SystemSetting) As Boolean
        ' Passing ElectionKind.NONE means that for 国外転出 under 国政 work the 国審 branch is not taken,
        ' so the 国政 flag of AcceptOversea decides.
        Return HasSuffrage00(enmChange, enmElectionWork, sysSetting, ElectionKind.NONE)
    End Function

    ''' <summary>
    ''' [Read]選挙資格の有無を取得する. 旧異動事由コードの
    ''' </summary>
    ''' <param name="enmChange">旧異動事由コード</param>
    ''' <param name="enmElectionWork">選挙事務種別</param>
    ''' <param name="sysSetting">システム設定</param>
    ''' <returns>True: 資格あり, False: 資格なし</returns>
    Public Shared Function HasSuffrage00(ByVal enmChange As ChangeCodeKind00, _
                                         ByVal enmElectionWork As ElectionWorkKind, _
                                         ByRef sysSetting As SystemSetting, _
                                         ByVal enmElectionKind As ElectionKind) As Boolean

        ' Matching is by value. Any code not named in a Case below, including numbers with no enum
        ' name, reaches Case Else and keeps suffrage.
        Select Case enmChange
            Case ChangeCodeKind00.国外転出
                Select Case enmElectionWork
                    Case ElectionWorkKind.国政
                        Select Case enmElectionKind
                            Case ElectionKind.国審
                                ' The And mask keeps only the 国審 bits of AcceptOversea, so the
                                ' result is True only when every bit of AcceptOverseaKind.国審 is
                                ' set there, whatever other flags are present. The value is read
                                ' from AppGlobal.System, not from sysSetting.
                                Return ((AppGlobal.System.AcceptOversea And AcceptOverseaKind.国審) = AcceptOverseaKind.国審)
                            Case Else
                                Return ((AppGlobal.System.AcceptOversea And AcceptOverseaKind.国政) = AcceptOverseaKind.国政)
                        End Select
                    Case Else
                        Return False
                End Select

            ' A move out of the prefecture keeps suffrage only for 国政 work, while 県内転出 below also
            ' keeps it for 県政 work.
            Case ChangeCodeKind00.県外転出
                Select Case enmElectionWork
                    Case ElectionWorkKind.国政
                        Return True
                    Case Else
                        Return False
                End Select

            Case ChangeCodeKind00.県内転出
                Select Case enmElectionWork
                    Case ElectionWorkKind.国政, ElectionWorkKind.県政
                        Return True
                    Case Else
                        Return False
                End Select

            Case ChangeCodeKind00.転出取消
                Return True

            Case ChangeCodeKind00.死亡, _
                 ChangeCodeKind00.国籍喪失, _
                 ChangeCodeKind00.失踪宣告
                Return False

            ' 職権消除 depends on sysSetting.ErasedCanVote only under 国政 work. This is the one branch
            ' that reads sysSetting, so that object must exist on this path but is not touched for
            ' other codes.
            Case ChangeCodeKind00.職権消除
                Select Case enmElectionWork
                    Case ElectionWorkKind.NONE
                        Return False
                    Case ElectionWorkKind.国政
                        If sysSetting.ErasedCanVote Then
                            Return True
                        Else
                            Return False
                        End If
                    Case Else
                        Return False
                End Select

            Case ChangeCodeKind00.職権回復
                Return True

                ' その他ならば, 選挙資格を返す
            Case Else
                Return True
        End Select
    End Function

    ''' <summary>
    ''' [Read]選挙資格の有無を取得する. 新異動事由種別の場合.
    ''' </summary>
    ''' <param name="enmChange">新異動事由種別</param>
    ''' <returns>True: 資格あり, False: 資格なし</returns>
    Public Shared Function HasSuffrage01(ByVal enmChange As ChangeCodeKind01) As Boolean
        ' 十一条, 誤載, 新住所地, 四ヶ月抹消 and 在外移転 are the only cases giving False. 補正登録 is listed on its own
        ' with the same True as Case Else, so changing the default would not change it.
        Select Case CType(enmChange, ChangeCodeKind01)
            ' 無効とする異動情報
            Case ChangeCodeKind01.十一条, _
                 ChangeCodeKind01.誤載, _
                 ChangeCodeKind01.新住所地, _
                 ChangeCodeKind01.四ヶ月抹消
                Return False

                ' その他ならば, 選挙資格を返す
            Case ChangeCodeKind01.補正登録
                Return True

            Case ChangeCodeKind01.在外移転
                Return False

            Case Else
                Return True
        End Select
    End Function

    ''' <summary>
    ''' [Read]選挙資格の有無を取得する. 選挙名義種別の場合.
    ''' </summary>
    ''' <param name="enmChange">選挙名義種別</param>
    ''' <returns>True: 資格あり, False: 資格なし</returns>
    Public Shared Function HasSuffrage91(ByVal enmChange As ChangeCodeKind91) As Boolean
        ' 四条, 誤載 and 他市登録 are the only cases giving False. 補正登録 is listed separately but yields
        ' True just like every other value.
        Select Case CType(enmChange, ChangeCodeKind91)
            ' 無効とする異動情報
            Case ChangeCodeKind91.四条, _
                 ChangeCodeKind91.誤載
                Return False

            Case ChangeCodeKind91.他市登録
                Return False

            Case ChangeCodeKind91.補正登録
                Return True

                ' その他ならば, 選挙資格を返す
            Case Else
                Return True
        End Select
    End Function

    ''' <summary>
    ''' ChangeCodeテーブルのCODE_IDを取得します.
    ''' </summary>
    ''' <param name="intID">IDの連番</param>
    ''' <returns>IDの文字列</returns>
    ''' <remarks>（例）intID=1 -> CHR01</remarks>
    Public Shared Function GetCodeID(ByVal intID As Int32) As String
        ' PadLeft only widens to two characters and never truncates. For example, 7 gives CHR07,
        ' 12 gives CHR12, 123 gives CHR123, and -1 gives CHR-1.
        Return "CHR" & intID.ToString.PadLeft(2, "0"c)
    End Function
End Class
