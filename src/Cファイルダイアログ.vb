' Wraps the Windows Forms save-file, open-file and folder-browser dialogs. The caller passes a
' starting folder and a default name, and gets back the chosen path in a ByRef argument together
' with a True/False result. The fields ダイアログタイトル, フィルター and フィルターデフォルトNo are shared by all three
' methods and are read at call time; when they are left empty, each method supplies its own title
' and filter. Each method builds its dialog, shows it modally, copies the result back only on OK,
' and then disposes the dialog.
Option Compare Text
Option Strict Off
Option Explicit On

Public Class Cファイルダイアログ

    ''' <summary>
    ''' Written only by ファイル保存's exception handler, which stores ex.Message here; since a cancel and
    ''' a failure both return False, this is how a caller tells them apart.
    ''' </summary>
    Friend strエラー情報 As String = ""

    ''' <summary>
    ''' Empty means each method uses its own default text; フォルダ選択 puts this value into the dialog's
    ''' Description rather than a title.
    ''' </summary>
    Friend ダイアログタイトル As String = ""

    ''' <summary>
    ''' Uses the dialog filter format of description|pattern pairs; empty selects each method's
    ''' built-in default, and the save and open defaults differ.
    ''' </summary>
    Friend フィルター As String = ""
    ''' <summary>
    ''' One-based index into the filter pairs, read only when フィルター is set; for example, with
    ''' フィルター_dat_csv_txt the value 3 preselects the text-file entry.
    ''' </summary>
    Friend フィルターデフォルトNo As Integer = 0
    ''' <summary>
    ''' Each constant ends with the all-files pair, so that pair is always the highest index: 2 in
    ''' フィルター_txt, 3 in フィルター_dat_csv, 4 in フィルター_dat_csv_txt.
    ''' </summary>
    Friend Const フィルター_all As String = "すべてのファイル(*.*)|*.*"
    Friend Const フィルター_txt As String = "テキストファイル(*.txt)|*.txt|すべてのファイル(*.*)|*.*"
    Friend Const フィルター_dat_csv As String = "ＤＡＴファイル(*.dat)|*.dat|ＣＳＶファイル(*.csv)|*.csv|すべてのファイル(*.*)|*.*"
    Friend Const フィルター_dat_csv_txt As String = "ＤＡＴファイル(*.dat)|*.dat|ＣＳＶファイル(*.csv)|*.csv|テキストファイル(*.txt)|*.txt|すべてのファイル(*.*)|*.*"
    Friend Const フィルター_txt_csv As String = "テキストファイル(*.txt)|*.txt|ＣＳＶファイル(*.csv)|*.csv|すべてのファイル(*.*)|*.*"

    '--------------------------------------------------------------------------
    '機能：ファイル保存
    '
    '引数：str保存先フォルダー, Str保存ファイル名
    '
    '戻り：True:OK　False:キャンセル
    '
    '備考：
    '
    '--------------------------------------------------------------------------
    Friend Function ファイル保存(ByVal str保存先フォルダー As String, ByRef str保存ファイル名 As String) As Boolean

        Dim blnRet As Boolean = False

        Dim _
        File_Dlg As New SaveFileDialog

        ' The dialog setup sits inside Try, so a str保存先フォルダー of Nothing, whose Length access
        ' throws, returns False with the message in strエラー情報 instead of propagating to the caller.
        Try
            With File_Dlg
                '表示するタイトル
                If ダイアログタイトル = "" Then
                    .Title = "ファイル出力先の選択"
                Else
                    .Title = ダイアログタイトル
                End If

                '「ファイルの種類」に表示するフィルタ
                If フィルター = "" Then
                    ' Text files come first in the save default, so index 1 preselects *.txt.
                    .Filter = フィルター_txt
                    .FilterIndex = 1
                Else
                    .Filter = フィルター
                    .FilterIndex = フィルターデフォルトNo
                End If
                'デフォルトのファイル名
                .FileName = str保存ファイル名
                'デフォルトのディレクトリ
                If str保存先フォルダー.Length <> 0 Then
                    .InitialDirectory = str保存先フォルダー
                Else
                    ' An empty folder argument opens the dialog in the user's Documents folder.
                    .InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
                End If
                'ダイアログ消化時ワーキングディレクトリを元に戻す
                .RestoreDirectory = True

                'rem ダイアログを表示する
                If .ShowDialog() = DialogResult.OK Then
                    ''「開く」がクリックされたときの処理
                    str保存ファイル名 = .FileName
                    ' On cancel the ByRef name keeps the value the caller passed in.
                    blnRet = True
                End If

            End With

        Catch _
        ex As Exception

            strエラー情報 = ex.Message

        Finally
            ' Runs on success, cancel and exception alike, so the dialog is always released.
            File_Dlg.Dispose()
        End Try

        Return blnRet

    End Function

    '--------------------------------------------------------------------------
    '機能：ファイル選択
    '
    '引数：str指定フォルダー, str指定ファイル名
    '
    '戻り：True:OK　False:キャンセル
    '
    '備考：
    '
    '--------------------------------------------------------------------------
    Friend Function ファイル選択(ByVal str指定フォルダー As String, ByRef str指定ファイル名 As String) As Boolean

        Dim blnRet As Boolean = False
        Dim File_Dlg As New OpenFileDialog

        With File_Dlg
            'デフォルトのファイル名
            .FileName = str指定ファイル名
            'デフォルトのディレクトリ
            If str指定フォルダー.Length <> 0 Then
                .InitialDirectory = str指定フォルダー
            Else
                .InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
            End If
            '「ファイルの種類」に表示するフィルタ
            If フィルター = "" Then
                ' Same pairs as フィルター_dat_csv; index 3 preselects the all-files entry rather than
                ' dat.
                .Filter = "ＤＡＴファイル(*.dat)|*.dat|ＣＳＶファイル(*.csv)|*.csv|すべてのファイル(*.*)|*.*"
                .FilterIndex = 3
            Else
                .Filter = フィルター
                .FilterIndex = フィルターデフォルトNo
            End If
            'rem ダイアログのタイトル
            If ダイアログタイトル = "" Then
                .Title = "使用するファイルを選択してください"
            Else
                .Title = ダイアログタイトル
            End If
            'ダイアログ消化時ワーキングディレクトリを元に戻す
            .RestoreDirectory = True

            'rem [参照]ボタンを押すとファイルが存在する旨のメッセージが表示
            .CheckFileExists = True

            'rem [参照]ボタンを押すとパスが存在する旨のメッセージが表示
            .CheckPathExists = True

            'rem ダイアログを表示する
            If .ShowDialog() = DialogResult.OK Then
                ''「開く」がクリックされたときの処理
                str指定ファイル名 = .FileName
                blnRet = True
            End If

        End With

        File_Dlg.Dispose()

        Return blnRet

    End Function
    ''' <summary>
    ''' strパス is both the folder preselected when the dialog opens and, on OK, the folder chosen.
    ''' Because VB's = treats Nothing as "", a Nothing path also starts in Documents. With
    ''' RootFolder set to Desktop, the whole desktop tree can be browsed.
    ''' </summary>
    Friend Function フォルダ選択(ByRef strパス As String) As Boolean
        Dim blnRet As Boolean = False
        Dim objDialog As New FolderBrowserDialog

        With objDialog
            If ダイアログタイトル = "" Then
                .Description = "フォルダを選択してください"
            Else
                .Description = ダイアログタイトル
            End If

            'ルートフォルダを指定する
            .RootFolder = System.Environment.SpecialFolder.Desktop
            'デフォルトパス
            If strパス = "" Then
                .SelectedPath = My.Computer.FileSystem.SpecialDirectories.MyDocuments
            Else
                .SelectedPath = strパス
            End If

            'フォルダ作成ボタン
            .ShowNewFolderButton = True

            If .ShowDialog = DialogResult.OK Then
                strパス = .SelectedPath
                blnRet = True
            End If
        End With

        objDialog.Dispose()

        Return blnRet
    End Function
End Class
