' Shows a dialog where a deputy reason and one or two deputy-helper names are entered, then writes
' the confirmed values back to the calling accept form. The constructor only stores its arguments,
' and the Load handler passes them to Init. Init themes the form from the owner and binds the
' reason list. It also fills the name combo boxes with names already used on the owner's execution
' day, and preselects values from the arguments or from the owner's vote-info table. BtnSet_Click
' validates the input and copies it into the owner's DeputyCode and DeputyName. Under Option
' Compare Text, comparisons with = in this file ignore case.
Option Compare Text

Public Class AcceptAddDeputy
    Inherits FormBasis

    ''' =============================================================================
    ''' Constant
    ''' 
    ''' 物件/プロシージャ共用変数
    ''' =============================================================================
    ''' 
#Region "Constant"
    ''' <summary>
    ''' Limit for each trimmed helper name in BtnSet_Click: a name of 80 characters passes and one
    ''' of 81 is rejected.
    ''' </summary>
    Const MAX_LENGTH As Integer = 80
#End Region

    ''' =============================================================================
    ''' Private Variable
    ''' 
    ''' 物件/プロシージャ共用局所変数
    ''' =============================================================================
    ''' 
#Region "Private Variable"
    ''' <summary>
    ''' Source of theme colours, the reason master list and KeyExecuteDay, and the target for the
    ''' results. When it is Nothing, BtnSet is disabled and no values are written back.
    ''' </summary>
    Private mOwner As FormBasisAccept ' 呼び出し元
    Private mdatVoteInfo As DataTable       ' 呼び出し元投票情報DataTable
    ''' <summary>
    ''' These three values are held from the constructor until Load hands them to Init. A Nothing or
    ''' empty value there makes Init fall back to the vote-info table.
    ''' </summary>
    Private mstrDeputyCode As String        ' 代理事由
    Private mstrDeputyName1 As String       ' 代理補助者氏名１
    Private mstrDeputyName2 As String       ' 代理補助者氏名２

    Private mEnabled As Boolean             ' 表示可否
    ''' <summary>
    ''' Init recomputes this flag, and visibility, list loading, validation and fallback all depend
    ''' on it.
    ''' </summary>
    Private mNeedsDeputy2 As Boolean = True ' 代理人補助者２を利用する場合、真
    ''' <summary>
    ''' Init reads this on Load, so it must be set after construction but before the form is shown
    ''' to take effect.
    ''' </summary>
    Private mElectorAttribute As String     ' 選挙人の属性

#End Region

    ''' =============================================================================
    ''' Public Variable
    ''' =============================================================================
    ''' 
