''' <summary>
''' 各フォームを表示する
''' </summary>
''' <remarks></remarks>
Public Class FormSelector

    Public Shared Sub Show_期日前投票受付(ByRef lngPersonNumber As Long, ByRef strListKindCode As String, ByRef datExecuteDay As Date, ByRef datAcceptDay As Date)
    End Sub

    Public Shared Sub Show_期日前投票受付(ByRef lngPersonNumber As Long, ByRef strListKindCode As String, ByRef datExecuteDay As Date, ByRef datAcceptDay As Date, _
                                        ByRef blnFromAftSerch As Boolean)
    End Sub

    Public Shared Sub Show_期日前投票受付(ByRef lngPersonNumber As Long, ByRef strListKindCode As String, ByRef datExecuteDay As Date, ByRef datAcceptDay As Date, _
                                        ByRef strPollsCode As String, ByRef strBookNum As String, ByRef strPageNum As String, ByRef strLineNum As String, ByRef strSexCode As String, ByRef strExeDayID As String, ByRef strNameKana As String, ByRef strBirthday As String, _
                                        ByRef blnFromAftSerch As Boolean)
    End Sub

    Public Shared Sub Show_投票所受付(ByRef lngPersonNumber As Long, ByRef strListKindCode As String, ByRef datExecuteDay As Date, ByRef datAcceptDay As Date)
    End Sub

    Public Shared Sub Show_投票所受付(ByRef lngPersonNumber As Long, ByRef strListKindCode As String, ByRef datExecuteDay As Date, ByRef datAcceptDay As Date, _
                                   ByRef strPollsCode As String, ByRef strBookNum As String, ByRef strPageNum As String, ByRef strLineNum As String, ByRef strSexCode As String, ByRef strExeDayID As String, ByRef strNameKana As String, ByRef strBirthday As String)
    End Sub

    Public Shared Sub Show_投票所受付(ByRef lngPersonNumber As Long, ByRef strListKindCode As String, ByRef datExecuteDay As Date, ByRef datAcceptDay As Date, _
                                   ByRef blnFromBefVote As Boolean, ByRef blnFromAftSerch As Boolean)
    End Sub

    Public Shared Sub Show_投票所受付(ByRef lngPersonNumber As Long, ByRef strListKindCode As String, ByRef datExecuteDay As Date, ByRef datAcceptDay As Date, _
                                   ByRef strPollsCode As String, ByRef strBookNum As String, ByRef strPageNum As String, ByRef strLineNum As String, ByRef strSexCode As String, ByRef strExeDayID As String, ByRef strNameKana As String, ByRef strBirthday As String, _
                                   ByRef blnFromBefVote As Boolean, ByRef blnFromAftSerch As Boolean)
    End Sub

    ''' <summary>
    ''' The two values are assigned before ShowDialog so they are already in place when the modal
    ''' dialog starts. Values assigned afterward would only arrive once the dialog had closed.
    ''' </summary>
    Public Shared Sub Show_06_異動者一覧(ByVal p_Zok As String, ByVal p_sDayVal As Date, ByVal pOwner As System.Windows.Forms.IWin32Window)
        ' GetBarInf runs before the form is created, as it does in Show_署名簿帳票 and Show_39_二重登録通知書.
        ' Show_属性管理情報 does not call it.
        Call GetBarInf()
        Dim F As _06_異動者一覧

        F = New _06_異動者一覧

        F.p_Zok = p_Zok
        F.p_sDayVal = p_sDayVal

        ' ShowDialog blocks until the user closes the form. Passing pOwner makes the dialog modal
        ' to that window.
        F.ShowDialog(pOwner)

        ' A form closed after ShowDialog is hidden rather than disposed, so it is disposed here to
        ' release its window handle and controls. The IsDisposed check skips the call when the
        ' form has already disposed itself.
        If Not (F.IsDisposed) Then

            F.Dispose()

        End If
        ' Clearing the local reference does not affect disposal. The form becomes unreachable when
        ' the method returns either way.
        F = Nothing

    End Sub

    ''' <summary>
    ''' Follows the same sequence as Show_06_異動者一覧: create the form, set its values, show it
    ''' modally, then dispose it. Only the reference date is passed to 署名簿帳票.
    ''' </summary>
    Public Shared Sub Show_署名簿帳票(ByVal p_sDayVal As Date, ByVal pOwner As System.Windows.Forms.IWin32Window)
        Call GetBarInf()
        Dim F As 署名簿帳票

        F = New 署名簿帳票

        F.p_sDayVal = p_sDayVal
        F.ShowDialog(pOwner)

        If Not (F.IsDisposed) Then

            F.Dispose()

        End If
        F = Nothing
    End Sub

    Public Shared Sub Show_14_窓口別(ByVal S_kaisi As Date, ByVal wExeDate As Date, ByVal p_Opt_Rep As Integer, ByVal p_Today As Date, ByVal strPollsCode As String, ByVal pOwner As System.Windows.Forms.IWin32Window)
    End Sub

    Public Shared Sub Show_36_宣誓書(ByVal Pub_No As String, ByVal p_Mkbn As String, ByVal p_sDayVal As Date, ByVal p_SenData As System.Collections.ArrayList, ByVal p_AcDate As Date, ByVal pOwner As System.Windows.Forms.IWin32Window, ByVal p_Jiyu As String)
    End Sub

    ''' <summary>
    ''' The prefecture code, municipality code and notice kind p_Syurui are passed along with the
    ''' date. All four are set before ShowDialog.
    ''' </summary>
    Public Shared Sub Show_39_二重登録通知書(ByVal p_sDayVal As Date, ByVal pOwner As System.Windows.Forms.IWin32Window, ByVal cd都道府県 As String, ByVal cd市区町村 As String, ByVal p_Syurui As _39_二重登録通知書.enm二重登録通知書種類)
        Call GetBarInf()
        ' Declared and constructed in one statement. The local is not cleared afterward, which
        ' changes nothing because it goes out of scope at the end of the method.
        Dim F As New _39_二重登録通知書

        F.p_sDayVal = p_sDayVal
        F.mcd都道府県 = cd都道府県
        F.mcd市区町村 = cd市区町村
        F.p_Syurui = p_Syurui
        F.ShowDialog(pOwner)

        ' Single-line form of the dispose-if-not-already-disposed step used by the other Show
        ' methods.
        If Not (F.IsDisposed) Then F.Dispose()
    End Sub

    ''' <summary>
    ''' 親機確認
    ''' </summary>
    ''' <param name="OyaIPAddress"></param>
    ''' <param name="DispMode"></param>
    ''' <param name="pOwner"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Show_親機確認(ByVal OyaIPAddress As String, ByVal DispMode As Integer, ByVal pOwner As System.Windows.Forms.IWin32Window) As Boolean
    End Function

    Public Shared Sub Show_親機起動(ByVal pOwner As System.Windows.Forms.IWin32Window)
    End Sub

    ''' <summary>
    ''' mstConstituency and mstSex are ByRef, but this method never reassigns them; it only hands
    ''' them to the constructor. Nothing is passed for the constructor's first and last arguments.
    ''' </summary>
    Public Shared Sub Show_属性管理情報(ByVal pOwner As System.Windows.Forms.IWin32Window, ByRef mstConstituency As Constituency, ByRef mstSex As CodeItemInteger())
        Dim frmChild As 情報修正_選挙人属性管理一覧

        frmChild = New 情報修正_選挙人属性管理一覧(Nothing, mstConstituency, mstSex, Nothing)
        frmChild.ShowDialog(pOwner)

        ' Disposes the dialog after it closes, for the same reason as in Show_06_異動者一覧.
        If Not frmChild.IsDisposed Then
            frmChild.Dispose()
        End If
        frmChild = Nothing
    End Sub

End Class
