Option Compare Text
Option Strict On
Option Explicit On

Imports System.IO
Imports System.Data.Common
Imports System.Data.OleDb

''' <summary>
''' Form that either writes every table named in Constituency.TableNames to one UTF-16 text file, or
''' reads such a file back and replaces the database contents inside retried, serializable
''' transactions. The caller passes in the starting paths and, after the form closes, reads the
''' final paths and IsExecutedRestore.
''' </summary>
Public Class マスタ登録_管轄区バックアップ

    ' ファイル選択ダイアログの表示設定。
    Private Const DIALOG_TITLE_SAVE As String = "ファイル名を指定してください"
    Private Const DIALOG_TITLE_READ As String = "ファイルを指定してください"
    ''' <summary>
    ''' The save dialog offers text and CSV types; the open dialog adds an all-files entry. Each
    ''' list must keep CSV in the position that DIALOG_FILTER_INDEX selects.
    ''' </summary>
    Private Const DIALOG_FILTER_SAVE As String = "テキスト ファイル|*.txt|CSVファイル|*.csv"
    Private Const DIALOG_FILTER_READ As String = "テキスト ファイル|*.txt|CSVファイル|*.csv|全てのファイル|*.*"
    ''' <summary>
    ''' FileDialog.FilterIndex is one-based, so 2 selects the second entry of each filter string,
    ''' the CSV type, for both the save and the open dialog.
    ''' </summary>
    Private Const DIALOG_FILTER_INDEX As Integer = 2
    ''' <summary>
    ''' Used only as the format argument to AppGlobal.Format.ToGG together with the current time, to
    ''' suggest a backup file name when none is entered.
    ''' </summary>
    Private Const DEFAULT_FILENAME As String = "管轄区情報yyyyMMdd"
    ' 出力ファイルの区切り文字指定。
    Private Const DELIMITER_CHAR As Char = ","c
    ''' <summary>
    ''' Text values that contain DELIMITER_CHAR are rewritten with this full-width comma before
    ''' output, so that splitting a row on DELIMITER_CHAR during restore yields exactly one item per
    ''' column.
    ''' </summary>
    Private Const DELIMITER_CHAR_SUBSTITUTE As Char = "，"c
    ''' <summary>
    ''' Written on its own line between table blocks. The reader starts a new table block only when
    ''' a line equals the empty string, so this text must keep producing such a line.
    ''' </summary>
    Private Const TABLE_DELIMITER_TEXT As String = ""

    ' クラス属性。
    Private mFilePathToBackup As String
    ''' <summary>
    ''' Both paths start from the constructor arguments and are overwritten by a dialog selection or
    ''' by the validated combined path when Execute is pressed. The caller reads them back through
    ''' the read-only properties.
    ''' </summary>
    Private mFilePathToRestore As String
    ''' <summary>
    ''' Reset in Form_Load and set only after executeRestore returns True, so the caller can tell
    ''' whether the database contents were replaced.
    ''' </summary>
    Private mIsExecutedRestore As Boolean

    ' リストアに使用する一時保存用クラス。
    Private Class RestoreDataTemp
        ''' <summary>
        ''' Holds one table block parsed from a backup file. The reader fills the fields strictly in
        ''' this order: table name, row count, column kinds, column names, and then the data rows.
        ''' </summary>
        Public TableName As String = Nothing
        ''' <summary>
        ''' Integer.MinValue marks "row count not read yet". Any negative value means the same to
        ''' both the reader and executeRestore_CheckFileData.
        ''' </summary>
        Public RowCount As Integer = Integer.MinValue
        Public FieldKind As マスタ登録_管轄区バックアップ.FieldTypeKind() = Nothing
        Public FieldNames As String() = Nothing
        ''' <summary>
        ''' Each element is a String() holding one data row split on DELIMITER_CHAR. Each item is
        ''' already an SQL literal, as written by executeBackup.
        ''' </summary>
        Public RowValue As New ArrayList()
    End Class

    ' 出力列の型を規定する設定。
    Private Enum FieldTypeKind
        ''' <summary>
        ''' These integer values are written into the column-kind line of every backup file and
        ''' parsed back on restore. Changing them would make existing backup files restore with the
        ''' wrong kinds.
        ''' </summary>
        TYPE_TEXT = 0
        TYPE_NUMBER = 10
        TYPE_DATE = 20
        TYPE_BOOL = 30
    End Enum

    ' クラス プロパティ。
    Public ReadOnly Property FilePathToBackup As String
        Get
            Return Me.mFilePathToBackup
        End Get
    End Property
    Public ReadOnly Property FilePathToRestore As String
        Get
            Return Me.mFilePathToRestore
        End Get
    End Property
    ''' <summary>
    ''' True only after a restore has fully committed during this form's lifetime.
    ''' </summary>
    Public ReadOnly Property IsExecutedRestore As Boolean
        Get
            Return Me.mIsExecutedRestore
        End Get
    End Property

    ' コンストラクタ。
    Public Sub New(ByRef pathToBackup As String, ByRef pathToRestore As String)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        Me.InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.mFilePathToBackup = pathToBackup
        ' The values are only stored here. Form_Load copies them into the text boxes, because the
        ' controls are built by InitializeComponent first.
        Me.mFilePathToRestore = pathToRestore
    End Sub

    ' バックアップ/リストアのオプションを操作します。
    Private Sub RdoAction_CheckedChanged(ByVal sender As System.Object, _
                                         ByVal e As System.EventArgs _
                                         ) Handles RdoRestore.CheckedChanged, RdoBackup.CheckedChanged

        ' コントロールの表示/非表示を操作します。
        Me.setControlEnabled()
    End Sub

    ' 出力/入力ファイルの選択操作を行います。
    Private Sub BtnReference_Click(ByVal sender As System.Object, _
                                   ByVal e As System.EventArgs _
                                   ) Handles BtnRefBackup.Click, BtnRefRestore.Click

        ' 参照ボタンの制御に応じたコントロールを判別します。
        Dim isToBackup As Boolean
        ' One handler serves both reference buttons. The sender identity decides whether the
        ' backup or the restore controls are used.
        isToBackup = (sender Is Me.BtnRefBackup)

        ' 現在入力されているパスを取得します。
        Dim setPath As String()
        ' Passing True makes getInputPath stay silent and fill in defaults. It then always returns
        ' a two-element array of directory and file name, even for empty or invalid input.
        setPath = Me.getInputPath(isToBackup, True)

        ' エラーが発生している場合は既定値を補完します。
        If (isToBackup = True) AndAlso (String.IsNullOrEmpty(setPath(1)) = True) Then
            ' Only for backup: an empty file name is replaced by a name built from
            ' DEFAULT_FILENAME and the current time. A restore keeps the empty name, so the open
            ' dialog starts with no file selected.
            setPath(1) = AppGlobal.Format.ToGG(DateTime.Now, DEFAULT_FILENAME)
        End If

        ' 設定されていたディレクトリを取得してダイアログ表示を行います。
        Dim selectDialog As FileDialog

        ' 制御する機能により処理を分岐します。
        If isToBackup = True Then
            ' A save dialog is used for backup because the file may not exist yet. An open dialog
            ' is used for restore, which needs an existing file.
            selectDialog = New SaveFileDialog()
        Else
            selectDialog = New OpenFileDialog()
        End If

        ' ファイル ダイアログ共通のプロパティを操作します。
        selectDialog.InitialDirectory = setPath(0)
        ' setPath(0) is the typed directory, or the current directory when that directory is
        ' missing or invalid. setPath(1) is the typed file name or the default.
        selectDialog.FileName = setPath(1)

        ' 制御する機能により設定が異なるプロパティを操作します。
        If isToBackup = True Then
            selectDialog.Title = DIALOG_TITLE_SAVE
            selectDialog.Filter = DIALOG_FILTER_SAVE
        Else
            selectDialog.Title = DIALOG_TITLE_READ
            selectDialog.Filter = DIALOG_FILTER_READ
        End If
        selectDialog.FilterIndex = DIALOG_FILTER_INDEX
        ' Makes the dialog put the process current directory back after closing. getInputPath
        ' relies on Directory.GetCurrentDirectory() as its fallback directory.
        selectDialog.RestoreDirectory = True

        ' ダイアログを表示します。
        If selectDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then

            ' 制御する機能に応じ、対象のコントロールに反映します。
            If isToBackup = True Then
                ' The text box and the stored path are updated together. A cancelled dialog leaves
                ' both unchanged.
                Me.TxtFileBackup.Text = selectDialog.FileName
                Me.mFilePathToBackup = Me.TxtFileBackup.Text
            Else
                Me.TxtFileRestore.Text = selectDialog.FileName
                Me.mFilePathToRestore = Me.TxtFileRestore.Text
            End If
        End If

        ' ダイアログのオブジェクトを開放します。
        selectDialog.Dispose()
        ' The dialog is disposed whether or not the user confirmed.
        selectDialog = Nothing

        ' オブジェクトを開放します。
        setPath = Nothing
    End Sub

    ' リストアの設定チェックボックスの状態が変更された場合の制御を行います。
    Private Sub ChkRestoreSetting_CheckedChanged(ByVal sender As System.Object, _
                                                 ByVal e As System.EventArgs _
                                                 ) Handles ChkUseCountError.CheckedChanged, ChkUseNotNameUpdate.CheckedChanged

        ' 状態が変更されたのが投票区数判定なら
        If sender Is Me.ChkUseCountError Then

            ' チェックに応じて投票所名/投票所住所の設定を操作します。
            Me.ChkUseNotNameUpdate.Enabled = Me.ChkUseCountError.Checked
            ' The name-preserving option is only available while the count check is on. Unchecking
            ' the count check also clears it, so "keep names" never runs without "counts must
            ' match".
            If Me.ChkUseCountError.Checked = False Then
                Me.ChkUseNotNameUpdate.Checked = False
            End If
        End If
    End Sub

    ' 画面ロード時の処理を行います。
    Private Sub Form_Load(ByVal sender As System.Object, _
                          ByVal e As System.EventArgs _
                          ) Handles MyBase.Load

        ' エラーボックスの初期化処理を行います。
        Me.InitializeErrorBox(Me, AppGlobal.System)

        ' 画面変数の初期化処理を行います。
        Me.mIsExecutedRestore = False

        ' 画面コントロールの初期化処理を行います。
        Me.TxtFileBackup.Text = Me.mFilePathToBackup
        ' The constructor paths are shown here. Until Execute, the stored fields and the text
        ' boxes can differ if the user types.
        Me.TxtFileRestore.Text = Me.mFilePathToRestore
        Me.RdoBackup.Checked = False
        ' Neither radio button starts checked, so setControlEnabled disables Execute and both
        ' group boxes until the user picks an action.
        Me.RdoRestore.Checked = False
        Me.ChkUseCountError.Checked = True
        ' Both restore safeguards default to on: the row count must match, and 投票所名/住所 are kept
        ' from the database.
        Me.ChkUseNotNameUpdate.Checked = True
        Me.setControlEnabled()
    End Sub

    ' 実行ボタンの処理を行います。
    Private Sub BtnExecute_Click(ByVal sender As System.Object, _
                                 ByVal e As System.EventArgs _
                                 ) Handles BtnExecute.Click

        ' 制御する機能の選択状態をチェックします。
        Dim isToBackup As Boolean
        ' When neither radio button is checked this is False, which would otherwise read as
        ' restore. The next check stops that case.
        isToBackup = Me.RdoBackup.Checked

        ' ラジオボタンが選択されていない場合。
        If (isToBackup = False) AndAlso (Me.RdoRestore.Checked = False) Then

            ' エラーを通知します。
            Me.ShowInformationBox(Me, "実行する処理を選択してください。")
            Return
        End If

        ' 入力チェックを行います。
        Dim setPath As String()
        ' Passing False makes getInputPath show its own message and return Nothing on any invalid
        ' input, so only the early return is needed here.
        setPath = Me.getInputPath(isToBackup, False)

        ' エラーの場合は終了します。
        If setPath Is Nothing Then Return

        ' 画面クラス属性を更新します。
        Dim inputPath As String
        ' Joins the directory and file name that getInputPath split and validated, for example
        ' "C:\data" and "a.csv" give "C:\data\a.csv".
        inputPath = Path.Combine(setPath(0), setPath(1))
        If isToBackup = True Then
            Me.mFilePathToBackup = inputPath
        Else
            Me.mFilePathToRestore = inputPath
        End If

        ' 処理を実行します。
        Dim isExecuted As Boolean
        isExecuted = True
        If isToBackup = True Then

            ' バックアップ時の処理。
            isExecuted = Me.executeBackup(inputPath)
        Else

            ' リストア時の処理。
            isExecuted = Me.executeRestore(inputPath, _
                                           Me.ChkUseCountError.Checked, _
                                           Me.ChkUseNotNameUpdate.Checked _
                                           )
        End If

        ' 正常処理の場合は終了します。
        If isExecuted = True Then

            ' リストア完了の場合は画面クラス属性を更新します。
            If isToBackup = False Then
                ' Recorded before closing so the caller can react to the replaced data. A backup
                ' never sets it.
                Me.mIsExecutedRestore = True
            End If
            ' The form closes only on success. On failure the messages have already been shown,
            ' and the user can correct the input and run again.
            Me.Close()
        End If
    End Sub

    ' 戻るボタンの処理を行います。
    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.Click

        ' 画面を終了します。
        Me.Close()
    End Sub

    ' 操作対象のパス情報を取得します。
    Private Function getInputPath(ByRef isToBackup As Boolean, _
                                  ByRef isUseErrorDefault As Boolean _
                                  ) As String()

        ' 処理に使用するオブジェクト。
        Dim targetFilePath As ControlBasisTextbox = Nothing
        ' The label's text is used as the field name inside the validation messages.
        Dim targetFileName As Label = Nothing

        ' リストア/バックアップのうち、どちらのパスを取得するか制御を分岐します。
        If isToBackup = True Then
            targetFilePath = Me.TxtFileBackup
            targetFileName = Me.LblHFileBackup
        Else
            targetFilePath = Me.TxtFileRestore
            targetFileName = Me.LblHFileRestore
        End If

        ' 入力値を取得します。
        Dim inputFileToPath As String
        ' Surrounding spaces are ignored. Input made only of spaces counts as empty.
        inputFileToPath = targetFilePath.Text.Trim()

        ' 入力チェックを行います。
        Dim isValueValidity As Boolean
        isValueValidity = True

        ' ファイルパスは必須。
        Dim valueDirectoryName As String
        Dim valueFileName As String
        valueDirectoryName = Nothing
        valueFileName = Nothing
        If String.IsNullOrEmpty(inputFileToPath) = True Then

            ' 必須チェックエラー。
            isValueValidity = False
            ' In silent mode no message is shown and both parts stay Nothing. The default-filling
            ' step below then supplies the current directory and an empty name.
            If isUseErrorDefault = False Then

                ' エラーの場合は画面にメッセージを設定します。
                Me.ShowInformationBox(Me, targetFileName.Text & "を入力してください。")
                targetFilePath.SelectAll()
            End If
        End If

        ' ファイルパスは有効な値のパス。
        If isValueValidity = True Then
            Try
                ' フォルダ名とファイル名に分割します。
                valueDirectoryName = Path.GetDirectoryName(inputFileToPath)
                ' Path.GetDirectoryName and Path.GetFileName throw on malformed paths. The catch
                ' below turns that into an invalid-value result.
                valueFileName = Path.GetFileName(inputFileToPath)
            Catch ex As Exception

                ' 有効なパスを指定していない。
                isValueValidity = False

                ' オブジェクト破棄。
                valueDirectoryName = Nothing
                ' Both parts are cleared, so a malformed path always yields Nothing in message
                ' mode, or two defaults in silent mode.
                valueFileName = Nothing

                ' エラーの場合は画面にメッセージを設定します。
                If isUseErrorDefault = False Then
                    Me.ShowInformationBox(Me, targetFileName.Text & "に使用できない値が入力されています。")
                    targetFilePath.SelectAll()
                End If
            End Try
        End If

        ' ディレクトリが存在する。
        If (isValueValidity = True) AndAlso (Directory.Exists(valueDirectoryName) = False) Then

            ' 有効なパスを指定していない。
            isValueValidity = False

            ' オブジェクト破棄。
            valueDirectoryName = Nothing

            ' エラーの場合は画面にメッセージを設定します。
            If isUseErrorDefault = False Then
                ' Only the directory part is cleared for a missing directory. In silent mode the
                ' typed file name is therefore kept while the directory falls back to the current
                ' one.
                Me.ShowInformationBox(Me, targetFileName.Text & "に使用できない値が入力されています。")
                targetFilePath.SelectAll()
            End If
        End If

        ' リストアの場合はファイルが存在する。
        If (isValueValidity = True) AndAlso (isToBackup = False) AndAlso (File.Exists(inputFileToPath) = False) Then

            ' 有効なパスを指定していない。
            isValueValidity = False

            ' オブジェクト破棄。
            valueFileName = Nothing

            ' エラーの場合は画面にメッセージを設定します。
            If isUseErrorDefault = False Then
                ' Existence of the file itself is required only for restore. For backup a new file
                ' name in an existing directory passes.
                Me.ShowInformationBox(Me, targetFileName.Text & "に使用できない値が入力されています。")
                targetFilePath.SelectAll()
            End If
        End If

        ' オブジェクトの開放。
        targetFilePath = Nothing
        ' Each check runs only while the earlier ones passed, so at most one message is shown per
        ' call.
        targetFileName = Nothing

        ' 初期値の指定がある場合は既定値を使用する。
        If isUseErrorDefault = True Then

            ' 不足値を設定します。
            If String.IsNullOrEmpty(valueDirectoryName) = True Then
                ' Silent mode only. This fills the dialog's starting directory when the typed
                ' directory was empty, malformed or missing.
                valueDirectoryName = Directory.GetCurrentDirectory()
            End If
            If String.IsNullOrEmpty(valueFileName) = True Then
                ' Normalizes a missing file name so that the result array below is still returned
                ' in silent mode.
                valueFileName = String.Empty
            End If
        End If

        ' 取得した値を返す。
        If (Not valueDirectoryName Is Nothing) AndAlso (Not valueFileName Is Nothing) Then
            ' A two-element array is returned only when both parts survived validation or were
            ' defaulted. Otherwise the caller gets Nothing.
            Dim result(1) As String
            result(0) = valueDirectoryName
            result(1) = valueFileName
            Return result
        End If
        Return Nothing
    End Function

    ' バックアップ時の処理。
    Private Function executeBackup(ByRef createFilePath As String) As Boolean

        ' 処理開始時の表示設定。
        Me.setWait(True)

        ' ファイルにアクセスでき、上書き等が可能であること。
        Dim result As Boolean
        result = True
        Dim checkStream As FileStream
        checkStream = Nothing
        Dim isFileExisted As Boolean
        ' Recorded before the write probe, because File.OpenWrite creates a missing file. If the
        ' user then cancels, only a file that this probe created is deleted.
        isFileExisted = File.Exists(createFilePath)

        ' Opening for write and closing at once checks that the file can be created or overwritten
        ' and is not locked, before any data is read.
        Try
            ' 開く。
            checkStream = File.OpenWrite(createFilePath)

            ' 閉じる。
            checkStream.Close()
        Catch ex As Exception

            ' エラーの場合。
            Me.ShowInformationBox(Me, "ファイルを使用することができません。")
            ' A failed probe skips the confirmation and the export, and the method returns False
            ' with the form left open.
            result = False
        Finally
            ' オブジェクトの破棄。
            If Not checkStream Is Nothing Then
                checkStream.Dispose()
                checkStream = Nothing
            End If
        End Try

        ' ファイルへのアクセスチェックでエラーの場合は処理を中断する。
        If result = True Then

            ' 開始の確認を行います。
            If Me.ShowQuestionBox(Me, "データベースに保存されている値がファイルに出力されます。↓現在編集中の値は反映されません。↓処理を実行しますか？", _
                                  False) = False Then
                result = False

                ' 確認時に作成されたファイルは削除します。
                If isFileExisted = False Then
                    ' Removes the empty file left by the write probe. A file that already existed
                    ' before is left as it was, since opening it for write did not truncate it.
                    File.Delete(createFilePath)
                End If
            End If
        End If

        ' テーブル一覧を取得します。
        Dim tableList As String()
        Dim sqlString As String
        Dim dtDataTarget As DataTable
        If result = True Then

            ' テーブルを指定して処理を行う。
            ' データベースのテーブル一覧を取得します。
            tableList = [Enum].GetNames(GetType(Constituency.TableNames))

            ' 進捗表示を初期化します。
            ' 1：ファイル初期化
            ' 対象テーブル数(データ件数の取得/テーブル定義の取得/ファイル書き込み)
            ' 終了ログ
            Me.setProgressClear( _
                1 + _
                (tableList.Length * 3) + _
                1 _
                )

            ' The progress total above counts one step for opening the file, three steps per table
            ' (read, write, finish) and one closing step. For example, 2 tables give 1 + 6 + 1 =
            ' 8.
            Dim dtWriter As StreamWriter
            dtWriter = Nothing
            dtDataTarget = Nothing
            sqlString = String.Empty
            Try
                ' ファイルの初期化を行います。
                Me.setProgressAdd("出力ファイルを初期化しています")
                ' append:=False overwrites any existing content. Encoding.Unicode (UTF-16) must
                ' match the encoding used by executeRestore_ReadFileData.
                dtWriter = New StreamWriter(path:=createFilePath, _
                                            append:=False, _
                                            encoding:=System.Text.Encoding.Unicode)

                ' 全てのテーブルを対象に繰り返し。
                Dim loop_tableList As Integer
                ' Tables are written in the declaration order of Constituency.TableNames. Each
                ' block holds the table name, row count, column-kind codes, column names and then
                ' one line per row.
                For loop_tableList = 0 To tableList.Length - 1

                    ' データベースからデータを取得します。
                    Me.setProgressAdd("データを取得しています(" & tableList(loop_tableList) & ")")
                    ' The table name comes from the enum names, not from user input, and is
                    ' bracketed so that Japanese names are accepted as identifiers.
                    sqlString = "SELECT * FROM [" & tableList(loop_tableList) & "];"
                    dtDataTarget = AppGlobal.DB.GetDataTable(sqlString)

                    ' データの出力を行います。
                    Me.setProgressAdd("データを出力しています(" & tableList(loop_tableList) & ")")

                    ' 最初のテーブル以外ならテーブル間の空白行出力を行います。
                    If 0 < loop_tableList Then
                        ' The separator goes before every table except the first. The reader
                        ' therefore sees a separator only between blocks, while the first block is
                        ' opened by its initial empty line.
                        dtWriter.WriteLine(TABLE_DELIMITER_TEXT)
                    End If

                    ' テーブル名を出力します。
                    dtWriter.WriteLine(tableList(loop_tableList))

                    ' レコード件数を出力します。
                    dtWriter.WriteLine(dtDataTarget.Rows.Count.ToString())

                    ' テーブルの列数分の配列を作成します。
                    Dim arrFieldTypeKind(dtDataTarget.Columns.Count - 1) As FieldTypeKind
                    Dim loop_columsCount As Integer
                    ' Maps each column's .NET type to a kind: String or Char to text, DateTime or
                    ' TimeSpan to date, Boolean to bool, and every other type to number.
                    For loop_columsCount = 0 To dtDataTarget.Columns.Count - 1

                        ' 列の種別に応じた値を設定します。
                        Dim columnType As Type
                        columnType = dtDataTarget.Columns(loop_columsCount).DataType
                        If (columnType Is GetType(String)) OrElse _
                           (columnType Is GetType(Char)) Then
                            ' テキスト型に設定可能な型。
                            arrFieldTypeKind(loop_columsCount) = FieldTypeKind.TYPE_TEXT
                        ElseIf (columnType Is GetType(DateTime)) OrElse _
                               (columnType Is GetType(TimeSpan)) Then
                            ' 日付時刻型に設定可能な型。
                            arrFieldTypeKind(loop_columsCount) = FieldTypeKind.TYPE_DATE
                        ElseIf columnType Is GetType(Boolean) Then
                            ' 論理型に設定可能な型。
                            arrFieldTypeKind(loop_columsCount) = FieldTypeKind.TYPE_BOOL
                        Else
                            ' 上記以外なら数値型でセットされる。
                            arrFieldTypeKind(loop_columsCount) = FieldTypeKind.TYPE_NUMBER
                        End If
                    Next

                    ' 列種別配列を作成します。
                    Dim arrColumn(dtDataTarget.Columns.Count - 1) As String
                    ' The kinds are written as their integer values. For example, text, number and
                    ' date columns give the line "0,10,20".
                    For loop_columsCount = 0 To dtDataTarget.Columns.Count - 1

                        ' 種別を設定します。
                        arrColumn(loop_columsCount) = CInt(arrFieldTypeKind(loop_columsCount)).ToString()
                    Next

                    ' 列種別を出力します。
                    dtWriter.WriteLine(String.Join( _
                                                    DELIMITER_CHAR, _
                                                    arrColumn _
                                                    ))

                    ' 列名を出力します。
                    For loop_columsCount = 0 To dtDataTarget.Columns.Count - 1
                        ' The same array is reused for the column names and then for each data
                        ' row. Every line is refilled for all columns before it is written.
                        arrColumn(loop_columsCount) = dtDataTarget.Columns(loop_columsCount).ColumnName
                    Next
                    dtWriter.WriteLine(String.Join( _
                                                    DELIMITER_CHAR, _
                                                    arrColumn _
                                                    ))

                    ' 取得できた分のデータ件数を繰り返し。
                    Dim loop_rowsCount As Integer
                    ' Zero rows writes only the four header lines. The reader then checks that a
                    ' row count of 0 matches no data lines.
                    For loop_rowsCount = 0 To dtDataTarget.Rows.Count - 1

                        ' テーブルの列数分の繰り返し
                        For loop_columsCount = 0 To dtDataTarget.Columns.Count - 1

                            ' 列の型に応じた値を設定します。
                            Select Case arrFieldTypeKind(loop_columsCount)
                                Case FieldTypeKind.TYPE_TEXT
                                    ' テキスト型に設定可能な型の場合は、"(テキストの引用符)で囲う。
                                    Dim targetData As String
                                    ' GetString receives Nothing as its fallback for null values.
                                    ' The result is then turned into a literal by
                                    ' GetSqlStringValue and later inserted verbatim during
                                    ' restore.
                                    targetData = Me.GetString(dtDataTarget.Rows(loop_rowsCount).Item(loop_columsCount), Nothing)
                                    If String.IsNullOrEmpty(targetData) = False Then
                                        If 0 <= targetData.IndexOf(DELIMITER_CHAR) Then
                                            ' For example, "A,B" is written as "A，B", so the row
                                            ' still splits into the declared number of columns.
                                            ' The change is not reversed on restore.
                                            targetData = targetData.Replace(DELIMITER_CHAR, DELIMITER_CHAR_SUBSTITUTE)
                                        End If
                                    End If
                                    arrColumn(loop_columsCount) = Me.GetSqlStringValue(targetData)
                                Case FieldTypeKind.TYPE_NUMBER
                                    ' 上記以外、数値型に設定可能な型の場合はそのまま設定。
                                    Dim targetData As Object
                                    targetData = dtDataTarget.Rows(loop_rowsCount).Item(loop_columsCount)
                                    If targetData Is Nothing Then
                                        ' Both Nothing and DBNull are written as the SQL keyword
                                        ' NULL, so the restore INSERT stores a null.
                                        arrColumn(loop_columsCount) = "NULL"
                                    ElseIf IsDBNull(targetData) = True Then
                                        arrColumn(loop_columsCount) = "NULL"
                                    Else
                                        ' Other numeric values are written with ToString(), which
                                        ' uses the current culture's format.
                                        arrColumn(loop_columsCount) = targetData.ToString()
                                    End If
                                Case FieldTypeKind.TYPE_DATE
                                    ' Dates are written through AppGlobal.DB.GetSqlDateTimeValue
                                    ' with True. On restore, executeRestore_GetSqlValueText may
                                    ' reparse a quoted value for OleDb commands.
                                    arrColumn(loop_columsCount) = AppGlobal.DB.GetSqlDateTimeValue(Me.GetDate(dtDataTarget.Rows(loop_rowsCount).Item(loop_columsCount), Nothing), True)
                                Case FieldTypeKind.TYPE_BOOL
                                    ' Boolean values are converted to strings and written as
                                    ' string literals, not with their own literal form.
                                    arrColumn(loop_columsCount) = Me.GetSqlStringValue(Me.GetString(dtDataTarget.Rows(loop_rowsCount).Item(loop_columsCount), Nothing))
                            End Select
                        Next

                        ' 取得した値を書き込みます。
                        dtWriter.WriteLine(String.Join( _
                                                        DELIMITER_CHAR, _
                                                        arrColumn _
                                                        ))
                    Next

                    ' オブジェクトの開放。
                    Me.setProgressAdd(Nothing)
                    ' Passing Nothing advances the progress bar for the finished table without
                    ' changing the label.
                    dtDataTarget.Dispose()
                    dtDataTarget = Nothing
                    sqlString = String.Empty
                Next

                ' 終了ログを出力します。
                Me.setProgressAdd(String.Empty)
                ' The writer is closed inside the Try, so a failure while flushing is also
                ' reported as a backup error.
                dtWriter.Close()
            Catch ex As Exception

                ' エラーの場合。
                Me.ShowErrorBox(AppGlobal.User, "バックアップファイルの作成中にエラーが発生しました。", ex, sqlString)
                ' The partly written file is kept on failure. Only the probe-created file from a
                ' cancelled confirmation is ever deleted.
                result = False
            Finally

                ' 正常終了、異常終了にかかわらず、オブジェクトの開放を行います。
                If Not dtDataTarget Is Nothing Then
                    dtDataTarget.Dispose()
                    dtDataTarget = Nothing
                End If
                If Not dtWriter Is Nothing Then
                    ' Runs after both success and failure. It also covers an exception thrown
                    ' before dtWriter was closed in the Try.
                    dtWriter.Dispose()
                    dtWriter = Nothing
                End If
            End Try
        End If

        ' 終了時の表示設定。
        Me.setWait(False)

        ' 正常終了の場合は完了を通知します。
        If result = True Then
            ' The completion message is shown only after the wait state has ended and the controls
            ' are enabled again.
            Me.ShowInformationBox(Me, "バックアップファイルの出力が完了しました。")
        End If
        Return result
    End Function

    ' リストア時の処理。
    Private Function executeRestore(ByRef readFilePath As String, _
                                    ByRef isPollsCountNeedSame As Boolean, _
                                    ByRef isPollsPlaceNameNotUpdate As Boolean _
                                    ) As Boolean

        ' 処理開始時の表示設定。
        Me.setWait(True)

        ' 事前にファイルを読み取る。
        ' ファイルにアクセスでき、読み取りが可能であること。
        Dim result As Boolean
        result = True
        Dim checkStream As FileStream
        checkStream = Nothing

        ' Opening for read and closing at once checks that the file exists and is not locked
        ' before any progress or parsing starts.
        Try
            ' 開く。
            checkStream = File.OpenRead(readFilePath)

            ' 閉じる。
            checkStream.Close()
        Catch ex As Exception

            ' エラーの場合。
            Me.ShowInformationBox(Me, "ファイルを使用することができません。")
            result = False
        Finally
            ' オブジェクトの破棄。
            If Not checkStream Is Nothing Then
                checkStream.Dispose()
                checkStream = Nothing
            End If
        End Try

        ' 読み取り可能なものとして処理を行う場合。
        Dim setTableNames As String() = Nothing
        Dim fileData As ArrayList = Nothing
        ' The table list comes from the same enum the backup used. Parsing returns Nothing after
        ' it has already shown its own error message.
        If result = True Then

            ' テーブル一覧を取得します。
            setTableNames = [Enum].GetNames(GetType(Constituency.TableNames))

            ' データをファイルから取得します。
            fileData = Me.executeRestore_ReadFileData(readFilePath, setTableNames)

            ' 終了処理。
            result = Not (fileData Is Nothing)
        End If

        ' 取得したデータの有効性をチェックする。
        If result = True Then

            ' 内容チェックを行います。
            result = Me.executeRestore_CheckFileData(fileData)
        End If

        ' 必要データを保持する配列の、該当項目インデックスを保持する変数。
        Dim isArrElement1_TName As String = Nothing
        ' Integer.MinValue and Nothing mean "not found". The block indexes point into fileData,
        ' and the column indexes point into the 投票区情報 block's columns.
        Dim isArrElement1_Index As Integer = Integer.MinValue
        Dim columnidxPollsCode As Integer = Integer.MinValue
        ' Slot 0 receives the 投票所名 column index and slot 1 the 住所 column index.
        ' executeRestore_GetSqlUpdate leaves both columns out of the UPDATE.
        Dim columnidxPollsIgnore As Integer() = Nothing
        Dim isArrElement2_TName As String = Nothing
        Dim isArrElement2_Index As Integer = Integer.MinValue

        ' ファイルのデータから必要なデータを取得する。
        If result = True Then

            ' テーブル名を取得する。
            isArrElement1_TName = [Enum].GetName(GetType(Constituency.TableNames), Constituency.TableNames.投票区情報)
            ' The two names are taken from the enum, so they match the table names that
            ' executeBackup wrote.
            isArrElement2_TName = [Enum].GetName(GetType(Constituency.TableNames), Constituency.TableNames.開票区情報)

            ' 必要な情報を設定する。
            Dim loopCount As Integer
            Dim tempData As RestoreDataTemp
            Dim loopColumns As Integer
            For loopCount = 0 To fileData.Count - 1
                ' Only the first block with each name is used. The secondary test also skips the
                ' block already chosen as primary.
                tempData = CType(fileData(loopCount), RestoreDataTemp)

                ' プライマリ テーブルの情報。
                If (isArrElement1_Index < 0) AndAlso (tempData.TableName.Equals(isArrElement1_TName)) Then

                    ' インデックスを個別に保持する。
                    isArrElement1_Index = loopCount

                    ' 項目個別取得用の配列を作成する。
                    columnidxPollsIgnore = New Integer(1) {}

                    ' プライマリ テーブル内のインデックスを取得する。
                    For loopColumns = 0 To tempData.FieldNames.Length - 1
                        ' Column names are compared exactly with Equals, as written in the file's
                        ' column-name line.
                        If tempData.FieldNames(loopColumns).Equals("投票区コード") = True Then

                            ' 投票区コードの項目インデックス。
                            columnidxPollsCode = loopColumns
                        ElseIf tempData.FieldNames(loopColumns).Equals("投票所名") = True Then

                            ' 投票所名の項目インデックス。
                            columnidxPollsIgnore(0) = loopColumns
                        ElseIf tempData.FieldNames(loopColumns).Equals("住所") = True Then

                            ' 住所の項目インデックス。
                            columnidxPollsIgnore(1) = loopColumns
                        End If
                    Next
                End If

                ' セカンダリ テーブルの情報。
                If (isArrElement2_Index < 0) AndAlso (isArrElement1_Index <> loopCount) AndAlso (tempData.TableName.Equals(isArrElement2_TName) = True) Then

                    ' インデックスを個別に保持する。
                    isArrElement2_Index = loopCount
                End If
            Next

            ' 終了処理。
            If isArrElement1_Index < 0 Then
                ' Restore stops if the 投票区情報 block or its 投票区コード column is missing, because the
                ' code is the key for the comparison and for the UPDATE statements.
                Me.ShowInformationBox(Me, "指定されたファイルはバックアップデータとして使用できません。↓" & isArrElement1_TName & "が含まれていません。")
                result = False
            ElseIf columnidxPollsCode < 0 Then
                Me.ShowInformationBox(Me, "指定されたファイルはバックアップデータとして使用できません。↓" & isArrElement1_TName & "に投票区コードが含まれていません。")
                result = False
            End If
        End If

        ' 既存の値を全件取得する。
        Dim getPollsData As ArrayList = Nothing
        ' getPollsData stays Nothing when both options are off. When an option is on, a Nothing
        ' result from the helper means it refused and has already shown its message.
        If result = True Then

            ' 投票区の件数をチェックする、または投票所情報を保持する必要がある場合のみ実行する。
            If (isPollsCountNeedSame = True) OrElse (isPollsPlaceNameNotUpdate = True) Then

                ' 取得する。
                getPollsData = Me.executeRestore_GetSavedPollsData(isArrElement1_TName, _
                                                                   CType(fileData(isArrElement1_Index), RestoreDataTemp), _
                                                                   columnidxPollsCode, _
                                                                   isPollsCountNeedSame, _
                                                                   isPollsPlaceNameNotUpdate _
                                                                   )

                ' 終了処理。
                result = Not (getPollsData Is Nothing)
            End If
        End If

        ' 情報入力、基本設定、その他の設定値を取得後、最終確認。
        If result = True Then

            ' 開始の確認を行います。
            If Me.ShowQuestionBox(Me, "データベースに保存されている値が書き換わります。↓現在編集中の値は破棄されます。↓処理を実行しますか？", _
                                  False) = False Then
                ' Confirmation comes only after the file has been read and validated and the
                ' optional database checks have passed, so a declined restore changes nothing.
                result = False
            End If
        End If

        ' 必要データを取得する。
        If result = True Then

            ' ファイルデータを取得し、データの設定を行います。
            Dim lastException As MessageDialogErrorException
            ' These variables live outside the retry loop, so the retry count and the last
            ' exception survive each new attempt.
            Dim cmdDbCommand As DbCommand()
            Dim transDbTransaction As DbTransaction()
            Dim sqlString As String
            Dim execComplete As Boolean
            Dim retryCount As Integer
            Dim savedPluralWard As Boolean

            ' 処理完了時のデータ更新フラグの初期化。
            lastException = Nothing
            transDbTransaction = Nothing
            cmdDbCommand = Nothing
            sqlString = String.Empty
            execComplete = False
            retryCount = 0
            ' Remembered so that the global PluralWard flag can be put back whenever an attempt
            ' does not commit.
            savedPluralWard = AppGlobal.System.PluralWard

            ' データベースアクセス終了、または例外が発生するまで繰り返す。
            Do While (execComplete = False) And (lastException Is Nothing)

                ' 進捗表示を初期化します。
                ' 2：更新準備
                ' テーブル数：データ削除、基本設定
                ' 開放、終了ログ
                Me.setProgressClear( _
                    2 + _
                    setTableNames.Length + _
                    2 _
                    )

                ' Every attempt rebuilds the connection, the transactions and the commands from
                ' scratch, and all changes are made inside them so that they can be rolled back
                ' together.
                Try
                    ' 更新準備ログを出力します。
                    Me.setProgressAdd("更新の準備をしています")

                    ' トランザクションを作成します。
                    AppGlobal.DB.OpenConnection(False)
                    ' AppGlobal.DB returns one transaction and one command per session. Command i
                    ' is bound to transaction i, so every statement runs inside its session's
                    ' transaction.
                    transDbTransaction = AppGlobal.DB.GetDataTransaction(IsolationLevel.Serializable)
                    cmdDbCommand = AppGlobal.DB.GetDataCommand()
                    Dim loopAllCmd As Integer
                    For loopAllCmd = 0 To transDbTransaction.Length - 1
                        cmdDbCommand(loopAllCmd).Transaction = transDbTransaction(loopAllCmd)
                    Next

                    ' テーブルの件数分の繰り返し
                    Me.setProgressAdd(Nothing)
                    Dim loop_DeleteTable As Integer
                    ' Tables are emptied in enum order. When names are kept, 投票区情報 is not deleted,
                    ' because its existing rows are updated in place further down.
                    For loop_DeleteTable = 0 To setTableNames.Length - 1

                        ' テーブルを指定してデータの削除を行います。
                        If (isPollsPlaceNameNotUpdate = False) OrElse _
                            (setTableNames(loop_DeleteTable).Equals(isArrElement1_TName) = False) Then

                            ' SQL文を生成し、接続済みのすべてのセッションに対して実行します。
                            sqlString = "DELETE FROM [" & setTableNames(loop_DeleteTable) & "];"
                            AppGlobal.DB.ExecuteCommandSql(cmdDbCommand, sqlString)
                        End If
                    Next

                    ' テーブルの件数分の繰り返し
                    Dim loop_InsertTable As Integer
                    ' Inserts every block in the file, in file order, except the primary block
                    ' when names are kept. Blocks whose table was not in the enum are inserted
                    ' without having been emptied first.
                    For loop_InsertTable = 0 To fileData.Count - 1
                        If (isPollsPlaceNameNotUpdate = False) OrElse _
                            (loop_InsertTable <> isArrElement1_Index) Then

                            ' データを設定します。
                            Dim tablesFileData As RestoreDataTemp
                            tablesFileData = CType(fileData(loop_InsertTable), RestoreDataTemp)

                            Me.setProgressAdd("データを設定しています(" & tablesFileData.TableName & ")")

                            ' 取得済みのデータの件数分の繰り返し
                            Dim loop_fileDataRows As Integer
                            ' Each file row becomes one INSERT per session, built by
                            ' executeRestore_GetSqlInsert from the literal items stored in
                            ' RowValue.
                            For loop_fileDataRows = 0 To tablesFileData.RowCount - 1
                                Dim loop_allSession As Integer

                                ' セッションの件数分の繰り返し
                                For loop_allSession = 0 To transDbTransaction.Length - 1

                                    ' データをINSERTします。
                                    sqlString = executeRestore_GetSqlInsert(cmdDbCommand(loop_allSession), tablesFileData, loop_fileDataRows)

                                    AppGlobal.DB.ExecuteCommandSql(cmdDbCommand(loop_allSession), _
                                                                   sqlString _
                                                                   )
                                Next
                            Next
                        End If
                    Next

                    ' 投票所一覧が更新対象でない場合。
                    If isPollsPlaceNameNotUpdate = True Then

                        ' データを設定します。
                        Dim tablesFileData As RestoreDataTemp
                        ' Names are kept: the 投票区情報 rows in the file update the existing rows by
                        ' 投票区コード instead of being reinserted.
                        tablesFileData = CType(fileData(isArrElement1_Index), RestoreDataTemp)

                        Me.setProgressAdd("データを設定しています(" & tablesFileData.TableName & ")")

                        ' 取得済みのデータの件数分の繰り返し
                        Dim loop_fileDataRows As Integer
                        ' Each UPDATE must change exactly one row. Any other count throws
                        ' ExceptionDbUpdate, which stops this attempt without a retry and rolls it
                        ' back.
                        For loop_fileDataRows = 0 To tablesFileData.RowCount - 1
                            Dim loop_allSession As Integer

                            ' セッションの件数分の繰り返し
                            For loop_allSession = 0 To transDbTransaction.Length - 1

                                ' 投票区コードをキーにデータをUPDATEします。
                                sqlString = executeRestore_GetSqlUpdate(cmdDbCommand(loop_allSession), _
                                                                        tablesFileData, _
                                                                        loop_fileDataRows, _
                                                                        columnidxPollsCode, _
                                                                        columnidxPollsIgnore _
                                                                        )

                                ' 0件更新の場合。
                                If AppGlobal.DB.ExecuteCommandSql(cmdDbCommand(loop_allSession), _
                                                                  sqlString _
                                                                  ) <> 1 Then

                                    ' 他のユーザーによる編集の既定のエラー メッセージを設定します。
                                    Throw New ExceptionDbUpdate( _
                                        "更新しようとしている情報が他のユーザーにより変更されている可能性があります。↓" & My.Resources.Resources.Title & "の再起動を行って状態を確認してください。", _
                                        Nothing, _
                                        sqlString _
                                        )
                                End If
                            Next
                        Next
                    End If

                    ' 投票区が複数区存在するかを確認します。
                    Me.setProgressAdd("状態に準じた設定を確認しています")
                    Dim setPluralWard As Boolean
                    setPluralWard = False
                    ' Without a 開票区情報 block, setPluralWard stays False.
                    If 0 <= isArrElement2_Index Then

                        ' データを取得します。
                        Dim tablesFileData As RestoreDataTemp
                        ' More than one 開票区情報 row means plural wards. For example, 3 rows give
                        ' True and 1 or 0 rows give False.
                        tablesFileData = CType(fileData(isArrElement2_Index), RestoreDataTemp)

                        ' データが1件を超え設定されていれば複数区と判断します。
                        setPluralWard = (1 < tablesFileData.RowCount)
                    End If

                    ' 投票区の状態を設定するSQL文を生成します。
                    If setPluralWard <> savedPluralWard Then

                        ' 投票区の状態を設定します。
                        AppGlobal.System.PluralWard = setPluralWard

                        ' 投票区を設定するSQL文を生成し、接続済みのすべてのセッションに対して実行します。
                        Dim loop_pluralward As Integer
                        Dim sqlPluralWard As String()
                        Dim retExecute As Integer
                        ' The global flag is changed first, because GetToSaveSqlPluralWard builds
                        ' its statements from it. Index 0 is tried as an update, and index 1 runs
                        ' when that changes nothing.
                        sqlPluralWard = AppGlobal.System.GetToSaveSqlPluralWard()
                        For loop_pluralward = 0 To transDbTransaction.Length - 1

                            ' 更新SQLを実行。
                            sqlString = sqlPluralWard(0)
                            ' The update is tried first on each session, and the insert runs only
                            ' when the update reports 0 rows.
                            retExecute = AppGlobal.DB.ExecuteCommandSql(cmdDbCommand(loop_pluralward), _
                                                                        sqlString _
                                                                        )

                            ' 0件更新の場合。
                            If retExecute = 0 Then

                                ' INSERT処理を実行する。
                                sqlString = sqlPluralWard(1)
                                ' Either path must report exactly one row. Otherwise
                                ' ExceptionDbUpdate is thrown and the whole attempt is rolled
                                ' back.
                                retExecute = AppGlobal.DB.ExecuteCommandSql(cmdDbCommand(loop_pluralward), _
                                                                            sqlString _
                                                                            )
                            End If

                            ' UPDATE、INSERTが実行されていないなら実質0件更新の扱いとする。
                            If retExecute <> 1 Then

                                ' 他のユーザーによる編集の既定のエラー メッセージを設定します。
                                Throw New ExceptionDbUpdate( _
                                    "更新しようとしている情報が他のユーザーにより変更されている可能性があります。↓" & My.Resources.Resources.Title & "の再起動を行って状態を確認してください。", _
                                    Nothing, _
                                    sqlString _
                                    )
                            End If
                        Next

                        ' 設定された値を反映します。
                        AppGlobal.System.RefreshSetting()
                    End If

                    ' データへの設定処理が完了。
                    execComplete = True
                Catch duoex As OleDbException

                    ' 他の端末がデータにアクセス中のエラーの場合は再実行する。
                    Select Case duoex.Errors(0).NativeError
                        ' Only these two native error codes are retried. retryCount counts
                        ' completed retries, so attempts run with counts 0, 1, 2 and 3, and the
                        ' fourth failure sets lastException. That gives at most four attempts with
                        ' 500 ms pauses between them.
                        Case -544083682, _
                             -67306500
                            ' 上限に達したら終了。
                            If 3 <= retryCount Then
                                ' Below the limit nothing is recorded, leaving lastException
                                ' Nothing and execComplete False. That combination is what makes
                                ' the loop pause and try again.
                                lastException = New ExceptionDbUpdate("他の端末がデータにアクセス中です。↓しばらく待ってから再度実行してください。", _
                                                                      duoex, _
                                                                      sqlString _
                                                                      )
                            End If
                        ' Any other OleDb error ends the loop at once, with the SQL text that
                        ' failed attached.
                        Case Else
                            ' その他のエラーの場合は常に終了。
                            lastException = New ExceptionDbUpdate(duoex.Message, _
                                                                  duoex, _
                                                                  sqlString _
                                                                  )
                    End Select
                Catch exDbUp As ExceptionDbUpdate

                    ' データベース例外の場合、この例外をもって終了。
                    lastException = exDbUp
                Catch ex As Exception

                    ' その他のエラーの場合は常に終了。
                    lastException = New ExceptionDbUpdate(ex.Message, _
                                                          ex, _
                                                          sqlString _
                                                          )
                End Try

                ' 終了ログを出力します。
                Me.setProgressAdd(String.Empty)

                ' トランザクションを終了します。
                Try
                    ' Every session is committed only when the attempt finished with no recorded
                    ' exception. Otherwise every session is rolled back, including during a retry.
                    If (Not transDbTransaction Is Nothing) Then
                        Dim loopAllTrans As Integer
                        For loopAllTrans = 0 To transDbTransaction.Length - 1
                            ' A failure while committing or rolling back replaces lastException
                            ' with ExceptionDbConnect, which also ends the loop.
                            If (lastException Is Nothing) And (execComplete = True) Then

                                ' 処理が正常である場合データ変更をデータベースへ反映させる。
                                transDbTransaction(loopAllTrans).Commit()
                            Else

                                ' 正常である処理が中断された場合はデータ変更を反映させない。
                                transDbTransaction(loopAllTrans).Rollback()
                            End If
                        Next
                    End If
                Catch ex As Exception

                    ' エラーが発生した場合、エラーの格納のみ行う。
                    lastException = New ExceptionDbConnect(ex.Message, _
                                                           ex _
                                                           )
                End Try

                ' データ変更を反映しなかった場合は投票区の状態を元に戻します。
                If Not ((lastException Is Nothing) And (execComplete = True)) Then
                    ' The in-memory flag is put back whenever the data was not committed, so it
                    ' stays in step with the database.
                    AppGlobal.System.PluralWard = savedPluralWard
                End If

                ' データベースへの接続が開いていれば閉じる。
                If AppGlobal.DB.IsOpened() = True Then
                    ' The connection is closed on every attempt. The next retry reopens it through
                    ' OpenConnection.
                    AppGlobal.DB.CloseConnection(False)
                End If

                ' オブジェクトの開放を行います。
                If cmdDbCommand IsNot Nothing Then
                    Dim loop_AllCloseCmd As Integer
                    For loop_AllCloseCmd = 0 To cmdDbCommand.Length - 1
                        ' Commands and transactions are disposed on every attempt and rebuilt by
                        ' the next one, so nothing is carried over from a failed session.
                        cmdDbCommand(loop_AllCloseCmd).Dispose()
                        cmdDbCommand(loop_AllCloseCmd) = Nothing
                    Next
                    cmdDbCommand = Nothing
                End If
                If transDbTransaction IsNot Nothing Then
                    Dim loop_AllCloseTrans As Integer
                    For loop_AllCloseTrans = 0 To transDbTransaction.Length - 1
                        transDbTransaction(loop_AllCloseTrans).Dispose()
                        transDbTransaction(loop_AllCloseTrans) = Nothing
                    Next
                    transDbTransaction = Nothing
                End If

                ' 更新に成功した場合は、後処理を実行してからループを終了する。
                ' ただし、更新に失敗してかつ例外の発生がなければ、再実行を行う。
                If (lastException Is Nothing) And (execComplete = False) Then

                    ' 再実行までにすこし待つ。
                    System.Threading.Thread.Sleep(500)

                    ' リトライ カウンタをカウントアップする。
                    retryCount += 1
                End If
            Loop

            ' なんらかの例外が発生してリストアの完遂が達成できなかった場合。
            If (lastException Is Nothing) = False Then

                ' エラー表示を行う。
                Me.ShowErrorBox(AppGlobal.User, "リストアの実施中にエラーが発生しました。", lastException, lastException.SqlString)

                ' エラーの場合は終了する。
                result = False
            End If
        End If

        ' オブジェクトの破棄。
        If getPollsData IsNot Nothing Then
            Dim loopAllGetData As Integer
            For loopAllGetData = 0 To getPollsData.Count - 1
                ' The helper's Hashtables are cleared here whether the restore succeeded or not.
                CType(getPollsData(loopAllGetData), Hashtable).Clear()
                getPollsData(loopAllGetData) = Nothing
            Next
            getPollsData.Clear()
            getPollsData = Nothing
        End If

        setTableNames = Nothing
        If fileData IsNot Nothing Then
            Dim loopAllFileData As Integer
            For loopAllFileData = 0 To fileData.Count - 1
                ' The parsed blocks are released before the wait state ends, on both the success
                ' path and the failure path.
                fileData(loopAllFileData) = Nothing
            Next
            fileData.Clear()
            fileData = Nothing
        End If

        ' 終了時の表示設定。
        Me.setWait(False)

        ' 正常終了の場合は完了を通知します。
        If result = True Then
            ' Shown only when every stage succeeded, including the commit. BtnExecute_Click then
            ' marks the restore as done and closes the form.
            Me.ShowInformationBox(Me, "リストアが完了しました。")
        End If
        Return result
    End Function

    ' ファイルに出力されていた内容の取得を行います。
    Private Function executeRestore_ReadFileData(ByRef readFilePath As String, _
                                                 ByRef tableNames As String() _
                                                 ) As ArrayList

        ' 処理の終了時返り値として設定する一覧。
        Dim result As New ArrayList()

        ' 進捗表示を初期化します。
        ' 1：ファイル読込
        ' テーブル数：データの読み込み
        Me.setProgressClear( _
            1 + _
            tableNames.Length _
            )

        ' The progress total is one step for opening the file plus one step per known table name.
        ' The bar stops at its maximum if the file holds more blocks.
        Dim dtReader As StreamReader
        dtReader = Nothing
        Try
            ' ファイルの初期化を行います。
            Me.setProgressAdd("ファイルを読み込んでいます")
            ' UTF-16 must match the writer in executeBackup, or the parsed lines will not match
            ' any table or column names.
            dtReader = New StreamReader(path:=readFilePath, _
                                        encoding:=System.Text.Encoding.Unicode)

            ' 一行目を取得する。
            Dim readLineString As String
            ' Starting from an empty line makes the first pass create the first block before any
            ' file line is read.
            readLineString = ""
            Do While readLineString IsNot Nothing

                ' 一覧内の取得対象のオブジェクトをnullにしておく。
                Dim tmpArrayObject As RestoreDataTemp
                ' Each pass either opens a new block on an empty line or continues filling the
                ' most recent block.
                tmpArrayObject = Nothing

                ' テーブルの区切りも兼ねているため、取得したものが空文字列
                ' つまり改行のみの場合は、新しく作成を行わうる。
                If readLineString.Equals("") = True Then

                    ' オブジェクトを作成する。
                    tmpArrayObject = New RestoreDataTemp()
                    ' Consecutive empty lines each open a new, empty block.
                    ' executeRestore_CheckFileData later rejects such a block because it has no
                    ' table name.
                    result.Add(tmpArrayObject)
                Else

                    ' そうではないなら、直近のオブジェクトに置き換える。
                    tmpArrayObject = CType(result(result.Count - 1), RestoreDataTemp)
                End If

                ' 取得した値が空文字列ではない場合、必要な値を設定する。
                If readLineString.Equals("") = False Then

                    ' オブジェクトの公開プロパティに値を設定する。

                    ' テーブル名を設定する。
                    If String.IsNullOrEmpty(tmpArrayObject.TableName) = True Then
                        ' The first non-empty line of a block is the table name. A name that is
                        ' still empty means it has not been read yet.
                        tmpArrayObject.TableName = readLineString

                        ' 進捗表示。
                        Me.setProgressAdd("データを読み込んでいます(" & readLineString & ")")
                    ElseIf tmpArrayObject.RowCount < 0 Then

                        ' レコードの数を設定する。
                        tmpArrayObject.RowCount = AppGlobal.Format.ParseInteger(readLineString)
                    Else

                        ' 列の種類を取得する。
                        Dim fieldTypeString As String()
                        ' The next line holds the column kinds and the one after it the column
                        ' names. Once both are set, every further line is a data row.
                        If tmpArrayObject.FieldKind Is Nothing Then
                            fieldTypeString = readLineString.Split(DELIMITER_CHAR)
                            tmpArrayObject.FieldKind = New FieldTypeKind(fieldTypeString.Length - 1) {}
                            Dim loop_fieldTypeString As Integer
                            For loop_fieldTypeString = 0 To fieldTypeString.Length - 1
                                ' Each code is parsed with ParseInteger and cast to FieldTypeKind.
                                ' A code outside the enum is kept as it is and gets no date
                                ' conversion during restore.
                                tmpArrayObject.FieldKind(loop_fieldTypeString) = CType(AppGlobal.Format.ParseInteger(fieldTypeString(loop_fieldTypeString)), FieldTypeKind)
                            Next

                            ' 列の名前を取得する。
                        ElseIf tmpArrayObject.FieldNames Is Nothing Then
                            ' Column names are split on the same delimiter as the data, so a
                            ' header of n names must match n items in every row.
                            tmpArrayObject.FieldNames = readLineString.Split(DELIMITER_CHAR)
                        Else

                            ' 本処理で出力された行の内容。
                            tmpArrayObject.RowValue.Add(readLineString.Split(DELIMITER_CHAR))
                        End If
                    End If
                End If

                ' 取得した情報を設定する。
                result(result.Count - 1) = tmpArrayObject

                ' 次の行を取得する。
                readLineString = dtReader.ReadLine()
            Loop
        Catch ex As Exception

            ' エラーの場合。
            Me.ShowErrorBox(AppGlobal.User, "ファイルの読み込み中にエラーが発生しました。", ex)

            ' 一覧についてのオブジェクト破棄処理。
            result.Clear()
            ' A read error discards everything parsed so far. The caller then sees Nothing and
            ' stops without a second message.
            result = Nothing
        Finally

            ' 正常終了、異常終了にかかわらず、オブジェクトの開放を行います。
            If Not dtReader Is Nothing Then
                ' The reader is closed whether parsing finished or failed.
                dtReader.Close()
                dtReader.Dispose()
                dtReader = Nothing
            End If
        End Try

        ' 取得できた情報が0件である。
        If (result IsNot Nothing) AndAlso (result.Count < 1) Then
            ' An empty list is treated like unreadable data: the message is shown here and Nothing
            ' is returned.
            Me.ShowInformationBox(Me, "指定されたファイルはバックアップデータとして使用できません。↓必要な情報を読み込むことができません。")

            ' 一覧についてのオブジェクト破棄処理。
            result.Clear()
            result = Nothing
        End If
        Return result
    End Function

    ' ファイルに出力されていた内容のチェックを行います。
    Private Function executeRestore_CheckFileData(ByRef fileValues As ArrayList) As Boolean

        ' チェック結果を保持するフラグ。
        Dim result As Boolean = True

        ' 内容を行番号分、繰り返し。
        Dim i As Integer
        Dim tempData As RestoreDataTemp
        Dim j As Integer
        ' Blocks are checked in file order, and the first failing block stops the loop, so only
        ' one message is shown.
        For i = 0 To fileValues.Count - 1

            ' 必要なデータを取得する。
            tempData = CType(fileValues(i), RestoreDataTemp)

            ' テーブル名について。
            If String.IsNullOrEmpty(tempData.TableName) = True Then
                ' A block missing its table name or row count is rejected first. A negative count
                ' means that line was never read.
                Me.ShowInformationBox(Me, "指定されたファイルはバックアップデータとして使用できません。↓テーブル名が取得できていません。")
                result = False
            ElseIf tempData.RowCount < 0 Then
                Me.ShowInformationBox(Me, "指定されたファイルはバックアップデータとして使用できません。↓データ数が取得できていません。(" & tempData.TableName & ")")
                result = False

                ' 取得した情報に漏れがあるか確認する。
            ElseIf (tempData.FieldKind Is Nothing) OrElse _
                   (tempData.FieldKind.Count < 1) Then
                Me.ShowInformationBox(Me, "指定されたファイルはバックアップデータとして使用できません。↓列情報が取得できていません。(" & tempData.TableName & ")")
                result = False
            ElseIf (tempData.FieldNames Is Nothing) OrElse _
                   (tempData.FieldNames.Count < 1) Then
                Me.ShowInformationBox(Me, "指定されたファイルはバックアップデータとして使用できません。↓列名が取得できていません。(" & tempData.TableName & ")")
                result = False

                ' 取得した情報の件数に漏れがないか確認する。
            ElseIf tempData.FieldNames.Length <> tempData.FieldKind.Length Then
                ' The number of column kinds must equal the number of column names, because both
                ' are indexed by the same column position when SQL is built.
                Me.ShowInformationBox(Me, "指定されたファイルはバックアップデータとして使用できません。↓列情報の列数が一致していません。(" & tempData.TableName & ")")
                result = False
            ElseIf tempData.RowCount <> tempData.RowValue.Count Then
                ' The declared row count must equal the number of data lines read. For example, a
                ' count of 5 with 4 lines fails, which catches truncated files.
                Me.ShowInformationBox(Me, "指定されたファイルはバックアップデータとして使用できません。↓保存データ数が一致していません。(" & tempData.TableName & ")")
                result = False

                ' 取得したデータの件数について、内容がおかしくなっていないかを確認する。
                ' ただし、各行の件数は異なっている場合があるため、ヘッダーの列数が合っていればよしとする。
            Else
                ' Every row must split into as many items as there are column names. A text value
                ' that still held an ASCII comma would fail here.
                For j = 0 To tempData.RowValue.Count - 1
                    If tempData.FieldNames.Length <> _
                        CType(tempData.RowValue(j), String()).Length Then
                        Me.ShowInformationBox(Me, "指定されたファイルはバックアップデータとして使用できません。↓データ内の列数が一致していません。(" & tempData.TableName & ")")
                        result = False
                        Exit For
                    End If
                Next
            End If

            ' エラーが発生した場合は処理を終了します。
            If result = False Then
                ' Stops at the first failing block, so result is False and the message names that
                ' table.
                Exit For
            End If
        Next

        Return result
    End Function

    ' ファイルから取得した情報の中で、必要データをデータベースから取得します。
    Private Function executeRestore_GetSavedPollsData(ByRef pollsTableName As String, _
                                                      ByRef pollsFileData As RestoreDataTemp, _
                                                      ByRef idxPollsCode As Integer, _
                                                      ByRef isPollsCountNeedSame As Boolean, _
                                                      ByRef isPollsPlaceNameNotUpdate As Boolean _
                                                      ) As ArrayList

        ' 結果を保持する変数。
        Dim result As New ArrayList()
        ' isNoProblem decides whether the list or Nothing is returned. Every failure path below
        ' shows its own message first.
        Dim isNoProblem As Boolean = True

        ' 進捗表示を初期化します。
        ' 3：既存データ取得
        Me.setProgressClear(3)
        ' Three steps: loading the table, the count check, and building the result.
        Me.setProgressAdd("既存のデータを確認しています。")

        ' 基本となるデータを取得します。
        Dim sqlString As String
        Dim dtDataTarget As DataTable
        sqlString = "SELECT * FROM [" & pollsTableName & "];"
        dtDataTarget = Nothing
        Try
            ' The whole current 投票区情報 table is loaded once and used for both the count comparison
            ' and the code filter.
            dtDataTarget = AppGlobal.DB.GetDataTable(sqlString)

            ' データベースからの取得が完了したら続ける。

            ' カウントエラーを出す設定。
            Me.setProgressAdd(Nothing)
            ' The file and the database must have the same row count whenever this helper runs,
            ' whichever of the two options caused the call.
            If pollsFileData.RowCount <> dtDataTarget.Rows.Count Then
                Me.ShowInformationBox(Me, pollsTableName & "のデータ件数が現在保存されている件数と異なっています。↓リストアを実施できません。")
                isNoProblem = False
            End If

            ' 件数判定が終了しているならコード値の確認。
            If isNoProblem = True Then

                ' 進捗表示。
                Me.setProgressAdd(Nothing)

                ' 検索の必要があるなら。
                If isPollsPlaceNameNotUpdate = True Then

                    ' コードを条件に情報を検索する。
                    If 0 < pollsFileData.RowCount Then
                        ' Builds a DataTable filter from the file's code items as they appear in
                        ' the file. For example, codes 1, 2 and 3 give "[投票区コード] IN(1,2,3)".
                        sqlString = "[投票区コード] IN("
                        Dim loopTarget As Integer
                        For loopTarget = 0 To pollsFileData.RowValue.Count - 1
                            If 0 < loopTarget Then sqlString &= ","
                            sqlString &= CType(pollsFileData.RowValue(loopTarget), String())(idxPollsCode)
                        Next
                        sqlString &= ")"
                        Dim getRows As DataRow()
                        ' DataTable.Select applies the filter to the loaded rows. With equal
                        ' counts, a match count below the total means some database code is absent
                        ' from the file.
                        getRows = dtDataTarget.Select(sqlString)

                        ' 検索結果の件数が元々のデータと異なる場合。
                        If getRows.Length <> dtDataTarget.Rows.Count Then
                            ' For example, file codes 1, 2, 3 against database codes 1, 2, 4 match
                            ' 2 of 3 rows, and restore is refused.
                            Me.ShowInformationBox(Me, pollsTableName & "のコード値が現在保存されている値と異なっています。↓リストアを実施できません。")
                            isNoProblem = False
                        End If

                        ' 配列破棄。
                        getRows = Nothing
                    End If
                End If
            End If

            ' ここまで問題がなければ、保持する必要がある設定項目を設定する。
            If isNoProblem = True Then

                ' 進捗表示。
                Me.setProgressAdd(Nothing)

                If isPollsPlaceNameNotUpdate = True Then

                    ' レコードをコレクションに追加する。
                    result = New ArrayList()
                    Dim loopCount As Integer
                    For loopCount = 0 To dtDataTarget.Rows.Count - 1
                        Dim resultTargetTemp As New Hashtable()
                        resultTargetTemp("投票区コード") = Me.GetString(dtDataTarget.Rows(loopCount).Item("投票区コード"), String.Empty)
                        resultTargetTemp("投票区名") = Me.GetString(dtDataTarget.Rows(loopCount).Item("投票区名"), String.Empty)
                        resultTargetTemp("投票所名") = Me.GetString(dtDataTarget.Rows(loopCount).Item("投票所名"), String.Empty)
                        result.Add(resultTargetTemp)
                    Next
                End If
            End If
        Catch ex As Exception

            ' エラーの場合。
            Me.ShowErrorBox(AppGlobal.User, pollsTableName & "の情報取得中にエラーが発生しました。", ex, sqlString)
            ' Any failure while loading or filtering is shown with the SQL or filter text that was
            ' in use, and the method returns Nothing.
            isNoProblem = False
        Finally

            ' 正常終了、異常終了にかかわらず、オブジェクトの開放を行います。
            If dtDataTarget IsNot Nothing Then
                dtDataTarget.Dispose()
                dtDataTarget = Nothing
            End If
        End Try

        ' エラーの場合は作成したオブジェクトを開放する。
        If isNoProblem = False Then

            ' 取得できていた情報を破棄。
            Dim loopCount As Integer
            ' Partly built Hashtables are cleared before Nothing is returned.
            For loopCount = 0 To result.Count - 1
                If result(loopCount) IsNot Nothing Then
                    CType(result(loopCount), Hashtable).Clear()
                    result(loopCount) = Nothing
                End If
            Next
            result.Clear()
            result = Nothing
        End If
        Return result
    End Function

    ' リストア時に使用するINSERT文を生成します。
    Private Function executeRestore_GetSqlInsert(ByRef cmdObject As System.Data.Common.DbCommand, _
                                                 ByRef fileData As RestoreDataTemp, _
                                                 ByRef targetRow As Integer _
                                                 ) As String

        ' 値を保持する。
        Dim result As String
        Dim targetColumn As Integer
        ' For example, table T with columns a and b and row items 1 and 'x' gives "INSERT INTO
        ' [T]([a],[b])VALUES(1,'x');".
        result = "INSERT INTO [" & _
                 fileData.TableName & _
                 "]([" & _
                 String.Join("],[", fileData.FieldNames) & _
                 "])VALUES("

        ' データの内容。
        For targetColumn = 0 To fileData.FieldNames.Length - 1

            ' 列の区切り文字。
            If targetColumn > 0 Then
                ' Items are added in column order. Each item is the file text, changed only for
                ' OleDb dates by executeRestore_GetSqlValueText.
                result &= ","
            End If

            ' データの内容。
            result &= Me.executeRestore_GetSqlValueText(cmdObject, _
                                                        fileData.FieldKind(targetColumn), _
                                                        CType(fileData.RowValue(targetRow), String())(targetColumn) _
                                                        )
        Next

        ' SQL終了。
        result &= ");"
        ' The statement ends with a semicolon and is run separately for each session by the
        ' caller.
        Return result
    End Function

    ' リストア時に使用するUPDATE文を生成します。
    Private Function executeRestore_GetSqlUpdate(ByRef cmdObject As System.Data.Common.DbCommand, _
                                                 ByRef fileData As RestoreDataTemp, _
                                                 ByRef targetRow As Integer, _
                                                 ByRef idxKey As Integer, _
                                                 ByRef idxNotUpdadate As Integer() _
                                                 ) As String

        ' 値を保持する。
        Dim result As String
        Dim targetColumn As Integer
        Dim retExecChk As Boolean
        Dim idxNotUpdate As Integer
        ' The SET list is built from the file row, skipping the key column and any column listed
        ' in idxNotUpdadate.
        result = String.Empty

        ' データの内容。
        For targetColumn = 0 To fileData.FieldNames.Length - 1

            ' 変換対象か確認する。
            retExecChk = (targetColumn <> idxKey)
            ' A column listed in idxNotUpdadate is skipped. With columnidxPollsIgnore, any slot
            ' whose column name was not found in the file keeps the array's initial value 0.
            If retExecChk = True Then
                If idxNotUpdadate IsNot Nothing Then
                    For idxNotUpdate = 0 To idxNotUpdadate.Length - 1
                        If targetColumn = idxNotUpdadate(idxNotUpdate) Then
                            retExecChk = False
                            Exit For
                        End If
                    Next
                End If
            End If
            If retExecChk = True Then

                ' 列の区切り文字。
                If String.IsNullOrEmpty(result) = False Then
                    ' A comma goes before every SET item except the first, detected by the result
                    ' string still being empty.
                    result &= ","
                End If

                ' 列情報を追加。
                result &= "[" & fileData.FieldNames(targetColumn) & "]=" & Me.executeRestore_GetSqlValueText(cmdObject, _
                                                                                                             fileData.FieldKind(targetColumn), _
                                                                                                             CType(fileData.RowValue(targetRow), String())(targetColumn) _
                                                                                                             )
            End If
        Next

        ' SQLを完成させる。
        result = "UPDATE [" & fileData.TableName & "] SET " & result
        ' For example, columns 投票区コード, 投票区名, 投票所名 and 住所 with key 0 and skipped columns {2,3} give
        ' "UPDATE [T] SET [投票区名]=v1 WHERE [投票区コード]=v0;".
        result &= " WHERE [投票区コード]=" & CType(fileData.RowValue(targetRow), String())(idxKey) & ";"
        Return result
    End Function

    ' リストア時に値を設定する方法を作成します。
    Private Function executeRestore_GetSqlValueText(ByRef cmdObject As System.Data.Common.DbCommand, _
                                                    ByRef fieldType As FieldTypeKind, _
                                                    ByRef valueString As String) As String

        Dim result As String
        result = valueString
        ' The file text is used as it is, except for date columns when the command is an OleDb
        ' command.
        If TypeOf cmdObject Is OleDb.OleDbCommand Then

            ' Accessで日付の場合。
            Select Case fieldType
                Case FieldTypeKind.TYPE_DATE
                    ' 引用符で囲まれている場合に設定する。
                    If (result.Chars(0) = "'"c) AndAlso (result.Chars(result.Length - 1) = "'"c) Then
                        Dim targetValue As DateTime
                        targetValue = AppGlobal.Format.ParseDate(result.Substring(1, result.Length - 2))
                        ' The quotes are removed and the text is parsed with ParseDate, then
                        ' rebuilt through GetSqlDateTimeValue with False instead of the True used
                        ' when the backup was written.
                        result = AppGlobal.DB.GetSqlDateTimeValue(targetValue, False)
                    End If
            End Select
        End If

        ' 返却する。
        Return result
    End Function

    ' 処理に応じてコントロールの状態を変更します。
    Private Sub setControlEnabled()

        ' リストア、バックアップの状態に応じてパネルの表示を設定します。
        Me.GrbBackup.Enabled = Me.RdoBackup.Checked
        ' Each group box is enabled only for its own action. Execute needs exactly one of the two
        ' radio buttons checked. Hiding the progress panel also clears it after setWait(False).
        Me.GrbRestore.Enabled = Me.RdoRestore.Checked

        ' リストア、バックアップのどちらかが選択されている。
        Me.BtnExecute.Enabled = ((Me.RdoBackup.Checked = True) AndAlso (Me.RdoRestore.Checked = False)) OrElse _
                                ((Me.RdoBackup.Checked = False) AndAlso (Me.RdoRestore.Checked = True))

        ' 進捗表示を非表示にします。
        Me.PnlProgress.Visible = False
    End Sub

    ' 処理を進めて行きます。
    Private Sub setProgressAdd(ByRef stateText As String)

        ' 状態を表示します。
        If stateText IsNot Nothing Then
            ' Nothing keeps the current message and only advances the bar. String.Empty clears the
            ' message and is used as the final step.
            Me.LblProgress.Text = stateText
        End If

        ' 進捗表示を更新します。
        If Me.PgbProgress.Value < Me.PgbProgress.Maximum Then
            ' The value never goes past Maximum, so extra steps after the planned total are
            ' ignored.
            Me.PgbProgress.Value += 1
        End If

        ' 表示を更新します。
        Application.DoEvents()
    End Sub

    ' 処理を初期化します。
    Private Sub setProgressClear(ByRef maxCount As Integer)

        ' 進捗表示を初期化します。
        Me.LblProgress.Text = String.Empty
        Me.PgbProgress.Maximum = maxCount
        ' The message is cleared and the bar restarted for a new stage. Each stage sets its own
        ' total, so the bar refills per stage.
        Me.PgbProgress.Value = Me.PgbProgress.Minimum

        ' 表示を更新します。
        Application.DoEvents()
    End Sub

    ' 処理中の操作制御を行います。
    Private Sub setWait(ByRef isWait As Boolean)

        ' ウェイト中なら。
        If isWait = True Then

            ' 処理中と分かるようにマウスカーソルを変更します。
            Me.Cursor = Cursors.WaitCursor
            ' The form's own cursor and the wait cursor flag are both set for the long synchronous
            ' work that DoEvents keeps repainting.
            Me.UseWaitCursor = True

            ' フォームの閉じるボタンを操作から抹消する。
            Me.CloseBoxEnabled = False

            ' 操作が必要な位置コントロールの制御を不能とします。
            Dim loopAllControls As Integer
            For loopAllControls = 0 To Me.Controls.Count - 1
                ' Every top-level control except the progress panel is disabled, which also blocks
                ' the buttons while DoEvents processes input during the work.
                If Me.Controls(loopAllControls) IsNot Me.PnlProgress Then
                    Me.Controls(loopAllControls).Enabled = False
                End If
            Next

            ' 一部コントロールの表示を初期化します。
            Me.LblProgress.Text = String.Empty
            ' The bar is given a small default range until the first setProgressClear call sets
            ' the real total.
            Me.PgbProgress.Value = 0
            Me.PgbProgress.Minimum = 0
            Me.PgbProgress.Maximum = 1
            Me.PnlProgress.Visible = True
        Else

            ' 制御中のコントロールを有効にします。
            Dim loopAllControls As Integer
            For loopAllControls = 0 To Me.Controls.Count - 1
                ' Every control is enabled first. setControlEnabled then disables again whatever
                ' the current radio selection does not allow.
                Me.Controls(loopAllControls).Enabled = True
            Next

            ' リストア中のみできないコントロール制御を行う。
            Me.setControlEnabled()

            ' フォームの閉じるボタンを操作対象にする。
            Me.CloseBoxEnabled = True

            ' 処理中のマウスカーソルを元に戻します。
            Me.Cursor = Cursors.Default
            ' The form's cursor and close box are restored only after the controls, so the user
            ' cannot close the form while the state is still being restored.
            Me.UseWaitCursor = False
        End If
    End Sub
End Class
