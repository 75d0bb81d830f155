' Report menu form that lays out its report buttons from master-table rows, fills an
' execution-date list and a counting-area list, and opens the chosen report dialog with those two
' selections. Load first positions the buttons, then reads the distinct dates into both the date
' combo and the parallel DateInf array; Activated reloads the election data array that the
' start-date lookups scan. Each report handler turns the date combo's index into a date through
' DateInf and the area combo's last two characters into a code, so both lists must keep that
' layout.
Option Compare Text

Public Class 帳票メニュー
    ''' <summary>
    ''' Election records refreshed on every activation; GetFirstAcceptStart and GetFirstDeliverStart
    ''' scan this array.
    ''' </summary>
    Private SenkyoInf() As ElectionData
    Private S_kaisi As Date
    Private K_kaisi As Date

    Private Sub 帳票メニュー_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Runs each time the form gains focus, so election data changed by a dialog opened from
        ' this menu is picked up again before the next click.
        SenkyoInf = AppGlobal.Election.GetElectionDataArray()
    End Sub
    '----------
    'Me       ： 帳票メニュー
    '機能     ： フォームロード時処理
    '返り値   ： なし
    '----------
    Private DateInf As Date()

    ''' <summary>
    ''' Button layout runs before the date query, so the buttons are placed even when no dates exist
    ''' and the handler exits early.
    ''' </summary>
    Private Sub 帳票メニュー_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        'DB接続
        Dim DT As DataTable = Nothing
        '各種取得情報領域
        Dim Sql1 As String
        '執行日数
        Dim DateCount As Integer = 0
        Dim Conv As String
        Dim i As Integer
        Dim j As Integer

        Call SetBtnLocation()

        '執行日数の取得
        Sql1 = "SELECT DISTINCT 執行日 FROM 選挙情報 ORDER BY 執行日;"
        DT = AppGlobal.DB.GetDataTable(Sql1)
        ' With no execution dates, DateInf stays Nothing and the area combo stays empty.
        If (DT.Rows.Count < 1) Then
            Exit Sub
        End If
        '実数を確認
        DateCount = 0

        For i = 0 To DT.Rows.Count - 1
            ReDim Preserve Me.DateInf(i)

            ' DateInf keeps the raw date at the same index as its formatted combo entry, so
            ' handlers read DateInf(cb_sday.SelectedIndex) instead of parsing the display text.
            Me.DateInf(i) = DT.Rows(i).Item("執行日")

            cb_sday.Items.Add(AppGlobal.Format.ToJP(DT.Rows(i).Item("執行日")))

            DateCount += 1
        Next

        'コンボボックスへ執行日一覧の設定(とりあえず表示順ソートで)
        cb_sday.SelectedIndex = 0

        ' The 50 spaces push the code out of view while Strings.Right(item, 2) still yields "00"
        ' for the all-areas choice.
        cb_kai.Items.Add("全て" & Space(50) & "00")

        'Windowsマシン名から開票区を決定
        Conv = iClass.ConvPC_Mado(AppGlobal.Terminal.ComputerName)
        DT = iClass.ConvMado_Kai(Conv)
        If (DT.Rows.Count < 1) Then
            Exit Sub
        End If
        DateCount = 0

        For j = 0 To DT.Rows.Count - 1

            ' Same layout as the all-areas entry: name, 50 spaces, then the code, which must be
            ' two characters for Strings.Right(..., 2) to recover it.
            cb_kai.Items.Add(DT.Rows(j).Item("開票区名") & Space(50) & DT.Rows(j).Item("開票区コード"))
            DateCount += 1
        Next

        ' Exactly two items means one area besides "all", so that area is preselected; otherwise
        ' "all" at index 0 is the default.
        If cb_kai.Items.Count = 2 Then
            cb_kai.SelectedIndex = 1
        Else
            cb_kai.SelectedIndex = 0
        End If

    End Sub
    '----------
    'Me       ： 帳票メニュー
    '機能     ： 帳票提示（前期設定）
    '返り値   ： なし
    '----------
    Private Sub cmdPrtKizen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
              cmdPrt01.Click, cmdPrt06.Click, cmdPrt02.Click


        'プログレスバー情報の取得
        Call GetBarInf()

        'ボランティア配置日時の算出
        S_kaisi = Date.MaxValue
        ' Both start dates stay Date.MaxValue when no execution date is chosen.
        If Trim(cb_sday.Text) <> "" Then
            '開始日の設定
            S_kaisi = GetFirstAcceptStart(CDate(cb_sday.Text))
        End If

        'ボランティア配置日時の算出
        K_kaisi = Date.MaxValue
        If Trim(cb_sday.Text) <> "" Then
            '開始日の設定
            K_kaisi = GetFirstDeliverStart(CDate(cb_sday.Text))
        End If

        ' Handlers are told apart by reference equality on sender; a button with no matching
        ' branch only computes the start dates.
        If sender.Equals(Me.cmdPrt02) Then '署名簿書式
            署名簿帳票.p_sDayVal = DateInf(cb_sday.SelectedIndex)
            署名簿帳票.p_Tok = iClass.ConvKai_Tok(Strings.Right(cb_kai.SelectedItem, 2))

            署名簿帳票.ShowDialog()

        End If
        If sender.Equals(Me.cmdPrt06) Then '異動者一覧
            ' Parameters are set on the dialog's default instance before ShowDialog; the area code
            ' passes through iClass.ConvKai_Tok first.
            _06_異動者一覧.p_sDayVal = DateInf(cb_sday.SelectedIndex)
            _06_異動者一覧.p_Tok = iClass.ConvKai_Tok(Strings.Right(cb_kai.SelectedItem, 2))
            _06_異動者一覧.ShowDialog()

        End If


    End Sub

    '----------
    'Me       ： なし
    '機能     ： 初回の受付開始日取得（事前処理）
    '返り値   ： 初回の受付開始日
    '----------
    Private Function GetFirstAcceptStart(ByVal pDate As DateTime) As DateTime

        Dim i As Integer
        Dim Buf As Date = Date.MaxValue

        '初回の受付開始日を取得
        For i = 0 To SenkyoInf.GetUpperBound(0)
            ' Keeps the earliest AcceptStart among elections held on pDate, skipping #1/1/0001#,
            ' the default Date value. Example: starts of 3/10 and 3/5 on the same day give 3/5; no
            ' match returns Date.MaxValue.
            If SenkyoInf(i).ExecuteDay = pDate AndAlso _
               SenkyoInf(i).AcceptStart > #1/1/0001# AndAlso SenkyoInf(i).AcceptStart < Buf Then
                Buf = SenkyoInf(i).AcceptStart
            End If
        Next

        Return Buf

    End Function
    '----------
    'Me       ： なし
    '機能     ： 初日の配付開始日取得（事前処理）
    '返り値   ： 初日の配付開始日
    '----------
    Private Function GetFirstDeliverStart(ByVal pDate As DateTime) As DateTime

        Dim i As Integer
        Dim Buf As Date = Date.MaxValue

        For i = 0 To SenkyoInf.GetUpperBound(0)
            ' Same minimum search as GetFirstAcceptStart, applied to DeliverStart, with
            ' Date.MaxValue when nothing qualifies.
            If SenkyoInf(i).ExecuteDay = pDate AndAlso _
               SenkyoInf(i).DeliverStart > #1/1/0001# AndAlso SenkyoInf(i).DeliverStart < Buf Then
                Buf = SenkyoInf(i).DeliverStart
            End If
        Next

        Return Buf

    End Function

    '----------
    'Me       ： 帳票メニュー
    '機能     ： メニュー終了
    '返り値   ： なし
    '----------
    Private Sub cmdPrtEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrtEnd.Click
        Me.Close()                                      '終了
    End Sub
    '-----
    'ボタン配置処理
    '-----
    Private Sub SetBtnLocation()

        Dim ListIndex As Integer
        Dim ListText As String
        Dim WorkButton As ControlBasisButton = Nothing
        Dim ListCode As Integer

        Dim DT As DataTable = Nothing
        Dim Sql As String
        Dim i As Integer

        '前期配置相応処理
        Sql = "SELECT * FROM 汎用マスタ WHERE ID = 'PBT81' ORDER BY CodeI;"
        DT = AppGlobal.DB.GetDataTable(Sql)
        If DT.Rows.Count > 0 Then
            ' Each PBT81 row places one button: CodeI picks the button, DataI its row, DataS its
            ' caption and CodeS its enabled state.
            For i = 0 To DT.Rows.Count - 1
                ListIndex = 0
                ListText = ""

                ListIndex = DispNumber(DT.Rows(i).Item("DataI"))
                ListText = DispString(DT.Rows(i).Item("DataS"), 1, 0)
                ListCode = DispNumber(DT.Rows(i).Item("CodeI"))
                WorkButton = FindReportButton(ListCode)
                If WorkButton Is Nothing Then Continue For
                '配置
                WorkButton.Top = (ListIndex - 1) * 50 + 35     '高さ設定
                ' The four sections offset TabIndex by 0, 20, 40 and 60, so tab order follows
                ' section and then row, as long as each section has fewer than 20 rows.
                WorkButton.TabIndex = ListIndex         'タブインデックス

                If DispString(DT.Rows(i).Item("CodeS"), 1, 0) <> "" Then
                    ' The text is converted implicitly to Boolean, so CodeS must hold a value such
                    ' as "True" or "False"; empty keeps the designer setting.
                    WorkButton.Enabled = DispString(DT.Rows(i).Item("CodeS"), 1, 0)
                End If

                ' An empty DataS keeps the designer caption.
                If ListText <> "" Then WorkButton.Text = ListText              '文字設定
            Next
        End If

        '期日前投票所配置相応処理
        Sql = "SELECT * FROM 汎用マスタ WHERE ID = 'PBT82' ORDER BY CodeI;"
        DT = AppGlobal.DB.GetDataTable(Sql)
        If DT.Rows.Count > 0 Then
            For i = 0 To DT.Rows.Count - 1
                ListIndex = 0
                ListText = ""

                ListIndex = DispNumber(DT.Rows(i).Item("DataI"))
                ListText = DispString(DT.Rows(i).Item("DataS"), 1, 0)
                ListCode = DispNumber(DT.Rows(i).Item("CodeI"))
                WorkButton = FindReportButton(ListCode)
                If WorkButton Is Nothing Then Continue For
                '配置
                WorkButton.Top = (ListIndex - 1) * 50 + 35     '高さ設定
                ' Same placement as PBT81, tab block starting after 20.
                WorkButton.TabIndex = ListIndex + 20        'タブインデックス
                If DispString(DT.Rows(i).Item("CodeS"), 1, 0) <> "" Then
                    WorkButton.Enabled = DispString(DT.Rows(i).Item("CodeS"), 1, 0)
                End If

                If ListText <> "" Then WorkButton.Text = ListText             '文字設定
            Next
        End If

        '当日投票所配置相応処理
        Sql = "SELECT * FROM 汎用マスタ WHERE ID = 'PBT83' ORDER BY CodeI;"
        DT = AppGlobal.DB.GetDataTable(Sql)
        If DT.Rows.Count > 0 Then
            For i = 0 To DT.Rows.Count - 1
                ListIndex = 0
                ListText = ""

                ListIndex = DispNumber(DT.Rows(i).Item("DataI"))
                ListText = DispString(DT.Rows(i).Item("DataS"), 1, 0)
                ListCode = DispNumber(DT.Rows(i).Item("CodeI"))
                WorkButton = FindReportButton(ListCode)
                If WorkButton Is Nothing Then Continue For
                '配置
                WorkButton.Top = (ListIndex - 1) * 50 + 35     '高さ設定
                ' Same placement, tab block starting after 40.
                WorkButton.TabIndex = ListIndex + 40    'タブインデックス
                If DispString(DT.Rows(i).Item("CodeS"), 1, 0) <> "" Then
                    WorkButton.Enabled = DispString(DT.Rows(i).Item("CodeS"), 1, 0)
                End If

                If ListText <> "" Then WorkButton.Text = ListText             '文字設定
            Next
        End If


        '当日投票所配置相応処理
        Sql = "SELECT * FROM 汎用マスタ WHERE ID = 'PBT84' ORDER BY CodeI;"
        DT = AppGlobal.DB.GetDataTable(Sql)
        If DT.Rows.Count > 0 Then
            For i = 0 To DT.Rows.Count - 1
                ListIndex = 0
                ListText = ""

                ListIndex = DispNumber(DT.Rows(i).Item("DataI"))
                ListText = DispString(DT.Rows(i).Item("DataS"), 1, 0)
                ListCode = DispNumber(DT.Rows(i).Item("CodeI"))
                WorkButton = FindReportButton(ListCode)
                If WorkButton Is Nothing Then Continue For
                '配置
                WorkButton.Top = (ListIndex - 1) * 50 + 35     '高さ設定
                ' Same placement, tab block starting after 60.
                WorkButton.TabIndex = ListIndex + 60    'タブインデックス
                If DispString(DT.Rows(i).Item("CodeS"), 1, 0) <> "" Then
                    WorkButton.Enabled = DispString(DT.Rows(i).Item("CodeS"), 1, 0)
                End If

                If ListText <> "" Then WorkButton.Text = ListText             '文字設定
            Next
        End If

        WorkButton = Nothing

        DT.Dispose()

    End Sub

    Private Function FindReportButton(ByVal code As Integer) As ControlBasisButton
        ' The search includes nested containers; code 6 becomes "cmdPrt06". A control with that
        ' name that is not a ControlBasisButton yields Nothing, and the caller skips the row.
        Dim Found As Control() = Me.Controls.Find("cmdPrt" & code.ToString("00"), True)
        If Found.Length > 0 Then Return TryCast(Found(0), ControlBasisButton)
        Return Nothing
    End Function

    Private Sub cmdPrt40_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrt40.Click


        投票区別署名数内訳.p_sDayVal = DateInf(cb_sday.SelectedIndex)

        投票区別署名数内訳.p_Tok = iClass.ConvKai_Tok(Strings.Right(cb_kai.SelectedItem, 2))

        投票区別署名数内訳.ShowDialog()


    End Sub

    Private Sub cmdPrt41_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrt41.Click


        署名簿審査録.p_sdayVal = DateInf(cb_sday.SelectedIndex)

        署名簿審査録.p_Tok = iClass.ConvKai_Tok(Strings.Right(cb_kai.SelectedItem, 2))
        署名簿審査録.ShowDialog()

    End Sub

    Private Sub cmdPrt45_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrt45.Click
        ' Using disposes the export form once its dialog closes, so each click opens a new
        ' instance.
        Using Excel As New Excel出力
            Excel.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>
    ''' Only the area code is passed here; this report takes no date.
    ''' </summary>
    Private Sub cmdPrt42_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrt42.Click


        審査補助表.p_Tok = iClass.ConvKai_Tok(Strings.Right(cb_kai.SelectedItem, 2))
        審査補助表.ShowDialog()


    End Sub
End Class
