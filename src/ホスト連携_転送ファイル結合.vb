' Joins several transfer files from one folder into a single destination file. Shown lists the
' files that share _転送ファイル's extension and proposes a destination name. cmd実行_Click checks the
' selection and the destination, copies the settings into an stPara, and starts bgWorker. On the
' worker thread, do結合 copies the first selected file to the destination, opens it with Cテキスト作成,
' and passes every row of each further file through doReadWrite. Progress and the final stResult
' come back to the UI through the worker events. Option Compare Text makes the string comparisons
' here, such as the extension Select Case and the path equality checks, ignore case.
Option Compare Text
Imports System.IO
Imports System.ComponentModel

Partial Public Class ホスト連携_転送ファイル結合

    ''' <summary>
    ''' The caller sets these Friend settings before the form is shown; cmd実行_Click copies them into
    ''' stPara, so the worker thread reads only that copy.
    ''' </summary>
    Friend _文字コード As Cテキストベース.EncodingEnum
    Friend _ファイル形式 As enmファイル形式
    Friend _Is改行あり As Boolean
    Friend _文字数 As Integer
    ''' <summary>
    ''' Its folder becomes the initial source folder, its extension filters the file list and picks
    ''' the default save filter, and its name gives the default destination name.
    ''' </summary>
    Friend _転送ファイル As String


    ''' <summary>
    ''' The first four values match the order of sub-items that showFiles adds for each list row.
    ''' </summary>
    Private Enum enmCol
        ファイル名 = 0
        更新日時 = 1
        種類 = 2
        サイズ = 3
        表示開始列 = 0
        表示終了列 = 3
    End Enum

    ''' <summary>
    ''' Sent as the ProgressPercentage of ReportProgress and cast back in ProgressChanged; do結合
    ''' sends 0 for main and 2, which showProcessState's Case Else routes to the detail label.
    ''' </summary>
    Private Enum enmProcessKind
        main = 0
        detail = 1
    End Enum
    Friend Enum enmファイル形式
        CSV
        固定長
    End Enum
    Private Enum enm改行有無
        なし
        あり
    End Enum

    Private Enum stEndStatus
        OK
        Canceled
        NG
    End Enum
    ''' <summary>
    ''' Tracks how a merge step ended; once an error is recorded, the status reports NG and LastStep
    ''' stops changing, so the step that failed is the one shown to the user.
    ''' </summary>
    Private Structure stResult
        Private _EndStatus As stEndStatus
        Friend ex As Exception
        Friend Message As String
        Private _LastStep As String

        ''' <summary>
        ''' The setter only records while EndStatus is OK: if ex is set during "結合元ファイルのRead", a
        ''' later assignment of "…Close" is ignored.
        ''' </summary>
        Friend Property LastStep As String
            Get
                Return _LastStep
            End Get
            Set(value As String)
                If EndStatus = stEndStatus.OK Then
                    _LastStep = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' An explicitly set non-OK status wins; otherwise any Message or ex turns the status into
        ''' NG, so code only needs to fill one of those to signal failure.
        ''' </summary>
        Friend Property EndStatus As stEndStatus
            Get
                If _EndStatus <> stEndStatus.OK Then
                    Return _EndStatus
                End If
                If Not IsNothing(Message) OrElse Not IsNothing(ex) Then
                    Return stEndStatus.NG
                End If
                Return _EndStatus
            End Get
            Set(value As stEndStatus)
                _EndStatus = value
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Settings plus the source and destination paths, passed as the RunWorkerAsync argument so the
    ''' worker needs nothing from the form's controls.
    ''' </summary>
    Private Structure stPara
        Dim ファイル形式 As enmファイル形式
        Dim Is改行あり As Boolean
        Dim 文字コード As Cテキストベース.EncodingEnum
        Dim 文字数 As Integer
        Dim FilesSrc As List(Of String)
        Dim FileDest As String
        Dim エラーメッセージ As String
    End Structure

    ''' <summary>
    ''' clearError resets both text boxes to 正常背景色; the validation code marks a failing destination
    ''' with エラー背景色.
    ''' </summary>
    Private エラー背景色 As Color = Color.Red
    Private 警告背景色 As Color = Color.Yellow
    Private 正常背景色 As Color = Color.Empty

    Private listViewItemSorter As ListViewItemComparer

    ' 前回処理からの経過時間記録
    Dim mTime As String = ""
    Private Sub saveTime(ByRef pTime As String, ByVal pStep As String)
    End Sub


    Private Sub ホスト連携_転送ファイル結合_Click(sender As Object, e As EventArgs) Handles Me.Click

    End Sub
    ''' <summary>
    ''' Controls stay disabled until Shown has filled in the source folder and the file list.
    ''' </summary>
    Private Sub ホスト連携_転送ファイル結合_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' エラー表示初期化
        InitializeErrorBox(Me, AppGlobal.System)

        enableOperation(False)
        Me.一覧クリア()

        Me.showProcessState(enmProcessKind.main)

    End Sub

    ''' <summary>
    ''' Tag keeps the folder that was last listed, so txt結合元_Validated can tell whether the typed
    ''' text really changed.
    ''' </summary>
    Private Sub ホスト連携_転送ファイル結合_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        Dim bl編集開始 As Boolean = False

        Dim fld As String = System.IO.Path.GetDirectoryName(Me._転送ファイル)
        Me.txt結合元.Text = fld
        Me.txt結合元.Tag = fld
        Me.showFiles(fld)


        ' Example: for C:\x\a.dat the proposed destination is C:\x\a_結合.dat.
        Dim strファイル名 As String = System.IO.Path.GetFileNameWithoutExtension(Me._転送ファイル) & "_結合" & IO.Path.GetExtension(Me._転送ファイル)
        Me.txt結合後.Text = IO.Path.Combine(fld, strファイル名)

        enableOperation(True)
        Me.txt結合元.Select()
    End Sub

    Private Sub cmd戻る_Click(sender As Object, e As EventArgs) Handles cmd戻る.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The folder dialog starts from the current text; only a confirmed choice updates Text, Tag
    ''' and the list together.
    ''' </summary>
    Private Sub cmd参照src_Click(sender As Object, e As EventArgs) Handles cmd参照src.Click

        Const pstrダイアログタイトル As String = "結合する転送ファイルが格納されているフォルダを指定してください"


        Dim objFiler As New Cファイルダイアログ()
        Dim strDir As String = ""

        If Me.txt結合元.Text.Trim <> "" Then
            strDir = Me.txt結合元.Text.Trim
        End If

        With objFiler
            .ダイアログタイトル = pstrダイアログタイトル
            If .フォルダ選択(strDir) Then
                Me.txt結合元.Text = strDir
                Me.txt結合元.Tag = strDir
                Me.showFiles(strDir)
            End If
        End With
    End Sub


    ''' <summary>
    ''' If the save dialog is cancelled, the destination text stays as it was; an error box appears
    ''' only when the dialog reports error text.
    ''' </summary>
    Private Sub cmd参照dst_Click(sender As Object, e As EventArgs) Handles cmd参照dst.Click

        Const pstrダイアログタイトル As String = "結合後のファイルを指定してください"
        Const pstrフィルター As String = "ＤＡＴファイル(*.dat)|*.dat|ＣＳＶファイル(*.csv)|*.csv|" & _
                                         "テキストファイル(*.txt)|*.txt|" & _
                                         "すべてのファイル(*.*)|*.*"

        Dim filePath As String = ""

        Dim objFiler As New Cファイルダイアログ()
        Dim strDir As String = ""
        If Me.txt結合後.Text.Trim <> "" Then
            strDir = Path.GetDirectoryName(Me.txt結合後.Text.Trim)
        End If

        With objFiler
            .ダイアログタイトル = pstrダイアログタイトル
            .フィルター = pstrフィルター
            ' The 1-based filter index comes from the transfer file's extension without its dot:
            ' dat→1, csv→2, txt→3, anything else→4 (all files). Because of Option Compare Text,
            ' "DAT" also gives 1.
            Dim s拡張子 As String = Path.GetExtension(Me._転送ファイル).Replace(".", "")
            Dim n As Integer
            Select Case s拡張子
                Case "dat"
                    n = 1
                Case "csv"
                    n = 2
                Case "txt"
                    n = 3
                Case Else
                    n = 4
            End Select
            .フィルターデフォルトNo = n
            ' Starts in the current destination's folder; GetDirectoryName of a bare file name
            ' gives an empty start folder.
            If .ファイル保存(strDir, filePath) Then
                Me.txt結合後.Text = filePath
            Else
                If .strエラー情報 <> "" Then
                    Me.ShowErrorBox(AppGlobal.User, "ファイル指定時にエラーが発生しました" & vbNewLine & "(" & .strエラー情報 & ")")
                End If

            End If
        End With
    End Sub

    ''' <summary>
    ''' Reloads the list only when the trimmed text differs from the folder that was last listed;
    ''' this depends on Shown having set Tag first.
    ''' </summary>
    Private Sub txt結合元_Validated(sender As Object, e As EventArgs) Handles txt結合元.Validated
        If Me.txt結合元.Tag.ToString <> Me.txt結合元.Text.Trim Then
            Me.txt結合元.Tag = Me.txt結合元.Text.Trim
            Me.showFiles(Me.txt結合元.Text.Trim)
        End If
    End Sub

    Private Sub 一覧クリア()
        Me.lvFiles.Items.Clear()
    End Sub
    ''' <summary>
    ''' Rebuilds the list from the top level of pFolder. A folder that does not exist leaves the
    ''' list empty, but the sorter is still installed.
    ''' </summary>
    Private Sub showFiles(ByVal pFolder As String)


        Me.lvFiles.Items.Clear()
        Me.lvFiles.FullRowSelect = True
        Me.lvFiles.HideSelection = False
        If Directory.Exists(pFolder) Then
            Dim s拡張子 As String = IO.Path.GetExtension(Me._転送ファイル)
            ' Example: extension ".dat" turns "*" into the search pattern "*.dat".
            Dim sFilter As String = Path.ChangeExtension("*", s拡張子)
            Dim files As String() = Directory.GetFiles(pFolder, sFilter, SearchOption.TopDirectoryOnly)

            For g As Integer = 0 To files.Length - 1
                Dim fi As finfo = Me.getFileInfo(files(g))
                Dim itm As String() = {fi.name, fi.updatedate, fi.kind, _
                                fi.size}
                Me.lvFiles.Items.Add(New ListViewItem(itm))
            Next

        End If
        ' The default order is column 1 descending, so the newest files come first. The
        ' zero-padded yyyy/MM/dd HH:mm text sorts correctly as a string.
        Me.setLvSorter()
        Me.doSort(1, SortOrder.Descending)

    End Sub

    ''' <summary>
    ''' Display strings for one list row, built from a FileInfo.
    ''' </summary>
    Private Class finfo
        Friend name As String
        Friend updatedate As String
        Friend kind As String
        Friend size As String

        Friend Sub New(ByVal pFi As FileInfo)
            name = pFi.Name
            updatedate = pFi.LastWriteTime.ToString("yyyy/MM/dd HH:mm")
            ' Size is rounded up to whole KB: 1500 bytes → 1.46 → "2 KB", and an empty file shows
            ' "0 KB". The type column turns ".dat" into "DAT ﾌｧｲﾙ".
            size = Math.Ceiling(pFi.Length / 1024).ToString("#,0 KB")
            kind = (StrConv(pFi.Extension.Replace(".", ""), VbStrConv.Uppercase)) & " ﾌｧｲﾙ"

        End Sub
    End Class
    Private Function getFileInfo(ByVal pPathFile As String) As finfo
        Dim fi As New FileInfo(pPathFile)
        Dim inf As New finfo(fi)
        Return inf
    End Function

    ''' <summary>
    ''' Replaces the comparer on each listing, so its column and order start fresh every time.
    ''' </summary>
    Private Sub setLvSorter()

        ' Create an instance of a ListView column sorter and assign it 
        ' to the ListView control.
        listViewItemSorter = New ListViewItemComparer()
        With Me.listViewItemSorter
            ' Compare modes by column index; only the fourth (サイズ) column is compared as Integer.
            .ColumnModes = New ListViewItemComparer.ComparerMode() {ListViewItemComparer.ComparerMode.String, _
                                    ListViewItemComparer.ComparerMode.String, _
                                    ListViewItemComparer.ComparerMode.String, _
                                    ListViewItemComparer.ComparerMode.Integer}

        End With
        Me.lvFiles.ListViewItemSorter = listViewItemSorter

    End Sub

    ''' <summary>
    ''' SortOrder.None keeps the comparer's current Order, so a column click sets only the column
    ''' and leaves any change of order to ListViewItemComparer.
    ''' </summary>
    Private Sub doSort(ByVal pCol As Integer, Optional ByVal pSortOrder As SortOrder = SortOrder.None)

        listViewItemSorter.Column = pCol
        If pSortOrder <> SortOrder.None Then
            listViewItemSorter.Order = pSortOrder
        End If

        ' Perform the sort with these new sort options.
        Me.lvFiles.Sort()
    End Sub

    ''' <summary>
    ''' Sorting changes the list order, and that order is the order in which getSelectedFiles
    ''' returns the files to merge.
    ''' </summary>
    Private Sub lvFiles_ColumnClick(sender As Object, e As System.Windows.Forms.ColumnClickEventArgs) Handles lvFiles.ColumnClick
        doSort(e.Column)
    End Sub

    Private Sub cmdCan_Click(sender As Object, e As EventArgs) Handles cmdCan.Click


    End Sub

    ''' <summary>
    ''' Checks run in this order: at least two files selected, then the destination input, then that
    ''' the destination is not one of the sources, then the overwrite question. Any error stops
    ''' before the final confirmation and before the background work starts.
    ''' </summary>
    Private Sub cmd実行_Click(sender As Object, e As EventArgs) Handles cmd実行.Click


        Dim strMsg As String = String.Empty
        Dim sError As String = String.Empty
        Dim b特定セキュリティレベル労務Aのみ As Boolean = False
        Dim b既登録ファイル存在_取込先 As Boolean = False


        ' 結合先のファイルが既に存在する場合置き換えの確認をする
        Dim strファイル_結合先 As String = Me.txt結合後.Text.Trim


        ' Clears earlier red markings so that only the errors of this attempt show.
        clearError()
        Dim pFiles As List(Of String) = Me.getSelectedFiles(sError)

        If sError.Length = 0 Then
            If Me.入力チェック_結合先(sError) Then
                ' Full paths are compared so that different spellings of one file still match:
                ' C:\x\.\a.dat and C:\x\a.dat both become C:\x\a.dat.
                If pFiles.Exists(Function(f) Path.GetFullPath(f) = Path.GetFullPath(strファイル_結合先)) Then
                    sError = "結合後のファイルに結合元のファイルは指定できません。"
                    Me.txt結合後.Select()
                    Me.txt結合後.BackColor = エラー背景色
                ElseIf File.Exists(strファイル_結合先) Then
                    strMsg = "「結合後の転送ファイル」に指定されているファイルが既に存在します。"
                    strMsg &= vbNewLine & "置き換えてよろしいですか？"
                    ' Declining to replace the existing file ends the click silently, with no
                    ' error box.
                    b既登録ファイル存在_取込先 = Not Me.ShowQuestionBox(Me, strMsg, False)
                End If
            End If
        End If
        ' An error message takes priority; the silent exit after a declined overwrite is checked
        ' only when there is no error.
        If sError.Length <> 0 Then
            Me.ShowErrorBox(AppGlobal.User, sError)
            Exit Sub
        ElseIf b既登録ファイル存在_取込先 Then
            Exit Sub
        End If

        strMsg = "結合処理を開始します。" & vbNewLine & "よろしいですか？"

        If Not Me.ShowQuestionBox(Me, strMsg, True) Then Exit Sub
        Dim para As New stPara()
        para.ファイル形式 = _ファイル形式
        para.Is改行あり = _Is改行あり
        para.文字コード = _文字コード
        para.文字数 = _文字数

        ' 実行

        para.FilesSrc = pFiles
        para.FileDest = strファイル_結合先
        Me.startAsync(para)

    End Sub

    Private Sub clearError()

        Me.txt結合元.BackColor = 正常背景色
        Me.txt結合後.BackColor = 正常背景色
    End Sub

    ''' <summary>
    ''' Returns full paths in list order; fewer than two selected items yields an empty list and
    ''' sets the message instead.
    ''' </summary>
    Private Function getSelectedFiles(ByRef pメッセージ As String) As List(Of String)

        Dim L As New List(Of String)
        ' A single selection fails as well, because merging needs a base file plus at least one
        ' file to append.
        If Me.lvFiles.SelectedItems.Count <= 1 Then
            pメッセージ = "結合するファイルを二つ以上選択してください。"
            Return L
        End If

        For Each itm As ListViewItem In Me.lvFiles.SelectedItems

            ' The path is built from the folder text box and the name column (sub-item 0).
            L.Add(Path.Combine(Me.txt結合元.Text.Trim, itm.SubItems(0).Text))

        Next
        Return L

    End Function

    ''' <summary>
    ''' Rejects an empty destination, a path that is an existing folder, or a parent folder that
    ''' does not exist. Each failure focuses the destination box and colours it red.
    ''' </summary>
    Private Function 入力チェック_結合先(ByRef pメッセージ As String) As Boolean

        Dim strファイル_src As String = Me.txt結合後.Text.Trim

        If strファイル_src.Length = 0 Then
            pメッセージ = "結合後のファイルを入力してください。"
            Me.txt結合後.Select()
            Me.txt結合後.BackColor = エラー背景色
            Return False
        End If
        If Directory.Exists(strファイル_src) Then
            pメッセージ = "結合後のファイル名を入力してください。"
            Me.txt結合後.Select()
            Me.txt結合後.BackColor = エラー背景色
            Return False
        End If
        ' A bare name such as "a.dat" gives an empty folder, and Directory.Exists("") is False, so
        ' it is rejected.
        Dim strフォルダ_src As String = Path.GetDirectoryName(strファイル_src)
        If Not Directory.Exists(strフォルダ_src) Then
            pメッセージ = "結合後のファイルのフォルダが存在しません。"
            Me.txt結合後.Select()
            Me.txt結合後.BackColor = エラー背景色
            Return False
        End If
        Return True

    End Function


    ''' <summary>
    ''' Disables the controls and shows a wait cursor; only RunWorkerCompleted turns them back on.
    ''' </summary>
    Private Sub startAsync(ByVal pPara As stPara)

        ' A second start while a merge is running is ignored.
        If bgWorker.IsBusy Then Exit Sub

        ' ビジー カーソルを表示する 
        Me.Cursor = Cursors.WaitCursor
        enableOperation(False)

        bgWorker.WorkerReportsProgress = True

        ' 非同期処理を実行する
        bgWorker.RunWorkerAsync(pPara)
    End Sub
    ''' <summary>
    ''' Runs on the worker thread and returns the stResult through e.Result. e.Cancel is set only
    ''' for a Canceled status, and the completed handler checks Cancelled before it reads Result.
    ''' </summary>
    Private Sub BackgroundWorker_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles bgWorker.DoWork


        ' DoWorkイベントハンドラが別スレッドで実行される

        ' BackgroundWorkerオブジェクトを取得する
        Dim bgWorker As BackgroundWorker = CType(sender, BackgroundWorker)

        ' 引数を取得する
        Dim para As stPara = CType(e.Argument, stPara)

        ' 非同期処理を実行する
        Dim result As stResult = do結合(para, bgWorker)

        ' キャンセルされたかどうか設定する
        e.Cancel = (result.EndStatus = stEndStatus.Canceled)
        ' 結果を設定する
        e.Result = result

    End Sub

    ''' <summary>
    ''' Runs on the UI thread: ProgressPercentage carries the enmProcessKind and UserState carries
    ''' the text.
    ''' </summary>
    Private Sub BackgroundWorker_ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs) Handles bgWorker.ProgressChanged

        ' 通常処理スレッドなのでフォームから直接プロパティを参照できる
        Me.showProcessState(CType(e.ProgressPercentage, enmProcessKind), e.UserState.ToString)

    End Sub

    ''' <summary>
    ''' Handles three outcomes: an exception that escaped DoWork, cancellation, or the stResult.
    ''' Controls are re-enabled in every case.
    ''' </summary>
    Private Sub BackgroundWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles bgWorker.RunWorkerCompleted

        Dim pメッセージ As String = ""
        ' ビジー カーソルを解除する 
        Me.Cursor = Cursors.Default

        ' エラーが発生したかどうか調べる
        If (Not (e.Error) Is Nothing) Then
            pメッセージ = "結合処理中にエラーが発生しました。"
            Me.ShowErrorBox(AppGlobal.User, pメッセージ, e.Error)

            ' キャンセルされたかどうか調べる
        ElseIf (e.Cancelled) Then
            Me.ShowInformationBox(Me, "結合処理を中止しました。")

        Else
            ' 戻り値を取得する
            Dim result As stResult = CType(e.Result, stResult)
            If result.EndStatus = stEndStatus.OK Then
                Me.showProcessState(enmProcessKind.main, "結合完了")
                Me.ShowInformationBox(Me, "結合が完了しました。")
                ' The list is refreshed only when the new file lies in the folder being shown.
                If IO.Path.GetDirectoryName(Me.txt結合後.Text) = Me.txt結合元.Text.Trim Then
                    Me.showFiles(Me.txt結合元.Text)
                End If
            Else

                pメッセージ = "結合処理中にエラーが発生しました。"
                pメッセージ &= vbNewLine & "(" & result.LastStep & ")"
                Me.ShowErrorBox(AppGlobal.User, pメッセージ, result.ex)

            End If

        End If

        Me.enableOperation(True)

    End Sub
    ''' <summary>
    ''' Enables or disables the commands and both input panels together.
    ''' </summary>
    Private Sub enableOperation(pEnabled As Boolean)

        Me.cmd戻る.Enabled = pEnabled
        Me.cmd実行.Enabled = pEnabled
        Me.pnlSrc.Enabled = pEnabled
        Me.pnlDst.Enabled = pEnabled
    End Sub
    ''' <summary>
    ''' Only enmProcessKind.main goes to the main label; every other value goes to the detail label.
    ''' </summary>
    Private Sub showProcessState(ByVal pProcessKind As enmProcessKind, Optional ByVal pState As String = "")
        Select Case pProcessKind
            Case enmProcessKind.main
                Me.lbl状況main.Text = pState
            Case Else
                Me.lbl状況detail.Text = pState
        End Select
    End Sub

    ''' <summary>
    ''' The first selected file becomes the base of the output through a plain file copy. Every
    ''' further file is read row by row and written through Cテキスト作成. Finally closes the reader and
    ''' writer on every path, including after an exception.
    ''' </summary>
    Private Function do結合(ByVal pPara As stPara, ByVal bgWorker As BackgroundWorker) As stResult

        ' 結合して出力
        Dim br As Cテキストベース = getFileReader(pPara.ファイル形式, pPara.Is改行あり, pPara.文字数)
        Dim bl As Boolean = False
        Dim strMsgエラー As String = String.Empty
        Dim StepTime As String = ""
        Dim bw As New Cテキスト作成()
        Dim result As New stResult()
        ' Index 0 always exists, because getSelectedFiles refuses fewer than two files.
        Dim strファイル_src As String = pPara.FilesSrc(0)
        Dim strファイル_dst As String = pPara.FileDest
        Dim report As String = ""
        Dim i As Integer

        saveTime(StepTime, "")
        saveTime(StepTime, "start")

        Try
            ' LastStep is updated before each risky call, so an exception's message names the step
            ' that was running.
            result.LastStep = "結合先ファイルの存在チェック " & strファイル_dst
            If IO.File.Exists(strファイル_dst) Then
                result.LastStep = "結合先ファイルの削除 " & strファイル_dst
                File.Delete(strファイル_dst)
            End If

            result.LastStep = "結合元ファイルのコピー " & strファイル_src
            saveTime(StepTime, result.LastStep)
            report = IO.Path.GetFileName(strファイル_src) & "をコピーしています。"

            ' Percentage 0 updates the main label with the file name; 2 updates the detail label
            ' with the step.
            bgWorker.ReportProgress(0, report)

            strファイル_src = pPara.FilesSrc(0)
            ' Copy does not overwrite, which is why an existing destination is deleted first.
            IO.File.Copy(pPara.FilesSrc(0), strファイル_dst)

            result.LastStep = "結合先ファイルのOpen " & strファイル_dst
            saveTime(StepTime, result.LastStep)
            bgWorker.ReportProgress(2, result.LastStep)
            ' A failed open records the writer's message, which makes the status NG, and skips the
            ' merge loop.
            If Not bw.Open(strファイル_dst, pPara.文字コード) Then
                result.Message = bw.エラー内容
                Exit Try
            End If
            For i = 1 To pPara.FilesSrc.Count - 1

                strファイル_src = pPara.FilesSrc(i)
                report = IO.Path.GetFileName(strファイル_src) & "を結合しています。"

                bgWorker.ReportProgress(0, report)

                result.LastStep = "結合元ファイルのOpen " & strファイル_src
                saveTime(StepTime, result.LastStep)
                bgWorker.ReportProgress(2, result.LastStep)

                ' The same reader object is reopened for each source and closed after it.
                bl = br.Open(strファイル_src, pPara.文字コード)
                If Not bl Then
                    result.Message = br.エラー内容
                Else

                    ' The result returned by doReadWrite replaces the current one, so any read or
                    ' write error, and its LastStep, comes from that row loop.
                    result = doReadWrite(br, bw, pPara.Is改行あり, bgWorker, strファイル_src, strファイル_dst)

                    result.LastStep = "結合元ファイルのClose " & strファイル_src
                    saveTime(StepTime, result.LastStep)
                    br.Close()
                End If

                ' Stops at the first file that fails to open or to copy over, so the files after
                ' it are not merged.
                If result.EndStatus <> stEndStatus.OK Then
                    Exit For
                End If
            Next
            result.LastStep = "結合先ファイルのClose " & strファイル_dst
            bw.Close()

        Catch ex As Exception

            result.ex = ex
            saveTime(StepTime, "do結合 Exception")
        Finally

            ' Runs after both success and failure, so neither file stays open if an exception
            ' interrupts the loop.
            br.Close()
            bw.Close()

            saveTime(StepTime, "do結合 Finally")

        End Try

        saveTime(StepTime, "end")
        bgWorker.ReportProgress(2, "end")
        Return result



    End Function

    ''' <summary>
    ''' Chooses the reader for the format. Fixed-length files get a single field width of p文字数, and
    ''' the no-newline variant also gets that line width. CSV gets CテキストＣＳＶ2 with no widths.
    ''' </summary>
    Private Function getFileReader(ByVal pファイル形式 As enmファイル形式, ByVal p改行有 As Boolean, ByVal p文字数 As Integer) As Cテキストベース

        Dim b As Cテキストベース

        ' The no-newline reader is the only one given 一行文字数.
        If pファイル形式 = enmファイル形式.固定長 Then

            If p改行有 Then
                b = New Cテキスト固定長改行あり2()
            Else
                b = New Cテキスト固定長改行なし()
                b.一行文字数 = p文字数
            End If
            Dim pos() As Integer
            pos = New Integer() {p文字数}
            b.項目別文字数 = pos
        Else
            b = New CテキストＣＳＶ2()
        End If
        ' Every reader is created with DoDivide = False.
        b.DoDivide = False
        Return b
    End Function

    ''' <summary>
    ''' Copies rows until Read flags a blank row, which ends the loop. Only the first element of
    ''' each row is written, using the newline setting of the job.
    ''' </summary>
    Private Function doReadWrite(ByVal pFileReader As Cテキストベース, ByVal pFileWriter As Cテキスト作成, ByVal pIs改行あり As Boolean, ByVal bgWorker As BackgroundWorker, ByVal pFileSrc As String, ByVal pFileDest As String) As stResult

        Dim result As New stResult()

        Dim mts() As String = Nothing
        Dim Blank As Boolean = False
        Dim Row As Integer = 0
        Try
            ' Row is counted before every Read, including the last read that returns the blank.
            Do
                Row += 1
                result.LastStep = "結合元ファイルのRead " & Row.ToString("#,##0") & "行目 " & pFileSrc
                ' Progress is reported only every 100,000 rows (100,000, 200,000, …), which keeps
                ' traffic to the UI thread low.
                If Row Mod 100000 = 0 Then
                    saveTime(mTime, result.LastStep & " " & Row.ToString("#,##0"))
                    bgWorker.ReportProgress(2, result.LastStep)
                End If

                ' A False from Read ends the loop and takes the reader's exception as the result.
                If Not pFileReader.Read(mts, Blank) Then
                    result.ex = pFileReader.ex
                    Exit Try
                ElseIf Not Blank Then

                    result.LastStep = "結合先ファイルのWrite " & Row.ToString("#,##0") & "行目 " & pFileDest
                    If Row Mod 100000 = 0 Then
                        bgWorker.ReportProgress(2, result.LastStep)

                    End If
                    ' A failed write stores the writer's exception and stops copying this file.
                    If Not pFileWriter.テキスト１行出力(mts(0), pIs改行あり) Then
                        result.ex = pFileWriter.ex
                        Exit Try
                    End If

                End If

            Loop Until Blank

        Catch ex As Exception
            result.ex = ex
        End Try
        Return result

    End Function

End Class