#Region "Public Variable"

    ''' -------------------------------------------------------------------------------
    ''' ■ 選挙人の属性
    ''' -------------------------------------------------------------------------------
    Friend Property ElectorAttribute() As String
        Get
            Return mElectorAttribute
        End Get

        Set(ByVal value As String)
            mElectorAttribute = value
        End Set
    End Property
#End Region

    ''' =============================================================================
    ''' コンストラクタ
    ''' 
    ''' 画面処理/新規作成 
    ''' =============================================================================
    Sub New(ByRef datVoteInfo As DataTable, _
            ByRef frmOwner As FormBasisAccept, _
   Optional ByVal strDeputyCode As String = Nothing, _
   Optional ByVal strDeputyName1 As String = Nothing, _
   Optional ByVal strDeputyName2 As String = Nothing)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        Me.InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.mOwner = frmOwner
        ' Only references are kept here, so Init reads the table's contents as they are when the
        ' form loads, not as they were at construction.
        Me.mdatVoteInfo = datVoteInfo

        Me.mstrDeputyCode = strDeputyCode
        Me.mstrDeputyName1 = strDeputyName1
        Me.mstrDeputyName2 = strDeputyName2

    End Sub

    ''' =============================================================================
    ''' クリックイベント処理
    ''' =============================================================================
    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles BtnCancel.Click
        Me.Close()
    End Sub


    Private Sub BtnSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles BtnSet.Click

        Dim strCode As String = Nothing
        Dim strName1 As String = Nothing
        Dim strName2 As String = Nothing

        ' 呼び出し元オブジェクト参照時以外、処理を行わない
        If Me.mOwner IsNot Nothing Then

            ' 代理事由の入力を確認する
            If Me.CmbDeputy.SelectedItem IsNot Nothing Then
                ' The cast relies on the combo items being CodeItemString, which holds as long as
                ' the DataSource is the owner's Mst代理事由コード bound in Init.
                strCode = CType(Me.CmbDeputy.SelectedItem, CodeItemString).Code
            End If
            If strCode Is Nothing Then
                Me.ShowInformationBox(Me, "代理事由を選択してください。")
                Me.CmbDeputy.Select()
                Exit Sub
            End If

            ' 代理補助者氏名の入力を確認する
            strName1 = Me.CmbNameDeputy1.Text.Trim
            strName2 = Me.CmbNameDeputy2.Text.Trim
            ' Name 1 is always required, while name 2 is required only when mNeedsDeputy2 is True.
            ' Focus goes to the first empty box.
            If strName1.Length < 1 OrElse (Me.mNeedsDeputy2 AndAlso strName2.Length < 1) Then
                Me.ShowInformationBox(Me, "代理補助者の氏名を入力してください。")
                If strName1.Length < 1 Then
                    Me.CmbNameDeputy1.Select()
                Else
                    Me.CmbNameDeputy2.Select()
                End If
                Exit Sub
            End If

            ' 代理補助者氏名の最大文字数を超える入力を確認する
            If strName1.Length > Mirenia.AcceptAddDeputy.MAX_LENGTH OrElse (Me.mNeedsDeputy2 AndAlso strName2.Length > Mirenia.AcceptAddDeputy.MAX_LENGTH) Then
                Me.ShowInformationBox(Me, "代理補助者の氏名が長すぎます。")
                ' When both names are too long, focus goes to name 1 first; name 2 is selected
                ' only when name 1 is within the limit.
                If strName1.Length > Mirenia.AcceptAddDeputy.MAX_LENGTH Then
                    Me.CmbNameDeputy1.Select()
                Else
                    Me.CmbNameDeputy2.Select()
                End If
                Exit Sub
            End If

            ' 半角カンマ(,)が含まれる場合、全角カンマに変換するメッセージをだし、置換する。
            If strName1.Contains(",") Or strName2.Contains(",") Then
                Me.ShowInformationBox(Me, "半角カンマ(,)は全角カンマ（，）に変換されます。")
                strName1 = strName1.Replace(",", "，")
                Me.CmbNameDeputy1.Text = strName1

                strName2 = strName2.Replace(",", "，")
                Me.CmbNameDeputy2.Text = strName2
            End If

            ' 入力情報を呼び出し元に反映する
            Me.mOwner.DeputyCode = strCode
            ' Name 2 is written even when it is not needed, carrying whatever the hidden box
            ' holds, which Init normally leaves empty.
            Me.mOwner.DeputyName(0) = strName1
            Me.mOwner.DeputyName(1) = strName2
        End If

        ' 入力画面を閉じる
        Me.Close()
    End Sub

    ''' <summary>
    ''' Running Init here rather than in the constructor lets ElectorAttribute, set after
    ''' construction, decide whether name 2 is used.
    ''' </summary>
    Private Sub AcceptAddDeputy_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles MyBase.Load

        ' メンバ変数で初期化を行う
        Me.Init(Me.mdatVoteInfo, Me.mOwner, Me.mstrDeputyCode, Me.mstrDeputyName1, Me.mstrDeputyName2)

    End Sub

    ''' =============================================================================
    ''' 初期化
    ''' =============================================================================
    Private Overloads Sub Init(ByRef datVoteInfo As DataTable, _
                               ByRef frmOwner As FormBasisAccept, _
                      Optional ByVal strDeputyCode As String = Nothing, _
                      Optional ByVal strDeputyName1 As String = Nothing, _
                      Optional ByVal strDeputyName2 As String = Nothing)

        ' 代理人補助者２の利用有無をチェックする
        ' - 代理人補助者２は、聴覚障がい者の場合のみ利用する
        Me.mNeedsDeputy2 = Not (Me.mElectorAttribute = "4" AndAlso Me.mOwner IsNot Nothing AndAlso Me.mOwner.Index = 420)

        ' The error box is set up even without an owner, because later database errors in Init
        ' report through ShowErrorBox.
        Call Me.InitializeErrorBox(frmOwner, AppGlobal.System)

        If frmOwner IsNot Nothing Then
            Me.BackgroundImage = Me.mOwner.BackgroundImage

            Me.CmbDeputy.ForeFocusColor = Me.mOwner.ThemaSubForeColor
            Me.CmbDeputy.BackFocusColor = Me.mOwner.ThemaSubBackColor
            Me.TxtNameDeputy1.ForeFocusColor = Me.mOwner.ThemaSubForeColor
            Me.TxtNameDeputy2.ForeFocusColor = Me.mOwner.ThemaSubForeColor
            Me.TxtNameDeputy1.BackFocusColor = Me.mOwner.ThemaSubBackColor
            Me.TxtNameDeputy2.BackFocusColor = Me.mOwner.ThemaSubBackColor

            Me.BtnSet.BackColor = Me.mOwner.ThemaSubBackColor
            Me.BtnSet.BackFocus = Me.BtnSet.BackColor
            Me.BtnSet.ForeFocusColor = Me.mOwner.ThemaSubFocusColor

            Me.BtnCancel.BackColor = Me.mOwner.ThemaSubBackColor
            Me.BtnCancel.BackFocus = Me.BtnCancel.BackColor
            Me.BtnCancel.ForeFocusColor = Me.mOwner.ThemaSubFocusColor

            Me.PnlInput.BorderColor = Me.mOwner.ThemaColor
        End If

        Dim fontPersonal As Font = Nothing

        ' If CreateFontForPersonal returns Nothing, both name boxes keep their designer font;
        ' otherwise they share one Font instance.
        fontPersonal = Me.CreateFontForPersonal(Me.CmbNameDeputy1.Font)

        If fontPersonal IsNot Nothing Then
            Me.CmbNameDeputy1.Font = fontPersonal
            Me.CmbNameDeputy2.Font = fontPersonal
        End If

        ' All inputs are cleared before any data is bound, so nothing from an earlier layout or
        ' selection carries over.
        Me.CmbDeputy.DataSource = Nothing
        Me.CmbDeputy.SelectedIndex = -1
        Me.CmbNameDeputy1.Items.Clear()
        Me.CmbNameDeputy2.Items.Clear()

        Me.CmbNameDeputy1.Text = String.Empty
        Me.CmbNameDeputy2.Text = String.Empty

        ' 代理人補助者２を利用する場合、画面に表示する
        ' - 代理人補助者２は、聴覚障がい者の場合のみ利用する
        Me.CmbNameDeputy2.Visible = Me.mNeedsDeputy2
        ' The flag computed at the top of Init is False only when the elector attribute equals "4"
        ' and an owner with Index 420 exists. In every other case, including no owner, name 2 is
        ' shown and used.
        Me.LblHNameDeputy2.Visible = Me.mNeedsDeputy2

        If frmOwner IsNot Nothing Then

            Me.CmbDeputy.DataSource = Me.mOwner.Mst代理事由コード

            Dim strCode As String = Nothing
            Dim i As Integer = Nothing
            Try
                ' 文字列初期化
                strCode = strDeputyCode
                ' Nothing is turned into an empty string so the Length test below can run without
                ' a null check.
                If strCode Is Nothing Then
                    strCode = String.Empty
                End If

                ' 代理事由が引数に存在しない場合は、既に登録されている情報から取得してくる
                If strCode.Length < 1 Then
                    Const strcriteria As String = "[代理事由] IS NOT NULL AND [取消日時] IS NULL"
                    ' When no reason is passed in, the first row with a reason and no cancel time
                    ' is used, in the order Select returns the rows.
                    Dim rowCurrent As DataRow() = datVoteInfo.Select(strcriteria)
                    If rowCurrent.Length > 0 Then
                        strCode = Me.GetString(rowCurrent(0).Item("代理事由"))
                    End If
                End If

                ' String.Equals compares ordinally and ignores Option Compare Text, so codes must
                ' match exactly. If nothing matches, the loop leaves the selection that binding
                ' produced.
                For i = 0 To Me.mOwner.Mst代理事由コード.Length - 1
                    If Me.mOwner.Mst代理事由コード(i).Code.Equals(strCode) Then
                        Me.CmbDeputy.SelectedIndex = i
                        Exit For
                    End If
                Next

                Dim strSql As String = Nothing
                strSql = "SELECT DISTINCT e.[執行日],w.[代理補助者氏名１],w.[代理補助者氏名２]" & _
                           " FROM [投票情報] w INNER JOIN [選挙情報] e ON w.[選挙ID]=e.[ID]" & _
                           " ORDER BY e.[執行日]ASC,w.[代理補助者氏名１]ASC;"

                '' 過去画面に表示された代理補助者氏名を取得する
                Dim sqlCurrent As String = String.Empty
                Dim datCurrent As DataTable = Nothing
                Dim errException As MessageDialogErrorException = Nothing

                '-- 代理人補助者氏名を取得するSQLを作成する
                sqlCurrent = "SELECT t.@DeputyNameField As DeputyName, MIN(t.updatetime) AS _updatetime"
                sqlCurrent += " FROM 投票情報 t"
                sqlCurrent += " WHERE t.執行日 = " + Me.GetSqlDayValue(Me.mOwner.KeyExecuteDay)
                sqlCurrent += " AND @DeputyNameField <> ''"
                sqlCurrent += " GROUP BY t.@DeputyNameField"
                ' The placeholder is replaced per column, so for name 1 the query groups by
                ' t.代理補助者氏名１ and lists each distinct non-empty name once. Names are ordered by
                ' their earliest updatetime, then alphabetically to break ties.
                sqlCurrent += " ORDER BY _updatetime, @DeputyNameField"

                ' One pass loads both lists; the loop repeats only after a successful switch to
                ' another database.
                Do
                    Try
                        ' The lists are cleared on every attempt so that a retry does not append
                        ' duplicate names.
                        Me.CmbNameDeputy1.Items.Clear()
                        Me.CmbNameDeputy2.Items.Clear()

                        ' 代理人補助者氏名（名簿#1）を取得してコンボボックスに設定する
                        strSql = sqlCurrent.Replace("@DeputyNameField", "代理補助者氏名１")
                        datCurrent = AppGlobal.DB.GetDataTable(strSql)
                        ' strSql is emptied after each successful query, so after a failure it
                        ' holds only the SQL that failed, and the error box shows that statement.
                        strSql = String.Empty

                        Dim j As Integer
                        For j = 0 To datCurrent.Rows.Count - 1
                            Me.CmbNameDeputy1.Items.Add(Me.GetString(datCurrent.Rows(j).Item("DeputyName")))
                        Next j

                        ' 代理人補助者氏名（名簿#2）が必要な場合は、取得してコンボボックスに設定する（聴覚障がい者用）
                        If Me.mNeedsDeputy2 Then
                            strSql = sqlCurrent.Replace("@DeputyNameField", "代理補助者氏名２")
                            datCurrent = AppGlobal.DB.GetDataTable(strSql)
                            strSql = String.Empty

                            For j = 0 To datCurrent.Rows.Count - 1
                                Me.CmbNameDeputy2.Items.Add(Me.GetString(datCurrent.Rows(j).Item("DeputyName")))
                            Next j
                        End If
                        Exit Do
                    Catch ex As MessageDialogErrorException
                        errException = ex

                    Catch ex As Exception
                        ' Other exceptions are wrapped so that the error display and the
                        ' DatabaseIndex check below handle every failure the same way.
                        errException = New ExceptionDbSelect(ex.Message, ex)

                    Finally
                        ' The table is disposed after each attempt, whether it succeeded or
                        ' failed, and the local is reset for the next pass.
                        If datCurrent IsNot Nothing Then
                            datCurrent.Dispose()
                            datCurrent = Nothing
                        End If
                    End Try

                    If errException IsNot Nothing Then
                        Me.ShowErrorBox(AppGlobal.User, "代理補助者氏名の取得中にエラーが発生しました。", errException, strSql)
                    End If
                    ' Integer.MinValue in DatabaseIndex means there is no database to switch to,
                    ' so the loop ends. Otherwise the loop retries whenever SwitchAliveDatabase
                    ' answers Yes, and it can keep retrying as long as failures and Yes answers
                    ' repeat.
                    If errException IsNot Nothing AndAlso errException.DatabaseIndex <> Integer.MinValue Then
                        ' 遠隔予備DBへの切り離しが必要で失敗した
                        If Me.SwitchAliveDatabase(errException.DatabaseIndex) = DialogResult.Yes Then
                            ' 遠隔予備DBへの切り離しが必要で成功した
                            ' リトライ
                            errException = Nothing
                            Continue Do
                        Else
                            ' 遠隔予備DBへの切り離しが必要でキャンセル
                            Exit Do
                        End If
                    End If

                    Exit Do
                Loop

                ' 画面初期化時、代理人補助者氏名１が引数に存在しない場合は、既に登録されている情報から取得してくる
                If Not String.IsNullOrEmpty(strDeputyName1) Then
                    ' 引数での設定
                    Me.CmbNameDeputy1.Text = strDeputyName1
                Else
                    ' 抽出
                    Const strcriteria1 As String = "[代理補助者氏名１] IS NOT NULL AND [取消日時] IS NULL"
                    ' A passed-in name 1 takes precedence; otherwise the first non-cancelled row
                    ' that has a name 1 supplies it.
                    Dim rowCurrent1 As DataRow() = datVoteInfo.Select(strcriteria1)
                    If rowCurrent1.Length > 0 Then
                        Me.CmbNameDeputy1.Text = Me.GetString(rowCurrent1(0).Item("代理補助者氏名１"))
                    End If
                End If

                ' 画面初期化時、代理人補助者氏名２が引数に存在しない場合は、既に登録されている情報から取得してくる
                If Not String.IsNullOrEmpty(strDeputyName2) Then
                    ' 引数での設定
                    Me.CmbNameDeputy2.Text = strDeputyName2

                Else
                    ' A passed-in name 2 is applied even when the box is hidden, but the table
                    ' fallback runs only when name 2 is in use.
                    If Me.mNeedsDeputy2 Then
                        ' 抽出（聴覚障がい者用）
                        Const strcriteria2 As String = "[代理補助者氏名２] IS NOT NULL AND [取消日時] IS NULL"
                        Dim rowCurrent2 As DataRow() = datVoteInfo.Select(strcriteria2)
                        If rowCurrent2.Length > 0 Then
                            Me.CmbNameDeputy2.Text = Me.GetString(rowCurrent2(0).Item("代理補助者氏名２"))
                        End If
                    End If
                End If
            Catch

                ' Any failure in loading leaves the reason unselected and the name fields empty
                ' rather than partly filled.
                Me.CmbDeputy.SelectedIndex = -1
                Me.TxtNameDeputy1.Text = String.Empty
                Me.TxtNameDeputy2.Text = String.Empty
            End Try
        End If

        ' Without an owner the dialog is display-only: Set stays disabled, and only Cancel closes
        ' it.
        Me.mEnabled = (Me.mOwner IsNot Nothing)
        Me.BtnSet.Enabled = Me.mEnabled
    End Sub

End Class
