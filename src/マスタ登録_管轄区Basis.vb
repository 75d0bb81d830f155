' A base form for master-registration screens that edit jurisdiction data: polling districts,
' counting districts, constituencies, acceptance places, wards and common polling places. Each set
' is an ArrayList of row ArrayLists whose positions follow the Index* enums. On load it disables
' everything except the close button and finds the grid. On shown it either deep-copies the owning
' マスタ登録_管轄区 form's data or, when the form is itself a マスタ登録_管轄区, starts with empty lists, and it
' enables the form only if the overridable Initialize returns True. Grid edits move the state to
' Editing, and a successful DecisionData copies the lists back to the owner and marks the owner
' EditingChild, so that closing either form warns about unsaved work.
Option Explicit On
Public Class マスタ登録_管轄区Basis
    ' [Basis] 画面の状態 ------------------------------------------------------
    Protected Enum FormState As Byte
        ''' <summary>
        ''' Shown is fixed at 1, so Editing, EditingChild and ShownChanged take 2, 3 and 4;
        ''' Uninitiated (0) keeps the form disabled and skips the close-time prompts.
        ''' </summary>
        Uninitiated = 0
        Shown = 1
        Editing
        EditingChild
        ShownChanged
    End Enum

    ' [Basis] 選挙区データ列 --------------------------------------------------
    '  [コード, 選挙種別, 選挙区名称, 表示用コード, 検索時背景色]
    Protected Enum IndexConstituency As Integer
        選挙区コード
        選挙種別
        選挙区名
        表示用選挙区コード
        検索時背景色
    End Enum

    ' [Basis] 開票区データ列 --------------------------------------------------
    '  [コード, 名称, 略称, PDFパス, 検索時背景色]
    Protected Enum IndexCounting As Integer
        開票区コード
        開票区名
        開票区略称
        PDFPath
        検索時背景色
    End Enum

    ' [Basis] 投票区データ列 --------------------------------------------------
    '  [コード, 名称, 投票所名, 開設時間帯, 住所, 電話番号, FAX番号, 開票区コード, 指定投票区, 検索時背景色]
    Protected Enum IndexPolls As Integer
        投票区コード
        投票区名
        投票所名
        開設時間帯
        住所
        電話番号
        FAX番号
        開票区コード
        指定投票区
        検索時背景色
    End Enum

    ' [Basis] 行政区データ列 --------------------------------------------------
    '  [コード, 名称, 選挙管理委員長名, 検索時背景色]
    Protected Enum IndexWard As Integer
        行政区コード
        行政区名
        選挙管理委員長名
        検索時背景色
    End Enum

    ' [Basis] 共通投票所データリスト ----------------------------------------------------
    '  [コード, 名称, 背景色]
    Protected Enum IndexCommonPolls As Integer
        共通投票所コード
        共通投票所名
        背景色
    End Enum

    ' [Basis] 受付場所データリスト ----------------------------------------------------
    '  [コード, 名称, 背景色]
    Protected Enum IndexAccept As Integer
        受付場所コード
        受付場所名
        背景色
    End Enum

    ''' <summary>
    ''' Read and written directly inside this class; the State property exists so this code can also
    ''' set the state of the owner form.
    ''' </summary>
    Private mState As FormState
    ''' <summary>
    ''' Each list holds one ArrayList per row, with cells at the positions given by the matching
    ''' Index* enum. The lists are Nothing until the form is shown.
    ''' </summary>
    Protected Friend DataPolls As ArrayList
    Protected Friend DataCounting As ArrayList
    Protected Friend DataConstituency As ArrayList
    Protected Friend DataAccept As ArrayList
    Protected Friend DataWard As ArrayList
    Protected Friend DataCommonPolls As ArrayList
    ''' <summary>
    ''' Defaults are set in viewInitializeToLoad (1, or 3 for common polls) and replaced by the
    ''' owner's values when an owner exists.
    ''' </summary>
    Protected Friend CodeLengthPolls As Integer
    Protected Friend CodeLengthCounting As Integer
    Protected Friend CodeLengthConstituency As Integer
    Protected Friend CodeLengthAccept As Integer
    Protected Friend CodeLengthWard As Integer
    Protected Friend CodeLengthCommonPolls As Integer
    ''' <summary>
    ''' Taken from the owner by reference, not copied, and set to Nothing on close.
    ''' </summary>
    Protected Friend MstElectionKind() As CodeItemInteger
    ''' <summary>
    ''' Column counts of the Index* enums, computed in OnLoad; for example, IndexPolls has 10 names,
    ''' so IndexPollsLength becomes 10.
    ''' </summary>
    Protected IndexPollsLength As Integer
    Protected IndexCountingLength As Integer
    Protected IndexConstituencyLength As Integer
    Protected IndexAcceptLength As Integer
    Protected IndexWardLength As Integer
    Protected IndexCommonPollsLength As Integer
    ''' <summary>
    ''' The first ControlEditDataGrid among the form's direct child controls. Most view and error
    ''' routines assume it is present.
    ''' </summary>
    Private mDgvData As ControlEditDataGrid
    ''' <summary>
    ''' Set only when the owner form is a マスタ登録_管轄区; data is copied from it on show and back to it
    ''' on decision.
    ''' </summary>
    Private mDataOwner As マスタ登録_管轄区

    Public Sub New()
        MyBase.New()

        ' この呼び出しはデザイナーで必要です。
        Call Me.InitializeComponent()

    End Sub

    ''' <summary>
    ''' Protected so that BtnDecision_Click can mark the owner form as EditingChild through
    ''' mDataOwner.State.
    ''' </summary>
    Protected Property State() As FormState
        Get
            Return mState
        End Get
        Set(value As FormState)
            mState = value
        End Set
    End Property

    ''' <summary>
    ''' Override to validate and commit the grid into the Data lists. Returning False keeps the form
    ''' open in its current state, and the base always returns False.
    ''' </summary>
    Protected Overridable Function DecisionData() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Override to fill the grid from the Data lists. Only a True result moves the form from
    ''' Uninitiated to Shown and enables it.
    ''' </summary>
    Protected Overridable Function Initialize() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Detaches the grid handler added in viewInitializeToShown, empties this form's lists (the
    ''' owner's lists are separate copies) and drops references. DialogResult is OK only when a
    ''' decision succeeded (ShownChanged).
    ''' </summary>
    Protected Overrides Sub OnFormClosed(e As System.Windows.Forms.FormClosedEventArgs)
        If Not mDgvData Is Nothing Then
            RemoveHandler mDgvData.Editing, AddressOf Me.DgvData_Editing
        End If
        Call Me.clearData()
        Me.MstElectionKind = Nothing
        mDgvData = Nothing
        mDataOwner = Nothing
        Call Me.DisposeErrorBox()
        MyBase.OnFormClosed(e)
        If mState = FormState.ShownChanged Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Else
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If
        mState = FormState.Uninitiated
    End Sub

    ''' <summary>
    ''' Read-only users close without prompts. Editing asks before discarding the edits, and
    ''' EditingChild warns that child-screen changes are not yet saved. Answering no cancels the
    ''' close.
    ''' </summary>
    Protected Overrides Sub OnFormClosing(e As System.Windows.Forms.FormClosingEventArgs)
        If AppGlobal.User.IsLevelReader(False) = False Then
            Select Case mState
                Case FormState.Editing
                    If Me.ShowQuestionBox(Me, "編集した設定を破棄しますか？", False) = False Then
                        e.Cancel = True
                        Return
                    End If
                Case FormState.EditingChild
                    If Me.ShowQuestionBox(Me, "設定された管轄区の情報はまだ保存されていません。↓↓編集した設定を破棄しますか？", False, MessageIconKind.Warning) = False Then
                        e.Cancel = True
                        Return
                    End If
            End Select
        End If
        MyBase.OnFormClosing(e)
    End Sub

    ''' <summary>
    ''' The column counts and the grid lookup must happen before viewInitializeToLoad, which clears
    ''' and disables the grid it finds.
    ''' </summary>
    Protected Overrides Sub OnLoad(e As System.EventArgs)
        MyBase.OnLoad(e)
        Call Me.InitializeErrorBox(Me, AppGlobal.System)
        mDgvData = Nothing
        mDataOwner = Nothing
        IndexPollsLength = System.Enum.GetNames(GetType(IndexPolls)).Length
        IndexCountingLength = System.Enum.GetNames(GetType(IndexCounting)).Length
        IndexConstituencyLength = System.Enum.GetNames(GetType(IndexConstituency)).Length
        IndexAcceptLength = System.Enum.GetNames(GetType(IndexAccept)).Length
        IndexWardLength = System.Enum.GetNames(GetType(IndexWard)).Length
        IndexCommonPollsLength = System.Enum.GetNames(GetType(IndexCommonPolls)).Length
        Dim objControl As Control
        ' mDgvData was just set to Nothing, so the search always runs and stops at the first
        ' matching child control.
        If mDgvData Is Nothing Then
            For Each objControl In Me.Controls
                If TypeOf objControl Is ControlEditDataGrid Then
                    mDgvData = CType(objControl, ControlEditDataGrid)
                    Exit For
                End If
            Next
        End If
        Call Me.viewInitializeToLoad(True)
    End Sub

    ''' <summary>
    ''' Data loading waits until Shown because it depends on Owner, and it then calls the subclass
    ''' Initialize.
    ''' </summary>
    Protected Overrides Sub OnShown(e As System.EventArgs)
        MyBase.OnShown(e)
        Call Me.viewInitializeToShown(True)
    End Sub

    Private Sub BtnClose_Click(sender As System.Object, e As System.EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' When nothing was edited, the button just closes the form. Otherwise the form is disabled
    ''' with a wait cursor around DecisionData. On success the lists are deep-copied to the owner,
    ''' the owner becomes EditingChild unless it is still Uninitiated, this form becomes
    ''' ShownChanged (closing with OK), and the grid edit flag resets. On failure the form stays
    ''' open.
    ''' </summary>
    Private Sub BtnDecision_Click(sender As System.Object, e As System.EventArgs) Handles BtnDecision.Click
        If mState = FormState.Editing Or mState = FormState.EditingChild Then
            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor
            Dim bOK As Boolean = Me.DecisionData()
            If bOK = True Then
                If Not mDataOwner Is Nothing Then
                    mDataOwner.DataPolls = Me.CopyDataList(Me.DataPolls)
                    mDataOwner.DataCounting = Me.CopyDataList(Me.DataCounting)
                    mDataOwner.DataConstituency = Me.CopyDataList(Me.DataConstituency)
                    mDataOwner.DataAccept = Me.CopyDataList(Me.DataAccept)
                    mDataOwner.DataWard = Me.CopyDataList(Me.DataWard)
                    mDataOwner.DataCommonPolls = Me.CopyDataList(Me.DataCommonPolls)
                    If mDataOwner.State <> FormState.Uninitiated Then
                        mDataOwner.State = FormState.EditingChild
                    End If
                End If
                mState = FormState.ShownChanged
                mDgvData.IsEdit = False
            End If
            Me.Cursor = Cursors.Default
            Me.Enabled = True
            If bOK = False Then
                Return
            End If
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' EditingChild is kept rather than lowered to Editing, so the stronger unsaved-child warning
    ''' still applies on close.
    ''' </summary>
    Private Sub DgvData_Editing(sender As Object, e As EventArgs)
        If mState <> FormState.EditingChild Then
            mState = FormState.Editing
        End If
    End Sub

    ''' <summary>
    ''' Builds a new outer list and new row lists, so neither side shares row objects. Color,
    ''' Boolean, ElectionKind and Integer cells keep their type, and every other cell is stored as
    ''' its ToString text. lstSrc, each row and each cell must not be Nothing.
    ''' </summary>
    Protected Function CopyDataList(ByRef lstSrc As ArrayList) As ArrayList
        Dim CopyLst As New ArrayList
        Dim objSrcRow As ArrayList
        Dim objDestRow As ArrayList
        Dim intNum As Integer
        For intNum = 0 To lstSrc.Count - 1
            objSrcRow = CType(lstSrc.Item(intNum), ArrayList)
            objDestRow = New ArrayList(objSrcRow.Count)
            Dim intRow As Integer
            For intRow = 0 To objSrcRow.Count - 1
                If TypeOf objSrcRow(intRow) Is System.Drawing.Color Then
                    objDestRow.Add(CType(objSrcRow(intRow), System.Drawing.Color))
                ElseIf TypeOf objSrcRow(intRow) Is Boolean Then
                    objDestRow.Add(CType(objSrcRow(intRow), Boolean))
                ElseIf TypeOf objSrcRow(intRow) Is ElectionKind Then
                    objDestRow.Add(CType(CType(objSrcRow(intRow), Integer), ElectionKind))
                ElseIf TypeOf objSrcRow(intRow) Is Integer Then
                    objDestRow.Add(CType(objSrcRow(intRow), Integer))
                Else
                    objDestRow.Add(objSrcRow(intRow).ToString())
                End If
            Next
            CopyLst.Add(objDestRow)
        Next
        Return CopyLst
    End Function

    ''' <summary>
    ''' The -1 fallback lies outside 0 to &amp;HFFFFFF and yields Color.Empty. In-range values get a
    ''' full alpha byte: &amp;H00FF00 plus &amp;HFF000000 gives &amp;HFF00FF00, opaque green, and 0
    ''' gives opaque black.
    ''' </summary>
    Protected Function GetColor(ByRef objValue As Object) As Color
        Dim intKey As Integer = Me.GetInteger(objValue, -1)
        If (0 <= intKey And intKey <= &HFFFFFF) Then
            Return System.Drawing.Color.FromArgb(&HFF000000 + intKey)
        End If
        Return System.Drawing.Color.Empty
    End Function

    ''' <summary>
    ''' GetInteger is called outside the Try, so its own exceptions propagate; only an exception
    ''' from the cast to ElectionKind falls back to NONE.
    ''' </summary>
    Protected Function GetElectionKind(ByRef objValue As Object) As ElectionKind
        Dim intKey As Integer = Me.GetInteger(objValue)
        Try
            Return CType(intKey, ElectionKind)
        Catch objException As Exception
            Return ElectionKind.NONE
        End Try
    End Function

    ''' <summary>
    ''' Prefers the polling place name (投票所名) and falls back to the district name (投票区名) when that
    ''' is blank after trimming. Both cells must be Strings.
    ''' </summary>
    Protected Function GetNamePolls(ByRef dataPolls As ArrayList) As String
        Dim strName As String = CType(dataPolls(IndexPolls.投票所名), String).Trim
        If String.IsNullOrEmpty(strName) Then
            strName = CType(dataPolls(IndexPolls.投票区名), String).Trim
        End If
        Return strName
    End Function

    ''' <summary>
    ''' Uses the trimmed abbreviation (開票区略称) if present, otherwise the first three characters of
    ''' the name (開票区名): "ABCDE" gives "ABC", and names of three or fewer characters are kept whole.
    ''' </summary>
    Protected Function GetShortNameCounting(ByRef dataCounting As ArrayList) As String
        Dim strName As String = CType(dataCounting(IndexCounting.開票区略称), String).Trim
        If String.IsNullOrEmpty(strName) Then
            strName = CType(dataCounting(IndexCounting.開票区名), String).Trim
            If strName.Length > 3 Then
                strName = strName.Substring(0, 3)
            End If
        End If
        Return strName
    End Function

    ''' <summary>
    ''' Same as the four-argument overload, selecting the cell in the column that is named in the
    ''' message.
    ''' </summary>
    Protected Sub InputError(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strMessage As String)
        Call InputError(intRow, intCol, strMessage, intCol)
    End Sub

    ''' <summary>
    ''' Each "#" in the message is replaced by the header of column intCol. The selected cell's text
    ''' is appended in brackets when it is a non-empty String, the message is shown, and that cell
    ''' becomes current. For example, "# is required" with header "Name" and cell "abc" shows "# is
    ''' required" as "Name is required[abc]".
    ''' </summary>
    Protected Sub InputError(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strMessage As String, ByRef intSelectCol As Integer)
        Dim objCell As DataGridViewCell = Me.mDgvData.Rows.Item(intRow).Cells(intSelectCol)
        Dim strCell As String = Nothing
        Dim strGuide As String
        If objCell.Value IsNot Nothing AndAlso TypeOf objCell.Value Is String Then
            strCell = CType(objCell.Value, String)
        End If
        strGuide = strMessage.Replace("#", Me.mDgvData.Columns.Item(intCol).HeaderText)
        If Not String.IsNullOrEmpty(strCell) Then
            strGuide = strGuide + "[" + strCell + "]"
        End If
        Call Me.ShowInformationBox(Me, strGuide)
        Me.mDgvData.CurrentCell = objCell
    End Sub

    ''' <summary>
    ''' Reloads without form events. Passing False clears the existing data and avoids adding a
    ''' second Editing handler.
    ''' </summary>
    Protected Sub ViewInitialize()
        Call Me.viewInitializeToLoad(False)
        Call Me.viewInitializeToShown(False)
    End Sub

    ''' <summary>
    ''' Empties each row and each list before releasing them. Any other holder of these same list
    ''' objects would see them empty, but the owner's lists are separate copies.
    ''' </summary>
    Private Sub clearData()
        Dim intRow As Integer
        If Not Me.DataPolls Is Nothing Then
            For intRow = 0 To Me.DataPolls.Count - 1
                If Not Me.DataPolls(intRow) Is Nothing Then
                    CType(Me.DataPolls(intRow), ArrayList).Clear()
                End If
            Next
            Me.DataPolls.Clear()
        End If
        If Not Me.DataCounting Is Nothing Then
            For intRow = 0 To Me.DataCounting.Count - 1
                If Not Me.DataCounting(intRow) Is Nothing Then
                    CType(Me.DataCounting(intRow), ArrayList).Clear()
                End If
            Next
            Me.DataCounting.Clear()
        End If
        If Not Me.DataConstituency Is Nothing Then
            For intRow = 0 To Me.DataConstituency.Count - 1
                If Not Me.DataConstituency(intRow) Is Nothing Then
                    CType(Me.DataConstituency(intRow), ArrayList).Clear()
                End If
            Next
            Me.DataConstituency.Clear()
        End If
        If Not Me.DataAccept Is Nothing Then
            For intRow = 0 To Me.DataAccept.Count - 1
                If Not Me.DataAccept(intRow) Is Nothing Then
                    CType(Me.DataAccept(intRow), ArrayList).Clear()
                End If
            Next
            Me.DataAccept.Clear()
        End If
        If Not Me.DataWard Is Nothing Then
            For intRow = 0 To Me.DataWard.Count - 1
                If Not Me.DataWard(intRow) Is Nothing Then
                    CType(Me.DataWard(intRow), ArrayList).Clear()
                End If
            Next
            Me.DataWard.Clear()
        End If
        If Not Me.DataCommonPolls Is Nothing Then
            For intRow = 0 To Me.DataCommonPolls.Count - 1
                If Not Me.DataCommonPolls(intRow) Is Nothing Then
                    CType(Me.DataCommonPolls(intRow), ArrayList).Clear()
                End If
            Next
            Me.DataCommonPolls.Clear()
        End If
        Me.DataPolls = Nothing
        Me.DataCounting = Nothing
        Me.DataConstituency = Nothing
        Me.DataAccept = Nothing
        Me.DataWard = Nothing
        Me.DataCommonPolls = Nothing
    End Sub

    ''' <summary>
    ''' On the first load the lists are still Nothing, so clearData is skipped. Every direct child
    ''' control except BtnClose is disabled until viewInitializeToShown succeeds.
    ''' </summary>
    Private Sub viewInitializeToLoad(ByRef isFormLoad As Boolean)

        mState = FormState.Uninitiated

        If isFormLoad = False Then
            Call Me.clearData()
        End If

        Me.DataPolls = Nothing
        Me.DataCounting = Nothing
        Me.DataConstituency = Nothing
        Me.DataAccept = Nothing
        Me.DataWard = Nothing
        Me.DataCommonPolls = Nothing
        Me.CodeLengthPolls = 1
        Me.CodeLengthCounting = 1
        Me.CodeLengthConstituency = 1
        Me.CodeLengthAccept = 1
        Me.CodeLengthWard = 1
        Me.CodeLengthCommonPolls = 3
        Dim objControl As Control
        For Each objControl In Me.Controls
            objControl.Enabled = objControl.Equals(Me.BtnClose)
        Next
        If Not Me.mDgvData Is Nothing Then
            Me.mDgvData.ScrollBars = ScrollBars.None
            Me.mDgvData.Rows.Clear()
            Me.mDgvData.Enabled = False
        End If
        Me.Cursor = Cursors.WaitCursor
    End Sub

    ''' <summary>
    ''' Nothing is loaded without the grid, and the state then stays Uninitiated. A form that is
    ''' neither owned by a マスタ登録_管轄区 nor one itself also stays Uninitiated and disabled except for
    ''' Close.
    ''' </summary>
    Protected Sub viewInitializeToShown(ByRef isFormShown As Boolean)
        If Not mDgvData Is Nothing Then
            If Not Me.Owner Is Nothing AndAlso TypeOf Me.Owner Is マスタ登録_管轄区 Then
                mDataOwner = CType(Me.Owner, マスタ登録_管轄区)
            End If
            If Not mDataOwner Is Nothing Or TypeOf Me Is マスタ登録_管轄区 Then
                If Not mDataOwner Is Nothing Then
                    Me.DataPolls = Me.CopyDataList(mDataOwner.DataPolls)
                    Me.DataCounting = Me.CopyDataList(mDataOwner.DataCounting)
                    Me.DataConstituency = Me.CopyDataList(mDataOwner.DataConstituency)
                    Me.DataAccept = Me.CopyDataList(mDataOwner.DataAccept)
                    Me.DataWard = Me.CopyDataList(mDataOwner.DataWard)
                    Me.DataCommonPolls = Me.CopyDataList(mDataOwner.DataCommonPolls)
                    Me.CodeLengthPolls = mDataOwner.CodeLengthPolls
                    Me.CodeLengthCounting = mDataOwner.CodeLengthCounting
                    Me.CodeLengthConstituency = mDataOwner.CodeLengthConstituency
                    Me.CodeLengthAccept = mDataOwner.CodeLengthAccept
                    Me.CodeLengthWard = mDataOwner.CodeLengthWard
                    Me.CodeLengthCommonPolls = mDataOwner.CodeLengthCommonPolls
                    Me.MstElectionKind = mDataOwner.MstElectionKind
                Else
                    Me.DataPolls = New ArrayList
                    Me.DataCounting = New ArrayList
                    Me.DataConstituency = New ArrayList
                    Me.DataAccept = New ArrayList
                    Me.DataWard = New ArrayList
                    Me.DataCommonPolls = New ArrayList
                    Me.MstElectionKind = Nothing
                End If
                If Me.Initialize = True Then
                    mState = FormState.Shown
                End If
            End If
        End If
        ' The handler is added only from OnShown, which pairs it with the single RemoveHandler in
        ' OnFormClosed.
        If Not mState = FormState.Uninitiated Then
            Me.mDgvData.IsEdit = False
            Me.mDgvData.ScrollBars = ScrollBars.Both
            Me.mDgvData.Enabled = True
            If isFormShown Then
                AddHandler mDgvData.Editing, AddressOf Me.DgvData_Editing
            End If
        End If
        If Not mState = FormState.Uninitiated Then
            mDgvData.Enabled = True
            ' The decision button stays disabled for read-only users, so they can only view and
            ' close.
            Me.BtnDecision.Enabled = (Not AppGlobal.User.IsLevelReader(False))
            Me.BtnClose.Enabled = True
        End If
        Me.Cursor = Cursors.Default
    End Sub

End Class
