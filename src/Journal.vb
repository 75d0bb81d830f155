' Keeps a small history window. Each AddItem call pushes a time, name and state row onto the top
' of a fixed set of label rows and drops the oldest row. A parallel key list remembers which
' person number, list kind and execution day each row came from. Form_Load must succeed first: it
' sizes the window from the template labels, the screen and AcceptHistoryCount, clones the
' templates into rows, and sets mIsInitialize, which the other entry points check. Form_Shown
' parks the window in the screen corner on the side where the owner has more free space and pushes
' the owner sideways out of its way. The window can be dragged by any label or its own surface,
' recolors itself when the background form changes color, and raises VoterSelected with a row's
' key on double-click.
Option Compare Text
Option Strict On
Option Explicit On
Imports System.Drawing

Public Class Journal

    ''' <summary>
    ''' Identifies the source of one displayed row; one instance per filled row sits in mListKeys
    ''' and is copied into JournalEventArgs on double-click.
    ''' </summary>
    Private Class keys
        Public PersonNumber As Long
        Public ListKindCode As String
        Public ExecuteDay As Date
    End Class

    ' *****************************************************************************
    '　定数宣言
    ' *****************************************************************************
    Const JOURNAL_PUT_PRIORITY As Integer = 5
    ''' <summary>
    ''' Inset in pixels from the screen's working area, used when Form_Shown places the journal and
    ''' limits where the owner may be moved.
    ''' </summary>
    Const JOURNAL_PUT_MARGIN As Integer = 10
    ''' <summary>
    ''' Form_Shown shrinks the journal's bounds by this many pixels on every side before testing
    ''' overlap with the owner, so a slight overlap does not move the owner.
    ''' </summary>
    Const JOURNAL_PUT_ONTOP_IGNORE As Integer = 20
    ''' <summary>
    ''' setDragMove keeps the dragged pointer position this many pixels inside the working area.
    ''' </summary>
    Const SCREEN_PADDING As Integer = 3
    ''' <summary>
    ''' FORM_PADDING is the outer space around the rows and LABEL_MARGIN the gap between columns and
    ''' between rows in Form_Load's size arithmetic.
    ''' </summary>
    Const FORM_PADDING As Integer = 2
    Const LABEL_MARGIN As Integer = 2

    ''' <summary>
    ''' Form_Load never trims the name template below this many characters, even when the row still
    ''' does not fit the screen width.
    ''' </summary>
    Const LABEL_MAXLENGTH_NAME_MIN As Integer = 6

    ' 画面カラー設定
    Const COLOR_RGB_ADD As Integer = 50
    ''' <summary>
    ''' Fore color values chosen by setColor for a dark and for a light computed background
    ''' respectively.
    ''' </summary>
    Const COLOR_DARK_FORE As Integer = -1
    Const COLOR_LIHGT_FORE As Integer = -16777216
    Const FORM_BORDER_WIDTH As Integer = 1

    ' *****************************************************************************
    '　変数宣言（private）
    ' *****************************************************************************
    ' 色設定（システム手動設定）
    Dim JOURNAL_BACK_COLOR As Color = Color.White
    ''' <summary>
    ''' Fixed colors; while both are non-empty, setColor uses them and ignores the background form's
    ''' color.
    ''' </summary>
    Dim JOURNAL_FORE_COLOR As Color = Color.Black

    ''' <summary>
    ''' Set only at the end of a successful Form_Load; public and event methods return early while
    ''' it is False, and Form_Activated closes the form.
    ''' </summary>
    Dim mIsInitialize As Boolean = False
    ''' <summary>
    ''' Row label arrays, all of one length (the row count from Form_Load); index 0 is the newest
    ''' row and holds the designer's template labels themselves, higher indexes hold clones.
    ''' </summary>
    Dim mLabelTime() As Label = Nothing
    Dim mLabelName() As Label = Nothing
    Dim mLabelState() As Label = Nothing
    ''' <summary>
    ''' Parallel to the label arrays: entry i is the key for row i, or Nothing for a row never
    ''' filled, so its length must stay equal to the row count.
    ''' </summary>
    Dim mListKeys As List(Of keys) = Nothing
    ''' <summary>
    ''' Key of the most recent AddItem; Long.MinValue in mLastPersonNumber means nothing has been
    ''' added yet.
    ''' </summary>
    Dim mLastPersonNumber As Long
    Dim mLastListKindCode As String
    Dim mLastExecuteDay As Date
    ''' <summary>
    ''' Character limits for name and state, first taken from the template labels' design-time text
    ''' length.
    ''' </summary>
    Dim mMaxLengthName As Integer
    Dim mMaxLengthState As Integer
    ''' <summary>
    ''' Date format string taken from the time template label's design-time text.
    ''' </summary>
    Dim mFormatTime As String
    Dim mCallOwner As Form = Nothing
    ''' <summary>
    ''' Working area cached at MouseDown for the drag clamp; reset to an empty rectangle on MouseUp.
    ''' </summary>
    Dim mScreenArea As Rectangle = Nothing
    ''' <summary>
    ''' Grab point of the current drag in form coordinates, set on MouseDown and reset to 0 on
    ''' MouseUp.
    ''' </summary>
    Dim mFormMouseX As Integer = 0
    Dim mFormMouseY As Integer = 0


    ''' <summary>
    ''' ジャーナルの使用可否を取得する
    ''' </summary>
    ''' <value></value>
    ''' <returns>
    ''' ジャーナル使用不可：False
    ''' ジャーナル使用可能：True
    ''' </returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property IsUsable() As Boolean
        Get
            ' True only when system settings exist with a positive history count and the
            ' background form exists and is visible; Form_Load builds no rows otherwise.
            If AppGlobal.System IsNot Nothing Then
                If AppGlobal.System.AcceptHistoryCount > 0 Then
                    If AppGlobal.BackRef IsNot Nothing Then
                        If AppGlobal.BackRef.Visible = True Then
                            Return True
                        End If
                    End If
                End If
            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' The owner is kept for Form_Shown's placement. The name template gets the given font family
    ''' with its designer size, style and unit, and the clones share that Font object because
    ''' copyLabel assigns it directly.
    ''' </summary>
    Public Sub New(ByRef objPersonalFontFamily As FontFamily, ByRef frmCallOwner As Form)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

        ' オーナーフォーム設定
        mCallOwner = frmCallOwner
        LblBasisName.Font = New Font(objPersonalFontFamily, LblBasisName.Font.Size, LblBasisName.Font.Style, LblBasisName.Font.Unit)

        Me.Text = My.Resources.Title
        Me.Icon = My.Resources.ExeIcon

    End Sub

    ''' <summary>
    ''' Delegates with an empty state, so an item added this way never counts as the state change
    ''' that rewrites the top row in place.
    ''' </summary>
    Public Sub AddItem(ByRef intPersonNumber As Long, ByRef strListKindCode As String, ByRef datExecuteDay As Date, ByVal datTime As Date, ByVal strName As String)

        If mIsInitialize = False Then
            Return
        End If

        Call AddItem(intPersonNumber, strListKindCode, datExecuteDay, datTime, strName, String.Empty)

    End Sub

    ''' <summary>
    ''' Usually every row moves down one place, the bottom row and its key are dropped, and the new
    ''' item and key go first. If the key equals the previous call's key, the top row has no state
    ''' and the new state is non-empty, the top row is overwritten instead. Example:
    ''' (100,"A",d,t1,"Name") pushes a row; (100,"A",d,t2,"Name","exec") rewrites it; a following
    ''' (…,"done") pushes a new row because the top state is no longer empty.
    ''' </summary>
    Public Sub AddItem(ByRef lngPersonNumber As Long, ByRef strListKindCode As String, ByRef datExecuteDay As Date, ByVal datTime As Date, ByVal strName As String, ByVal strState As String)

        ' The state limit is reset to 5 on every call, before the initialization check, replacing
        ' the length Form_Load took from the state template.
        mMaxLengthState = 5

        If mIsInitialize = False Then
            Return
        End If

        ' 名称切り詰め
        If strName.Length > mMaxLengthName Then
            ' Longer names are cut to the first mMaxLengthName characters, a limit Form_Load may
            ' have lowered to fit the screen.
            strName = strName.Substring(0, mMaxLengthName)
        End If

        ' 状態切り詰め
        If strState.Length > mMaxLengthState Then
            strState = strState.Substring(0, mMaxLengthState)
        End If

        ' 新規時刻追加のチェック
        Dim bolAddTime As Boolean = False

        '2015-04-28：状態(executing＝実行中なら名前状態等の更新のみで時刻を順繰りにしない)を追加するため）
        If mLastPersonNumber <> Long.MinValue _
                AndAlso (lngPersonNumber = mLastPersonNumber _
                And strListKindCode.Equals(mLastListKindCode) _
                And datExecuteDay.Equals(mLastExecuteDay)) Then

            ' String.Equals in the test above compares ordinally and is unaffected by Option
            ' Compare Text. True here means the top row is rewritten in place rather than a new
            ' row being pushed.
            bolAddTime = (String.IsNullOrEmpty(mLabelState(0).Text) And Not String.IsNullOrEmpty(strState))

        End If

        ' 最後のアイテムは削除するので、その１つ前のアイテムまで処理する

        If Not bolAddTime Then

            ' 時刻を入れ替える、１回目の時Lbl(1)にはLbl(0)を入れる
            For ii As Integer = mLabelTime.Length - 1 To 1 Step -1

                ' Copies from the last index down to 1, so each row is read before it is
                ' overwritten; row 0 keeps its old text until the new values are written below.
                mLabelTime(ii).Text = mLabelTime(ii - 1).Text
                mLabelName(ii).Text = mLabelName(ii - 1).Text
                mLabelState(ii).Text = mLabelState(ii - 1).Text

            Next

            ' Dropping the last key and inserting at 0 keeps mListKeys aligned with the shifted
            ' labels and its length fixed; with a single row the loop above does nothing and only
            ' this swap happens.
            mListKeys.RemoveAt(mLabelTime.Length - 1)
            Dim tmpKey As New keys()
            tmpKey.PersonNumber = lngPersonNumber
            tmpKey.ListKindCode = strListKindCode
            tmpKey.ExecuteDay = datExecuteDay
            mListKeys.Insert(0, tmpKey)
        End If

        '最上行に時刻を格納する
        Dim strTime As String = String.Empty
        ' Date.MinValue stands for no time and leaves the time cell blank.
        If datTime <> Date.MinValue Then
            ' Uses the format taken from the time template and the shared format provider.
            strTime = datTime.ToString(mFormatTime, AppGlobal.Format.FormatGG)
        End If

        mLabelTime(0).Text = strTime
        mLabelName(0).Text = strName
        mLabelState(0).Text = strState

        ' 時刻追加以外の場合入力処理を完了させる
        mLastPersonNumber = lngPersonNumber
        ' Recorded on both paths, so the next call compares against this item.
        mLastListKindCode = strListKindCode
        mLastExecuteDay = datExecuteDay

    End Sub

    Private Sub Form_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        ' Form_Load only records failure in mIsInitialize; the unusable form is closed here when
        ' it activates.
        If mIsInitialize = False Then
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Detaches the row handlers; only the clones (index above 0) are removed and disposed, because
    ''' row 0 holds the designer's own labels.
    ''' </summary>
    Private Sub Form_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        mCallOwner = Nothing

        If mLabelTime IsNot Nothing Then
            For ii As Integer = 0 To mLabelTime.Length - 1
                ' イベントの削除
                RemoveHandler mLabelTime(ii).MouseDown, AddressOf Journal_MouseDown
                RemoveHandler mLabelTime(ii).MouseMove, AddressOf Journal_MouseMove
                RemoveHandler mLabelTime(ii).MouseUp, AddressOf Journal_MouseUp
                RemoveHandler mLabelName(ii).MouseDown, AddressOf Journal_MouseDown
                RemoveHandler mLabelName(ii).MouseMove, AddressOf Journal_MouseMove
                RemoveHandler mLabelName(ii).MouseUp, AddressOf Journal_MouseUp
                RemoveHandler mLabelState(ii).MouseDown, AddressOf Journal_MouseDown
                RemoveHandler mLabelState(ii).MouseMove, AddressOf Journal_MouseMove
                RemoveHandler mLabelState(ii).MouseUp, AddressOf Journal_MouseUp
                ' Labelの解放
                If ii > 0 Then
                    Me.Controls.Remove(mLabelTime(ii))
                    Me.Controls.Remove(mLabelName(ii))
                    Me.Controls.Remove(mLabelState(ii))
                    mLabelTime(ii).Dispose()
                    mLabelName(ii).Dispose()
                    mLabelState(ii).Dispose()
                End If
                mLabelTime(ii) = Nothing
                mLabelName(ii) = Nothing
                mLabelState(ii) = Nothing
            Next
            mLabelTime = Nothing
            mLabelName = Nothing
            mLabelState = Nothing
        End If

        If AppGlobal.BackRef IsNot Nothing Then
            ' Without unhooking, the background form would keep calling into this closed instance
            ' and keep it referenced.
            RemoveHandler AppGlobal.BackRef.BackColorChanged, AddressOf Background_BackColorChanged
        End If

    End Sub

    ''' <summary>
    ''' Trims the name template to the screen width, picks the row count from screen height and
    ''' AcceptHistoryCount, clones the templates, wires events, and sets mIsInitialize only when all
    ''' of this has finished.
    ''' </summary>
    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' 初期化フラグ
        mIsInitialize = False

        ' フォームの初期化ができない場合は終了
        If IsUsable = False Then
            Return
        End If

        ' カラーの設定
        Call setColor()

        ' 設定ファイルから初期値を取得する
        mMaxLengthName = LblBasisName.Text.Length
        ' Template texts act as settings: their lengths become the character limits and the time
        ' text becomes the format, read before initializeLabel clears them.
        mMaxLengthState = LblBasisState.Text.Length
        mFormatTime = LblBasisTime.Text

        ' フォームの最大サイズを算出する
        ' スクリーン情報取得
        Dim tmpScreen As System.Drawing.Rectangle = Screen.FromHandle(AppGlobal.BackRef.Handle).WorkingArea

        ' フォーム内最大高さ設定
        Dim nMaxHeight As Integer
        Dim nMaxHeightItem As Integer = Math.Max(LblBasisTime.Height, LblBasisName.Height)
        nMaxHeightItem = Math.Max(nMaxHeightItem, LblBasisState.Height)

        ' フォーム内最大幅設定
        Dim intMaxWidth As Integer = LblBasisTime.Width + LblBasisName.Width + LblBasisState.Width
        ' Total width is the three columns plus FORM_PADDING on both outer sides and LABEL_MARGIN
        ' for the two gaps between columns, i.e. the column widths plus 8 pixels.
        intMaxWidth = intMaxWidth + FORM_PADDING * 2 + LABEL_MARGIN * 2

        ' 切り詰め処理
        Dim ii As Integer

        ' Removes one character from the name template per pass; the width only shrinks if the
        ' label resizes with its text, while mMaxLengthName drops on each pass and stops at
        ' LABEL_MAXLENGTH_NAME_MIN.
        While intMaxWidth > tmpScreen.Width And mMaxLengthName > LABEL_MAXLENGTH_NAME_MIN

            ii = LblBasisName.Width
            LblBasisName.Text = LblBasisName.Text.Substring(0, mMaxLengthName - 1)
            intMaxWidth = intMaxWidth - (ii - LblBasisName.Width)
            mMaxLengthName -= 1

        End While

        ' スクリーンから最大時刻数を計算
        nMaxHeight = FORM_PADDING * 2 + nMaxHeightItem
        ' Starts with one row and adds rows of LABEL_MARGIN plus item height while under the
        ' screen height and under AcceptHistoryCount. Example: item height 20, count 5, tall
        ' screen gives heights 24, 46, 68, 90, 112 and 5 rows.
        Dim jj As Integer = 1

        While nMaxHeight < tmpScreen.Height And jj < AppGlobal.System.AcceptHistoryCount
            nMaxHeight = nMaxHeight + (LABEL_MARGIN + nMaxHeightItem)
            jj += 1
        End While

        ' フォームサイズ決定
        Me.Width = intMaxWidth
        Me.Height = nMaxHeight

        ' ラベルの幅を設定する
        Dim sizeTime As New Size(LblBasisTime.Width, LblBasisTime.Height)
        ' Sizes are captured before initializeLabel clears the texts, so each column keeps the
        ' width measured above.
        Dim sizeNomar As New Size(LblBasisName.Width, LblBasisName.Height)
        Dim sizeState As New Size(LblBasisState.Width, LblBasisState.Height)
        initializeLabel(LblBasisTime, sizeTime)
        initializeLabel(LblBasisName, sizeNomar)
        initializeLabel(LblBasisState, sizeState)

        ' フォーム作成
        ReDim mLabelTime(jj - 1)
        ReDim mLabelName(jj - 1)
        ReDim mLabelState(jj - 1)
        mListKeys = New List(Of keys)
        For ii = 0 To jj - 1
            ' Filled with Nothing, one entry per row, so AddItem's RemoveAt and Insert keep the
            ' count and double-clicking an unused row raises nothing.
            mListKeys.Add(Nothing)
        Next ii

        Dim intTop As Integer = FORM_PADDING

        For ii = 0 To jj - 1

            ' Row 0 reuses the designer labels; the other rows are clones of the already cleared
            ' templates.
            If ii = 0 Then
                mLabelTime(0) = LblBasisTime
                mLabelName(0) = LblBasisName
                mLabelState(0) = LblBasisState
            Else
                mLabelTime(ii) = copyLabel(LblBasisTime)
                mLabelName(ii) = copyLabel(LblBasisName)
                mLabelState(ii) = copyLabel(LblBasisState)
            End If

            ' 各ラベルの位置を設定
            mLabelTime(ii).Left = 2
            mLabelName(ii).Left = mLabelTime(ii).Left + mLabelTime(ii).Width + 2
            mLabelState(ii).Left = mLabelName(ii).Left + mLabelName(ii).Width + 2
            ' Each label is centred vertically in a row as tall as the tallest template.
            mLabelTime(ii).Top = intTop + (nMaxHeightItem - mLabelTime(ii).Height) \ 2
            mLabelName(ii).Top = intTop + (nMaxHeightItem - mLabelName(ii).Height) \ 2
            mLabelState(ii).Top = intTop + (nMaxHeightItem - mLabelTime(ii).Height) \ 2

            ' 部品をフォームに載せる
            Me.Controls.Add(mLabelTime(ii))
            Me.Controls.Add(mLabelName(ii))
            Me.Controls.Add(mLabelState(ii))

            ' イベント追加
            ' マウスダウンイベント
            AddHandler mLabelTime(ii).MouseDown, AddressOf Journal_MouseDown
            AddHandler mLabelTime(ii).MouseMove, AddressOf Journal_MouseMove
            AddHandler mLabelTime(ii).MouseUp, AddressOf Journal_MouseUp
            AddHandler mLabelName(ii).MouseDown, AddressOf Journal_MouseDown
            AddHandler mLabelName(ii).MouseMove, AddressOf Journal_MouseMove
            AddHandler mLabelName(ii).MouseUp, AddressOf Journal_MouseUp
            AddHandler mLabelState(ii).MouseDown, AddressOf Journal_MouseDown
            AddHandler mLabelState(ii).MouseMove, AddressOf Journal_MouseMove
            AddHandler mLabelState(ii).MouseUp, AddressOf Journal_MouseUp
            ' ダブルクリックイベント
            AddHandler mLabelTime(ii).MouseDoubleClick, AddressOf Journal_DoubleClick
            AddHandler mLabelName(ii).MouseDoubleClick, AddressOf Journal_DoubleClick
            AddHandler mLabelState(ii).MouseDoubleClick, AddressOf Journal_DoubleClick

            ' Topの位置を更新
            intTop = intTop + (nMaxHeightItem + LABEL_MARGIN)

        Next

        ' バックエンドフォームの背景色イベント
        AddHandler AppGlobal.BackRef.BackColorChanged, AddressOf Background_BackColorChanged

        ' 最終情報
        mLastPersonNumber = Long.MinValue
        ' With mLastPersonNumber at Long.MinValue, the first AddItem always pushes a new row.
        mLastListKindCode = String.Empty
        mLastExecuteDay = Date.MinValue

        ' 初期化正常終了
        mIsInitialize = True

    End Sub

    ''' <summary>
    ''' Draws the border as four FORM_BORDER_WIDTH strips along the client edges, in the fore color
    ''' that setColor chose.
    ''' </summary>
    Private Sub Form_Paint(sender As Object, e As PaintEventArgs) Handles MyBase.Paint

        Dim rectBorder As New Pen(Me.ForeColor, FORM_BORDER_WIDTH)
        Dim x, y, w, h As Integer
        x = Me.ClientRectangle.X - FORM_BORDER_WIDTH
        y = Me.ClientRectangle.Y - FORM_BORDER_WIDTH
        w = Me.ClientRectangle.X + Me.ClientRectangle.Width - 1
        h = Me.ClientRectangle.Y + Me.ClientRectangle.Height - 1
        e.Graphics.DrawRectangle(rectBorder, x, y, Me.ClientRectangle.Width, FORM_BORDER_WIDTH)
        e.Graphics.DrawRectangle(rectBorder, w, y, FORM_BORDER_WIDTH, Me.ClientRectangle.Height)
        e.Graphics.DrawRectangle(rectBorder, x, h, Me.ClientRectangle.Width, FORM_BORDER_WIDTH)
        e.Graphics.DrawRectangle(rectBorder, x, y, FORM_BORDER_WIDTH, Me.ClientRectangle.Height)
        rectBorder.Dispose()

    End Sub

    Private Sub Form_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        If mIsInitialize = False Then
            Return
        End If

        ' スクリーン情報取得
        Dim tmpScreen As Rectangle

        ' The screen is taken from the owner's owner when there is one, else from the owner, else
        ' from this form.
        If mCallOwner IsNot Nothing Then
            If mCallOwner.Owner IsNot Nothing Then
                tmpScreen = Screen.FromHandle(mCallOwner.Owner.Handle).WorkingArea
            Else
                tmpScreen = Screen.FromHandle(mCallOwner.Handle).WorkingArea
            End If
        Else
            tmpScreen = Screen.FromHandle(Me.Handle).WorkingArea
        End If

        Dim intStandardLeft As Integer = tmpScreen.Left + JOURNAL_PUT_MARGIN
        Dim intStandardRight As Integer = tmpScreen.Left + tmpScreen.Width - JOURNAL_PUT_MARGIN
        Dim intStandardTop As Integer = tmpScreen.Top + JOURNAL_PUT_MARGIN
        Dim intStandardBottom As Integer = tmpScreen.Top + tmpScreen.Height - JOURNAL_PUT_MARGIN

        Dim intPutLeft As Integer = 0
        Dim intPutTop As Integer = 0

        ' スペースが大きい方に配置する
        Dim bolLeft As Boolean = True
        Dim bolTop As Boolean = True

        If mCallOwner IsNot Nothing Then
            ' True when the free space left of the owner, plus a 5 pixel bias, is at least the
            ' space to its right. Example: work area 0 to 1920, owner Left 800, Width 400: 805 >=
            ' 720, so the journal goes to x = 10.
            bolLeft = ((mCallOwner.Left - tmpScreen.Left + 5) >= ((tmpScreen.Left + tmpScreen.Width) - (mCallOwner.Left + mCallOwner.Width)))
            bolTop = ((mCallOwner.Top - tmpScreen.Top + 5) >= ((tmpScreen.Top + tmpScreen.Height) - (mCallOwner.Top + mCallOwner.Height)))
        End If

        If bolLeft = True Then
            intPutLeft = intStandardLeft
        Else
            intPutLeft = intStandardRight - Me.Width
        End If

        If bolTop = True Then
            intPutTop = intStandardTop
        Else
            intPutTop = intStandardBottom - Me.Height
        End If

        SetDesktopLocation(intPutLeft, intPutTop)

        ' オーナーのフォームをジャーナルのフォームと被らないようにする
        If mCallOwner IsNot Nothing Then
            ' Journal bounds shrunk by JOURNAL_PUT_ONTOP_IGNORE on each side (the 40 is twice
            ' that). Example: journal at x 10 with width 300 gives an overlap area from 30 to 290.
            Dim overlap As Rectangle = New Rectangle(Me.Left + JOURNAL_PUT_ONTOP_IGNORE, Me.Top + JOURNAL_PUT_ONTOP_IGNORE, Me.Width - 40, Me.Height - 40)
            Dim calleeLocationLeft As Integer = 0
            Dim calleeLocationTop As Integer = 0
            ' Only the owner's left changes: it moves past the journal's far edge, kept inside the
            ' inset screen area, and its top stays. In the example above, an owner at 200 moves to
            ' 290.
            If overlap.IntersectsWith(mCallOwner.Bounds) = True Then
                calleeLocationLeft = mCallOwner.Left
                calleeLocationTop = mCallOwner.Top
                If bolLeft = True Then
                    If mCallOwner.Left < overlap.Left + overlap.Width Then
                        calleeLocationLeft = overlap.Left + overlap.Width
                        If calleeLocationLeft + mCallOwner.Width > intStandardRight Then
                            calleeLocationLeft = intStandardRight - mCallOwner.Width
                        End If
                    End If
                Else
                    If mCallOwner.Left + mCallOwner.Width > overlap.Left Then
                        calleeLocationLeft = overlap.Left - mCallOwner.Width
                        If calleeLocationLeft < intStandardLeft Then
                            calleeLocationLeft = intStandardLeft
                        End If
                    End If
                End If
                mCallOwner.SetDesktopLocation(calleeLocationLeft, calleeLocationTop)
            End If
        End If


    End Sub

    ''' <summary>
    ''' Stores the grab point in form coordinates; coordinates from a label get the label's offset
    ''' added, and the working area is cached for setDragMove's clamp.
    ''' </summary>
    Private Sub Journal_MouseDown(sender As Object, e As MouseEventArgs) Handles MyBase.MouseDown

        ' ドラッグは行われたか
        If mIsInitialize = False Then
            Return
        End If

        If e.Button <> Windows.Forms.MouseButtons.Left Then
            Return
        End If

        ' マウスダウン座標保持
        mFormMouseX = e.X
        mFormMouseY = e.Y

        ' ラベルにマウスダウンイベントが発生した場合の調整
        If TypeOf sender Is Label Then
            Dim sendLabel As Label = CType(sender, Label)
            mFormMouseX = mFormMouseX + sendLabel.Left
            mFormMouseY = mFormMouseY + sendLabel.Top
        End If

        ' スクリーン　Area
        mScreenArea = Screen.FromHandle(AppGlobal.BackRef.Handle).WorkingArea

    End Sub

    Private Sub Journal_MouseMove(sender As Object, e As MouseEventArgs) Handles MyBase.MouseMove

        ' Moves only while the left button is held.
        If e.Button <> Windows.Forms.MouseButtons.Left Then
            Return
        End If

        setDragMove(sender, e)

    End Sub

    Private Sub Journal_MouseUp(sender As Object, e As MouseEventArgs) Handles MyBase.MouseUp

        ' A left release applies the final position; the grab point and cached area are then
        ' cleared.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' 左クリックはドラッグは終了する
            setDragMove(sender, e)
        End If

        mFormMouseX = 0
        mFormMouseY = 0
        mScreenArea = Nothing

    End Sub

    ''' <summary>
    ''' Recomputes the form colors and copies them to every row label, because each label has its
    ''' own colors set at load.
    ''' </summary>
    Private Sub Background_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' 色の設定をする
        Call setColor()
        ' ラベルの色の設定をする
        For ii As Integer = 0 To mLabelName.Length - 1
            mLabelName(ii).BackColor = Me.BackColor
            mLabelName(ii).ForeColor = Me.ForeColor
            mLabelState(ii).BackColor = Me.BackColor
            mLabelState(ii).ForeColor = Me.ForeColor
            mLabelTime(ii).BackColor = Me.BackColor
            mLabelTime(ii).ForeColor = Me.ForeColor
        Next
    End Sub

    ''' <summary>
    ''' Clones look and size but not position or handlers, which Form_Load sets; the Font object is
    ''' shared, not copied.
    ''' </summary>
    Private Function copyLabel(ByRef lblSrc As Label) As Label
        Dim lblTarget As New Label()
        lblTarget.Font = lblSrc.Font
        lblTarget.BackColor = lblSrc.BackColor
        lblTarget.ForeColor = lblSrc.ForeColor
        lblTarget.Text = lblSrc.Text
        lblTarget.AutoSize = lblSrc.AutoSize
        lblTarget.Width = lblSrc.Size.Width
        lblTarget.Height = lblSrc.Size.Height
        lblTarget.Cursor = lblSrc.Cursor
        Return lblTarget
    End Function

    ''' <summary>
    ''' AutoSize is turned off before the size is set, so the cleared text does not shrink the
    ''' label.
    ''' </summary>
    Private Sub initializeLabel(ByRef lblTarget As Label, ByRef sizeLabel As Size)
        lblTarget.BackColor = Me.BackColor
        lblTarget.ForeColor = Me.ForeColor
        lblTarget.AutoSize = False
        lblTarget.Text = String.Empty
        lblTarget.Width = sizeLabel.Width
        lblTarget.Height = sizeLabel.Height
    End Sub

    Private Sub setColor()

        If (JOURNAL_BACK_COLOR <> Color.Empty And JOURNAL_FORE_COLOR <> Color.Empty) Then
            Me.BackColor = JOURNAL_BACK_COLOR
            Me.ForeColor = JOURNAL_FORE_COLOR
        Else
            Dim tmpAddColor As Integer
            ' Lift of 50 to 100 per channel, larger when the form's current background is darker.
            ' Example: brightness 0.4 gives 80; a background form at (100,150,200) then yields
            ' (180,230,255) after the 255 cap.
            tmpAddColor = COLOR_RGB_ADD + CInt(COLOR_RGB_ADD * (1 - Me.BackColor.GetBrightness()))
            Dim tmpR, tmpG, tmpB As Integer
            tmpR = AppGlobal.BackRef.BackColor.R
            tmpG = AppGlobal.BackRef.BackColor.G
            tmpB = AppGlobal.BackRef.BackColor.B
            tmpR = Math.Min(tmpR + tmpAddColor, 255)
            tmpG = Math.Min(tmpG + tmpAddColor, 255)
            tmpB = Math.Min(tmpB + tmpAddColor, 255)
            ' 背景色設定
            Me.BackColor = Color.FromArgb(tmpR, tmpG, tmpB)
            ' 文字色設定
            If Me.BackColor.GetBrightness < 0.5 Then
                ' The text color follows the new background's brightness so that it contrasts.
                Me.ForeColor = Color.FromArgb(COLOR_DARK_FORE)
            Else
                Me.ForeColor = Color.FromArgb(COLOR_LIHGT_FORE)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Turns the pointer into screen coordinates (label offset plus form position), clamps that
    ''' point inside the cached area, and moves the form so the grab point stays under it. Example:
    ''' form at (100,100), grab (50,10), pointer at form point (60,15): screen (160,115), new
    ''' position (110,105).
    ''' </summary>
    Private Sub setDragMove(ByRef sender As Object, ByRef e As MouseEventArgs)

        ' ドラッグは行われたか
        If mIsInitialize = False Then
            Return
        End If

        ' 現在のマウスポインタ座標
        Dim intPutX As Integer = e.X
        Dim intPutY As Integer = e.Y

        ' ラベルにマウスダウンイベントが発生した場合の調整
        If TypeOf sender Is Label Then
            Dim sendLabel As Label = CType(sender, Label)
            intPutX = intPutX + sendLabel.Left
            intPutY = intPutY + sendLabel.Top
        End If

        ' フォームのマウス座標を算出
        intPutX = intPutX + Me.Left
        intPutY = intPutY + Me.Top

        ' スクリーンサイズ調整
        intPutX = Math.Max(intPutX, mScreenArea.Left + SCREEN_PADDING)
        ' The pointer is clamped, not the form, so at least the grabbed point stays on screen.
        Dim ii As Integer = mScreenArea.Left + mScreenArea.Width - SCREEN_PADDING
        intPutX = Math.Min(intPutX, ii)

        ' スクリーンサイズ調整
        intPutY = Math.Max(intPutY, mScreenArea.Top + SCREEN_PADDING)
        Dim lngHeight As Integer = mScreenArea.Top + mScreenArea.Height - SCREEN_PADDING
        intPutY = Math.Min(intPutY, lngHeight)

        ' 移動座標を算出
        intPutX = intPutX - mFormMouseX
        intPutY = intPutY - mFormMouseY

        ' 移動処理
        Me.Left = intPutX
        Me.Top = intPutY

    End Sub

    ''' <summary>
    ''' Finds the clicked label's row in any column and raises VoterSelected with that row's key;
    ''' rows that were never filled have no key and raise nothing.
    ''' </summary>
    Private Sub Journal_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)

        ' インデックス取得
        Dim ii As Integer = Array.IndexOf(mLabelName, sender)

        If ii < 0 Then
            ii = Array.IndexOf(mLabelTime, sender)
            If ii < 0 Then
                ii = Array.IndexOf(mLabelState, sender)
            End If
        End If

        ' 選択可能かを判断する
        If ii >= 0 Then


            If mListKeys(ii) IsNot Nothing Then

                Dim ev As New JournalEventArgs()
                ev.PersonNumber = mListKeys(ii).PersonNumber
                ev.ListKindCode = mListKeys(ii).ListKindCode
                ev.ExecuteDay = mListKeys(ii).ExecuteDay
                RaiseEvent VoterSelected(Me, ev)

            End If

        End If


    End Sub

    ''' <summary>
    ''' Raised on double-click of a filled row, carrying that row's person number, list kind and
    ''' execution day.
    ''' </summary>
    Event VoterSelected(ByVal sender As Object, ByVal e As JournalEventArgs)

End Class

''' <summary>
''' Payload of VoterSelected, copied field by field from the clicked row's key.
''' </summary>
Public Class JournalEventArgs
    Inherits EventArgs

    Public PersonNumber As Long
    Public ListKindCode As String
    Public ExecuteDay As Date

End Class
