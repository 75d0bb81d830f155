' Prints an address label for a voter and opens the _38_入場券再発行 form for tickets. The label address
' comes from the first of three candidates that actionPrintSendAddress_IsAddressUse accepts: the
' address passed in, then the 滞在地転送先 fields of a non-cancelled vote row for one of the listed
' election IDs, then the voter's 異動先 fields. The chosen address and the voter's name are split
' into six fields and handed to アクセスレポート印刷.RS232c_Atena.
Imports System.Data.OleDb
Imports Mirenia.PrintLabel
Imports Galneto.ReportPrint
Imports Galneto.e国保ReportCreator

Partial Public Class FormBasisAccept
  Inherits FormBasisAcceptBase

#Region "メンバ"
#End Region

#Region "Form動作 【ボタン】"
    ' 宛名送付ラベル印刷
    Protected Function ActionPrintSendAddressLabel( _
      ByRef datVoter As DataRow, _
      ByRef datVoteInfo As DataTable, _
      ByRef intIDList As ArrayList, _
      ByRef strSendZip As String, _
      ByRef strSendAddress1 As String, _
      ByRef strSendAddress2 As String, _
      ByRef bolNotAction As Boolean, _
      ByRef bolAskPrint As Boolean _
    ) As Boolean

      ' Both flags are required. The message appears only when bolNotAction is set, and returning
      ' here leaves the form enabled.
      If Not PrintLabelForm Or Not PrintLabel Then
        If bolNotAction Then
          AppGlobal.Msg.Show(Me, MessageID.PRINTINFラベル実行不可画面)
        End If
        Return False
      End If

      '' 処理中のカーソルに
      Me.Enabled = False
      ' Failures below only clear bolResult and never return early, so every path reaches the
      ' cursor and Enabled restore at the end.
      Me.Cursor = Cursors.WaitCursor
      Me.UseWaitCursor = True

      Dim bolResult As Boolean = True
      Dim strBasis As String = strSendZip
      Dim strSHI As String = strSendAddress1
      Dim strCHO As String = strSendAddress2
      Dim bolUseAddress As Boolean = actionPrintSendAddress_IsAddressUse(strBasis, strSHI, strCHO)

      ' 滞在転送先住所の確認
      If bolResult And Not bolUseAddress Then
        Dim strSelect As String = String.Empty
        Try
          Dim intCnt As Integer
          ' IDs are tried in list order, and the first usable address stops the loop. Only the
          ' first matching row per ID is checked, and strSelect sits outside Try so the error box
          ' can show the failing filter.
          For intCnt = 0 To intIDList.Count - 1
            strSelect = "[選挙ID]=" & CType(intIDList.Item(intCnt), Integer) & " AND [取消日時] IS NULL"
            Dim datRows() As DataRow
            datRows = datVoteInfo.Select(strSelect)
            If datRows.Length > 0 Then
              strBasis = GetString(datRows(0).Item("滞在地転送先郵便番号")).Trim
              strSHI = GetString(datRows(0).Item("滞在地転送先住所１")).Trim
              strCHO = GetString(datRows(0).Item("滞在地転送先住所２")).Trim

              bolUseAddress = actionPrintSendAddress_IsAddressUse(strBasis, strSHI, strCHO)
              If bolUseAddress Then
                Exit For
              End If
            End If
          Next
        Catch ex As Exception
          ShowErrorBox(AppGlobal.User, "滞在地送付先住所の取得中にエラーが発生しました。", ex, strSelect)
          bolResult = False
        End Try
      End If

      ' 異動先住所の確認
      Dim bolUseSucceed As Boolean = bolUseAddress
      ' bolUseSucceed keeps whether the passed-in or stay address was accepted before this
      ' fallback can change bolUseAddress. It later picks which confirmation question is asked.
      If bolResult And Not bolUseAddress Then

        Try
          strBasis = GetString(datVoter.Item("異動先郵便番号")).Trim
          strSHI = GetString(datVoter.Item("異動先住所１")).Trim
          strCHO = GetString(datVoter.Item("異動先住所２")).Trim
          bolUseAddress = actionPrintSendAddress_IsAddressUse(strBasis, strSHI, strCHO)
        Catch ex As Exception
          ShowErrorBox(AppGlobal.User, "異動先住所の取得中にエラーが発生しました。", ex)
          bolResult = False
        End Try
      End If

      ' 送付先住所なし
      If bolResult And Not bolUseAddress Then
        ' This case shows an information message rather than an error box.
        AppGlobal.Msg.Show(Me, MessageID.PRINTINF宛名送付先情報なし)
        bolResult = False
      End If

      If bolResult And bolAskPrint Then
        If bolUseSucceed Then
          ' The answer becomes bolResult, so declining skips printing without any error.
          bolResult = AppGlobal.Msg.Show(Me, MessageID.PRINTQUSラベル実行宛名送付先)
        Else
          bolResult = AppGlobal.Msg.Show(Me, MessageID.PRINTQUSラベル実行宛名異動先)
        End If
      End If

      ' ラベル用住所の作成
      Dim strPrintData As String() = Nothing
      If bolResult = True Then

        Try
          ' Slot 0 holds the postal code, slots 1 and 2 the first address line, slots 3 and 4 the
          ' second, and slot 5 the name with 様.
          ReDim strPrintData(5)
          strPrintData(0) = strBasis
          ' For example, "1234567" becomes "123-4567". Codes of three characters or fewer are left
          ' as they are.
          If strPrintData(0).Length > 3 Then
            strPrintData(0) = strPrintData(0).Substring(0, 3) + "-" + strPrintData(0).Substring(3, strPrintData(0).Length - 3)
          End If

          ' A 20-character line puts its first 16 characters in the first slot and the remaining 4
          ' in the next. Text beyond 32 characters is not split again. A short line fills its
          ' continuation slot with a full-width space.
          Dim intWIDTH_MAX As Integer = 16

          If strSHI.Length > intWIDTH_MAX Then
            strPrintData(2) = strSHI.Substring(intWIDTH_MAX, strSHI.Length - intWIDTH_MAX)
            strPrintData(1) = strSHI.Substring(0, intWIDTH_MAX)
          Else
            strPrintData(2) = "　"
            strPrintData(1) = strSHI
          End If

          If strCHO.Length > intWIDTH_MAX Then
            strPrintData(4) = strCHO.Substring(intWIDTH_MAX, strCHO.Length - intWIDTH_MAX)
            strPrintData(3) = strCHO.Substring(0, intWIDTH_MAX)
          Else
            strPrintData(4) = "　"
            strPrintData(3) = strCHO
          End If

          strPrintData(5) = GetString(datVoter.Item("漢字氏名")).Trim + " 様"

          Dim intCount As Integer
          ' Empty fields, such as a blank name line or code, are sent as a single half-width space
          ' instead.
          For intCount = 0 To strPrintData.Length - 1
            If strPrintData(intCount).Length < 1 Then
              strPrintData(intCount) = " "
            End If
          Next

        Catch ex As Exception
          ShowErrorBox(AppGlobal.User, "個人情報の取得中にエラーが発生しました。", ex)
          bolResult = False
        End Try
      End If

      ' 印刷
      If bolResult = True Then
        Try
          アクセスレポート印刷.RS232c_Atena(strPrintData)
        Catch ex As Exception
          ShowErrorBox(AppGlobal.User, "宛名ラベルの印刷中にエラーが発生しました。", ex)
          bolResult = False
        End Try
      End If

      ' 全ての後始末

      strPrintData = Nothing

      '' 通常のカーソルに戻す
      Me.UseWaitCursor = False
      Me.Cursor = Cursors.Default
      Me.Enabled = True

      Return bolResult
    End Function

    Protected Sub ActionPrintTicket(ByRef bolAskPrint As Boolean)
      ' 印刷実行してもよろしいですか？
      If bolAskPrint AndAlso _
         Not AppGlobal.Msg.Show(Me, MessageID.PRINTQUS実行入場券) Then
        Exit Sub
      End If

      ' 印刷実行
      Dim frmChild As New _38_入場券再発行
      ' The key values are copied onto the child form before it is shown.
      frmChild.p_pNo = KeyPersonNumber.ToString
      frmChild.p_Mkbn = KeyListKindCode
      frmChild.p_sDayVal = KeyExecuteDay
      ' The dialog is shown only while this form still exists, and the child is disposed either
      ' way.
      If Me.IsDisposed = False Then
        frmChild.ShowDialog(Me)
      End If
      If frmChild.IsDisposed = False Then
        frmChild.Dispose()
      End If
      frmChild = Nothing

    End Sub

#End Region

End Class
