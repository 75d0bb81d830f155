''' <summary>
''' 署名簿の受付画面(基本)。選挙人を検索し、その署名を簿冊番号・行番号・照合状態とともに署名簿情報へ登録します。
''' </summary>
Public Class 署名簿_Basis
    Inherits FormBasisAccept

    ''' <summary>照合状態の初期選択(照合マスタの名称)</summary>
    Private Const CHECK_DEFAULT_NAME As String = "未登録"

    Public Sub New()
        MyBase.New()
        InitializeComponent()

        ' 署名は選挙ごとの受付ではない
        AcceptNeedSelectElection = False
        ' Focus target is the book-number box, F5 is relabelled for registration, and the F7, F8,
        ' Ctrl+F8 and F10 captions are blanked.
        CtlPreAcceptFocus = TxtSignBook
        TextF05 = "登録"
        TextF07 = String.Empty
        TextF08 = String.Empty : TextCtrlF08 = String.Empty
        TextF10 = String.Empty
    End Sub

#Region "署名簿情報"
    ''' <summary>
    ''' 名簿区分・執行日の署名簿情報の件数を返します。
    ''' </summary>
    ''' <param name="strListKindCode">名簿区分</param>
    ''' <param name="datExecuteDay">執行日</param>
    ''' <remarks>署名簿_補正登録 calls this through My.Forms; being Shared, no default instance is built.</remarks>
    Public Shared Function GetSignInfoAll(ByVal strListKindCode As String, ByVal datExecuteDay As Date) As Integer
        ' A COUNT(*) query returns exactly one row, so Rows(0) exists even when nothing matches
        ' and the result is then 0. 署名簿_補正登録 adds one to this count to number its new line.
        Using cmdSelect As Common.DbCommand = AppGlobal.DB.GetConnection().CreateCommand()
            ' Only the date part of the execution day is compared. Parameters are added in the
            ' same order as their markers appear, which positional binding needs.
            cmdSelect.CommandText = "SELECT COUNT(*) AS [件数] FROM [署名簿情報] WHERE [名簿区分]=" & addParameter(cmdSelect, "kind", strListKindCode) &
                                    " AND [執行日]=" & addParameter(cmdSelect, "day", datExecuteDay.Date)
            Using datCount As DataTable = AppGlobal.DB.GetDataTable(cmdSelect)
                Return CInt(datCount.Rows(0)("件数"))
            End Using
        End Using
    End Function

    ''' <summary>
    ''' 表示中の選挙人の署名を登録します。登録済みなら簿冊番号・行番号・照合を更新します。
    ''' </summary>
    Private Function registSignInfo(ByVal intBook As Integer, ByVal intLine As Integer, ByVal intCheck As Integer) As Boolean
        ' Each command from GetDataCommand is paired with the transaction at the same index, and
        ' the same UPDATE-or-INSERT runs on every pair. The transactions are committed only after
        ' every pair has run.
        Dim cmdUpdates() As Common.DbCommand = Nothing
        Dim tranUpdates() As Common.DbTransaction = Nothing
        Dim bolResult As Boolean = False
        Try
            AppGlobal.DB.OpenConnection(False)
            tranUpdates = AppGlobal.DB.GetDataTransaction(IsolationLevel.Serializable)
            cmdUpdates = AppGlobal.DB.GetDataCommand()
            For intI As Integer = 0 To cmdUpdates.Length - 1
                Dim cmd As Common.DbCommand = cmdUpdates(intI)
                cmd.Transaction = tranUpdates(intI)
                ' Parameters are added left to right as the string is built, so their order
                ' matches the marker order when addParameter returns ? markers. The WHERE clause
                ' adds three more parameters at the end.
                cmd.CommandText = "UPDATE [署名簿情報] SET [簿冊番号]=" & addParameter(cmd, "book", intBook) &
                                  ",[行番号]=" & addParameter(cmd, "line", intLine) &
                                  ",[照合]=" & addParameter(cmd, "check", intCheck) &
                                  ",[署名簿処理端末]=" & addParameter(cmd, "terminal", SystemInformation.ComputerName) &
                                  ",[UpdateTime]=" & AppGlobal.DB.GetServerNowSql() &
                                  ",[UpdateUser]=" & addParameter(cmd, "user", AppGlobal.User.UserID) &
                                  getSqlWhereSign(cmd)
                ' A count below 1 means there is no row yet for this person, list kind and
                ' execution day, so one is inserted instead.
                If AppGlobal.DB.ExecuteCommandSql(cmd, String.Empty) < 1 Then
                    ' The UPDATE's parameters are removed first. Otherwise they would stay ahead
                    ' of the new ones, and positional markers would bind the wrong values.
                    cmd.Parameters.Clear()
                    ' 処理ID is fixed at 1, and the server's current time is written to both 署名簿受付日
                    ' and UpdateTime.
                    cmd.CommandText = "INSERT INTO [署名簿情報]([個人番号],[名簿区分],[執行日],[処理ID],[簿冊番号],[行番号],[照合]" &
                                      ",[受付場所],[署名簿受付日],[署名簿処理端末],[UpdateTime],[UpdateUser])VALUES(" &
                                      addParameter(cmd, "person", KeyPersonNumber) & "," & addParameter(cmd, "kind", KeyListKindCode) &
                                      "," & addParameter(cmd, "day", KeyExecuteDay.Date) & ",1," & addParameter(cmd, "book", intBook) &
                                      "," & addParameter(cmd, "line", intLine) & "," & addParameter(cmd, "check", intCheck) &
                                      "," & addParameter(cmd, "place", AppGlobal.Terminal.AcceptPlaceCode) & "," & AppGlobal.DB.GetServerNowSql() &
                                      "," & addParameter(cmd, "terminal", SystemInformation.ComputerName) & "," & AppGlobal.DB.GetServerNowSql() &
                                      "," & addParameter(cmd, "user", AppGlobal.User.UserID) & ")"
                    AppGlobal.DB.ExecuteCommandSql(cmd, String.Empty)
                End If
            Next
            For Each tran As Common.DbTransaction In tranUpdates
                tran.Commit()
            Next
            bolResult = True
        Catch ex As Exception
            ' Rollback errors are swallowed, so every transaction still gets its rollback attempt
            ' and the original error is the one shown.
            If tranUpdates IsNot Nothing Then
                For Each tran As Common.DbTransaction In tranUpdates
                    Try
                        tran.Rollback()
                    Catch
                    End Try
                Next
            End If
            ShowErrorBox(AppGlobal.User, "署名簿情報の登録中にエラーが発生しました。", ex)
        Finally
            ' Commands and transactions are disposed whether or not the registration succeeded.
            ' After that the connection is closed if it is open.
            If cmdUpdates IsNot Nothing Then
                For Each cmd As Common.DbCommand In cmdUpdates
                    cmd.Dispose()
                Next
            End If
            If tranUpdates IsNot Nothing Then
                For Each tran As Common.DbTransaction In tranUpdates
                    tran.Dispose()
                Next
            End If
            If AppGlobal.DB.IsOpened Then AppGlobal.DB.CloseConnection(False)
        End Try
        ' False means an exception occurred and the error box has already been shown.
        Return bolResult
    End Function

    ''' <summary>表示中の選挙人の署名簿情報を選ぶ条件</summary>
    Private Function getSqlWhereSign(ByVal cmd As Common.DbCommand) As String
        ' Selects the shown voter's row by person number, list kind and the date part of the
        ' execution day. It adds three parameters to cmd, so it must be called after any
        ' parameters whose markers come earlier in the statement.
        Return " WHERE [個人番号]=" & addParameter(cmd, "person", KeyPersonNumber) &
               " AND [名簿区分]=" & addParameter(cmd, "kind", KeyListKindCode) &
               " AND [執行日]=" & addParameter(cmd, "day", KeyExecuteDay.Date)
    End Function

    ''' <summary>
    ''' パラメータを追加し、SQLに書く記号を返します(SQL Server は名前、Jet は位置)。
    ''' </summary>
    Private Shared Function addParameter(ByVal cmd As Common.DbCommand, ByVal strName As String, ByVal objValue As Object) As String
        ' Jet takes no 64-bit integer parameters.
        If TypeOf objValue Is Long AndAlso CLng(objValue) <= Integer.MaxValue AndAlso CLng(objValue) >= Integer.MinValue Then objValue = CInt(objValue)
        Dim param As Common.DbParameter = cmd.CreateParameter()
        param.ParameterName = "@" & strName
        ' Nothing becomes DBNull, so a missing value is written as NULL.
        param.Value = If(objValue, DBNull.Value)
        cmd.Parameters.Add(param)
        ' On SQL Server the named marker is returned. Otherwise ? is returned and the parameter
        ' binds by position, so callers must add parameters in the order their markers appear.
        Return If(AppGlobal.DB.Kind = DatabaseKind.SqlServer, param.ParameterName, "?")
    End Function
#End Region

#Region "照合マスタ"
    ''' <summary>照合状態の一覧を照合マスタから設定します。</summary>
    Private Sub getMasterCheck()
        ' Each row becomes an item with CodeS as its display text and CodeI as its code, listed in
        ' CodeI order.
        Dim sqlCheck As String = "SELECT CodeI,CodeS FROM 照合マスタ ORDER BY CodeI"
        CmbCheck.Items.Clear()
        Try
            Using dtCheck As DataTable = AppGlobal.DB.GetDataTable(sqlCheck)
                For Each rowCheck As DataRow In dtCheck.Rows
                    CmbCheck.Items.Add(New CodeItemString(GetString(rowCheck("CodeS")), GetString(rowCheck("CodeI"))))
                Next
            End Using
        Catch ex As Exception
            ' On failure the list stays empty, or holds only the rows added before the error.
            ShowErrorBox(AppGlobal.User, "照合情報取得中にエラーが発生しました。", ex, sqlCheck)
        End Try
        ' This runs even after an error. If no item is named 未登録, nothing is selected and DoAccept
        ' refuses until a status is chosen.
        selectCheck(Nothing)
    End Sub

    ''' <summary>照合状態を選択します。Nothing なら初期値(未登録)。</summary>
    Private Sub selectCheck(ByVal strCode As String)
        ' The selection is reset first, so an unmatched code leaves no selection instead of the
        ' previous one.
        CmbCheck.SelectedIndex = -1
        For intI As Integer = 0 To CmbCheck.Items.Count - 1
            Dim itmCheck As CodeItemString = CType(CmbCheck.Items(intI), CodeItemString)
            ' With Nothing the match is on the display text, otherwise on the stored code. The
            ' first match wins.
            If If(strCode Is Nothing, itmCheck.Text = CHECK_DEFAULT_NAME, itmCheck.Code = strCode) Then
                CmbCheck.SelectedIndex = intI
                Exit For
            End If
        Next
    End Sub
#End Region

#Region "受付画面"
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        ' The list is filled after the base load, so the status items and their default exist
        ' before any voter is shown.
        getMasterCheck()
    End Sub

    ''' <summary>
    ''' 署名欄を消去します。簿冊番号は続けて登録できるよう残します。
    ''' </summary>
    Protected Overrides Sub ClearControls()
        ' The book number is kept, so consecutive signatures in one book need only a new line
        ' number.
        MyBase.ClearControls()
        TxtSignLine.Text = String.Empty
        LblSignState.Text = String.Empty
        selectCheck(Nothing)
    End Sub

    ''' <summary>表示した選挙人の署名簿情報(登録済みなら簿冊番号・行番号・照合)を表示します。</summary>
    Protected Overrides Function ShowDataAccept(ByRef datVoter As DataRow, ByRef datChanges As DataTable, ByRef datVoteInfo As DataTable, ByRef datTicket As DataTable,
                                                ByRef staVoter As InfoVoterState, ByRef staElections As InfoElectionState(), ByRef intDefaultID As Integer) As Boolean
        Try
            Using cmdSelect As Common.DbCommand = AppGlobal.DB.GetConnection().CreateCommand()
                ' getSqlWhereSign adds its parameters to this command, keyed by the voter
                ' currently shown.
                cmdSelect.CommandText = "SELECT [簿冊番号],[行番号],[照合] FROM [署名簿情報]" & getSqlWhereSign(cmdSelect)
                Using datSign As DataTable = AppGlobal.DB.GetDataTable(cmdSelect)
                    ' Only the first row is used. When a row exists it also overwrites the book
                    ' number. When none exists, the book number typed earlier stays.
                    If datSign.Rows.Count > 0 Then
                        TxtSignBook.Text = GetString(datSign.Rows(0)("簿冊番号"))
                        TxtSignLine.Text = GetString(datSign.Rows(0)("行番号"))
                        selectCheck(GetString(datSign.Rows(0)("照合")))
                        LblSignState.Text = "登録済"
                    Else
                        LblSignState.Text = "未登録"
                    End If
                End Using
            End Using
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "署名簿情報の取得中にエラーが発生しました。", ex)
            ' Returns False after the error box. It returns True otherwise, whether or not a row
            ' was found.
            Return False
        End Try
        Return True
    End Function

    ''' <summary>選挙人を表示中で、簿冊番号・行番号・照合がすべて入力されていれば登録できます。</summary>
    Protected Overrides ReadOnly Property isCanAcceptButtonClick As Boolean
        Get
            ' Text fields count as filled only if they are non-blank after trimming. The numeric
            ' checks happen later, in DoAccept.
            Return State = FormAcceptStateKind.DATA AndAlso TxtSignBook.Text.Trim.Length > 0 AndAlso
                   TxtSignLine.Text.Trim.Length > 0 AndAlso CmbCheck.SelectedIndex >= 0
        End Get
    End Property

    ''' <summary>
    ''' 署名の登録(F5・登録ボタン)。拒否はありません。
    ''' </summary>
    Protected Overrides Function DoAccept(ByRef bolAccept As Boolean) As Boolean
        ' The same conditions as the button state are checked again, so registration does not run
        ' on an incomplete screen or when bolAccept is False.
        If Not bolAccept OrElse Not isCanAcceptButtonClick Then Return False
        Dim intBook As Integer
        Dim intLine As Integer
        ' Both values must parse as Integer after trimming. For example, " 12 " gives 12, while
        ' "12a" or "12.0" is rejected with a message.
        If Not Integer.TryParse(TxtSignBook.Text.Trim, intBook) OrElse Not Integer.TryParse(TxtSignLine.Text.Trim, intLine) Then
            ShowInformationBox(Me, "簿冊番号・行番号は数字で入力してください。")
            Return False
        End If
        ' The confirmation is asked only when the system setting enables it. Declining leaves the
        ' screen unchanged.
        If AppGlobal.System.AcceptShowMessage AndAlso Not AppGlobal.Msg.Show(Me, MessageID.ACCEPTQUS受付実施, BtnAccept.Text) Then Return False
        ' The selected item's code (照合マスタ CodeI) is stored as the integer 照合 value. A failed
        ' registration leaves the screen as it is.
        If Not registSignInfo(intBook, intLine, CInt(CType(CmbCheck.SelectedItem, CodeItemString).Code)) Then Return False
        ' The voter is shown again, so the state label reads 登録済 with the stored values.
        refreshShow()
        SetDefaultSearchFocus()
        Return True
    End Function
#End Region

End Class
