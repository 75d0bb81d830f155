' Wraps common file chores for a Windows Forms program. It offers open and save-as dialogs that
' hand the chosen path back through a ByRef argument, and Shift_JIS CSV reading and writing
' between a file and a List of String arrays. It also offers a free-space query and a copy with
' optional folder creation and an overwrite prompt. The methods share no state, and failures come
' back as return codes (False or -1) rather than exceptions.
Option Compare Text
Option Explicit On

Imports System.IO
Imports System.Text

Public Class clsFileBase
    '*****************************************************
    '* 機能   ： ファイルオープンダイアログ
    '* 返却値 ： 
    '* 備考   ：
    '* create ： 
    '*****************************************************
    Public Function OpenFileDlg(ByRef filename As String, ByVal filter As String, Optional ByVal inidir As String = "") As Boolean
        ' filename is both input and output: its value seeds the dialog and is replaced only when
        ' the user presses OK, so on Cancel the caller keeps its old value and gets False.
        OpenFileDlg = False

        'ファイルを開くダイアログボックスの作成
        Dim dlg As New OpenFileDialog()

        dlg.FileName = filename     'デフォルトのファイル名
        If inidir <> "" Then
            dlg.InitialDirectory = inidir   '起動ディレクトリの設定
        Else
            ' With no inidir the dialog starts in the process current directory; RestoreDirectory
            ' below puts that directory back after the dialog closes, so browsing does not move
            ' where later relative paths resolve.
            dlg.InitialDirectory = System.IO.Directory.GetCurrentDirectory  '起動ディレクトリの設定
        End If
        dlg.Filter = filter 'フィルタの設定
        dlg.FilterIndex = 0         '最初に表示するフィルタの設定
        dlg.Title = "開くファイルを選択してください"    'タイトルの設定
        dlg.RestoreDirectory = True 'ディレクトリを記憶する

        'ダイアログボックスを表示する
        If dlg.ShowDialog() = DialogResult.OK Then
            filename = dlg.FileName
            'ファイルを開く時の処理
            OpenFileDlg = True
        End If
    End Function

    '*****************************************************
    '* 機能   ： 名前を付けて保存ダイアログ
    '* 返却値 ： TRUE  - 継続, FALSE - 中止
    '* 備考   ：
    '* create ： 
    '*****************************************************
    Public Function SaveAsDlg(ByRef filename As String, ByVal filter As String, Optional ByVal inidir As String = "") As Boolean
        SaveAsDlg = False

        '名前を付けて保存ダイアログボックスを作成
        Dim dlg As New SaveFileDialog()

        dlg.FileName = filename     'デフォルトのファイル名
        If inidir <> "" Then
            dlg.InitialDirectory = inidir  '起動ディレクトリの設定
        Else
            dlg.InitialDirectory = System.IO.Directory.GetCurrentDirectory  '起動ディレクトリの設定
        End If
        dlg.Filter = filter 'フィルタの設定
        dlg.FilterIndex = 0                     '最初に表示するフィルタの設定
        dlg.Title = "保存先のファイルを選択してください"    'タイトルの設定
        dlg.RestoreDirectory = True             'ディレクトリを記憶する


        '名前を付けて保存ダイアログボックスを表示する
        If dlg.ShowDialog() = DialogResult.OK Then
            filename = dlg.FileName
            'ファイルを保存する時の処理
            SaveAsDlg = True
        End If
    End Function

    '*****************************************************
    '* 機能   ： CSVを読み込む
    '* 返却値 ： TRUE  - 成功, FALSE - 失敗
    '* 備考   ：
    '* create ： 
    '*****************************************************
    Public Function ReadCsv(ByVal fullpath As String, ByRef csvrecord As List(Of String())) As Boolean
        ' Returns True with an empty list when the file does not exist and False when it cannot be
        ' read. Otherwise it returns True only if at least one row was added, so a file holding
        ' only blank or # lines gives False.
        Dim bRet As Boolean = True
        Dim dataText As String = ""
        Dim row As String() = Nothing

        'リストをクリア
        csvrecord.Clear()

        If System.IO.File.Exists(fullpath) = False Then
            bRet = True
            Return bRet
        End If

        'CSVファイルを開く
        Dim fs As FileStream
        Dim lines() As String
        If bRet = True Then
            Try
                Dim enc As Encoding = Encoding.GetEncoding("Shift_JIS")

                ' FileShare.ReadWrite lets the file be read while another process still has it
                ' open for writing.
                fs = New FileStream(fullpath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)

                Dim sr As New StreamReader(fs, enc)
                dataText = sr.ReadToEnd

                'リソースを解放する
                sr.Close()
                sr.Dispose()
                fs.Close()

            Catch ex As Exception
                bRet = False
            End Try
        End If

        '読み込んだCSVを解析し、リストへセット
        If bRet = True Then
            Try
                bRet = False

                'CR→LFへ変換
                dataText = dataText.Replace(Chr(13), Chr(10))  'vbCrLF→vbLF
                '空行を削除
                Dim WorkStr1 = Chr(10) & Chr(10)
                dataText = dataText.Replace(WorkStr1, Chr(10))
                lines = dataText.Split(Chr(10))

                For Each WorkStr2 In lines
                    ' Replace does not collapse every run of line breaks, so empty lines can
                    ' survive it; this length test is what drops them, and lines starting with #
                    ' are skipped as comments.
                    If WorkStr2.Trim.Length > 0 Then
                        If WorkStr2.Substring(0, 1) <> "#" Then
                            ' Fields are split on every comma with no quote handling, so a quoted
                            ' field containing a comma becomes two fields.
                            row = WorkStr2.Split(","c)
                            If row.Count > 0 Then
                                csvrecord.Add(row)
                                bRet = True
                            End If
                        End If
                    End If
                Next
            Catch ex As Exception
            End Try
        End If

        Return bRet
    End Function


    ''' <summary>
    ''' Overwrites fullpath in Shift_JIS, one row per line joined by commas with CRLF endings, which
    ''' ReadCsv can read back as long as no field holds a comma or line break.
    ''' </summary>
    Public Function WriteCSV(ByVal fullpath As String, ByRef csvrecord As List(Of String())) As Boolean
        Dim bRet As Boolean
        Dim sw As StreamWriter = Nothing

        Try
            Dim enc As Encoding = Encoding.GetEncoding("Shift_JIS")

            sw = New StreamWriter(fullpath, False, enc)

            If csvrecord.Count > 0 Then
                For Each row As String() In csvrecord
                    ' Zero-length rows are skipped, and bRet turns True only once a row is
                    ' written.
                    If row.Count > 0 Then
                        Dim wrow As String = String.Join(",", row)
                        wrow += vbCrLf
                        sw.Write(wrow)
                        bRet = True
                    End If
                Next
            Else
                ' An empty list leaves an empty file and counts as success.
                sw.Write("")
                bRet = True
            End If

        Catch ex As Exception
            bRet = False
        Finally
            If sw IsNot Nothing Then
                sw.Close()
                sw.Dispose()
            End If
        End Try

        Return bRet
    End Function


    '*****************************************************
    '* 機能   ： ドライブの空きディスク容量を取得する
    '* 返却値 ： 空きディスク容量
    '* 備考   ：
    '* create ： 
    '*****************************************************
    Public Function GetDiskFreeSpace(ByVal drv As String) As Long
        ' Returns TotalFreeSpace, which ignores per-user quotas, or -1 when drv is not a valid
        ' drive or the drive is not ready.
        Try
            Dim di As System.IO.DriveInfo
            di = New System.IO.DriveInfo(drv)
            Return di.TotalFreeSpace
        Catch ex As Exception
            Return -1
        End Try
    End Function


    '*****************************************************
    '* 機能   ： ファイルを上書きコピーする
    '* 返却値 ： -1( 異常), 0(コピースキップ), 1(コピー)
    '* 備考   ：
    '* create ： 
    '*****************************************************
    Public Function FileCopy(ByVal src As String, ByVal dst As String, _
                           ByVal create As Boolean, ByVal chk As Boolean) As Integer
        Dim bContinu As Boolean
        Dim dlgret As DialogResult

        FileCopy = 0
        bContinu = True

        Try
            'フォルダが無い場合は作成する
            If create = True Then
                ' The destination folder, with any missing parents, is made before the copy.
                Dim dirpath = System.IO.Path.GetDirectoryName(dst)
                If System.IO.Directory.Exists(dirpath) = False Then
                    System.IO.Directory.CreateDirectory(dirpath)
                End If
            End If
            '上書き確認
            If chk = True Then
                ' Only an existing dst prompts; Button2 (No) is the default, so pressing Enter
                ' declines the overwrite and the result is 0.
                If System.IO.File.Exists(dst) = True Then
                    dlgret = MessageBox.Show(dst & "は既に存在します。上書きしてもよろしいですか？", "確認", _
                                             MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
                                             MessageBoxDefaultButton.Button2)
                    If dlgret <> DialogResult.Yes Then
                        bContinu = False
                    End If
                End If
            End If

            If bContinu = True Then
                ' Overwrite is passed as True because any confirmation has already happened above.
                System.IO.File.Copy(src, dst, True)
                FileCopy = 1
            Else
                FileCopy = 0
            End If

        Catch ex As Exception
            FileCopy = -1
        End Try
    End Function

End Class
