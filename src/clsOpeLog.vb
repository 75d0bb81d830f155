' Appends time-stamped lines to a daily Shift_JIS CSV log and prunes old days. PutLog builds each
' line and appends it to LOG plus yyyyMMdd plus .csv under OutputDir. On the first call of each
' new day it calls DeleteOldLogFiles, keeping only the newest KeepCnt files. The settings are
' shared fields, and DefaultSetting must run first: until then m_Enabled is 0 and PutLog returns
' True without writing.
Option Explicit On

Imports System.IO
Imports System.Text

Public Class clsOpeLog
    Public Enum LOGTYP
        INF    'インフォメーション
        OPE    '操作
        WAN    '警告
        ERR    'エラー
    End Enum

    Private Shared m_Enabled As Integer     'ログ本体が有効ならば１
    Private Shared m_OutputDir As String    'ログ本体出力ディレクトリ

    Private Shared m_KeepCnt As Integer     '保存数(日)
    ''' <summary>
    ''' Starts as DateTime.MinValue, so the first PutLog of a run always triggers pruning.
    ''' </summary>
    Private Shared m_PrevDateTime As DateTime  '前回操作(年月日)


    Public Shared Property Enabled() As Integer
        Get
            Return m_Enabled
        End Get
        Set(ByVal value As Integer)
            m_Enabled = value
        End Set
    End Property

    Public Shared Property OutputDir() As String
        Get
            Return m_OutputDir
        End Get
        Set(ByVal value As String)
            m_OutputDir = value
        End Set
    End Property

    Public Shared Property KeepCnt() As Integer
        Get
            Return m_KeepCnt
        End Get
        Set(ByVal value As Integer)
            m_KeepCnt = value
        End Set
    End Property

    '*****************************************************
    '* 機能   ： 既定値設定（有効、起動フォルダ\Log、７日保存）
    '*****************************************************
    Public Shared Sub DefaultSetting()
        m_Enabled = 1
        ' Application.StartupPath ties the folder to the program's location, not to the current
        ' directory.
        m_OutputDir = System.IO.Path.Combine(Application.StartupPath, "Log")
        m_KeepCnt = 7
    End Sub

    '*****************************************************
    '* 機能   ： ログ出力
    '* 返却値 ： True - 成功, False - 失敗
    '* 備考   ： 
    '* create ： 
    '*****************************************************
    Public Shared Function PutLog(ByVal typ As LOGTYP, ByVal logmsg As String) As Boolean
        Dim bRet As Boolean = False

        '操作ログが無効ならば終了
        If Enabled = 0 Then
            ' A disabled log still reports success, so callers cannot tell it apart from a real
            ' write.
            Return True
        End If

        '現在時刻を取得
        Dim dt As DateTime = DateTime.Now

        'ログファイル名を作成 LOGyyyyMMdd.csv形式
        Dim fn As String = "LOG" & dt.ToString("yyyyMMdd") & ".csv"
        Dim fullpath As String = System.IO.Path.Combine(m_OutputDir, fn)

        '出力用テキスト
        Dim putText As String = ""
        ' Each line is date,time,type,message; the message is not escaped, so commas in it add
        ' extra fields.
        putText += dt.ToString("yyyy/MM/dd") & ","       '年月日
        putText += dt.ToString("HH:mm:ss") & ","       '時間
        If typ = LOGTYP.INF Then
            putText += "INF"
        ElseIf typ = LOGTYP.OPE Then
            putText += "OPE"
        ElseIf typ = LOGTYP.WAN Then
            putText += "WAN"
        ElseIf typ = LOGTYP.ERR Then
            putText += "ERR"
        End If
        putText += ","                              'カンマ
        putText += logmsg                           'ログ情報
        putText += vbCrLf

        '作業用文字列
        Dim WorkStr As String = fullpath
        Dim sw As StreamWriter = Nothing

        Try
            'フォルダが無い場合は作成する
            If Not System.IO.Directory.Exists(m_OutputDir) Then
                System.IO.Directory.CreateDirectory(m_OutputDir)
            End If
            '文字列をファイルに書き込む
            Dim enc As Encoding = Encoding.GetEncoding("Shift_JIS")
            ' Append mode keeps earlier lines of the same day, and a new day gives a new file
            ' name.
            sw = New StreamWriter(WorkStr, True, enc)             '指定されたファイルに追記
            sw.Write(putText)

            bRet = True
        Catch ex As Exception
            bRet = False
        Finally
            If sw IsNot Nothing Then
                sw.Close()
                sw.Dispose()
            End If
        End Try

        '前回操作日とログに出力時間が異なる場合、古いログを削除する
        If (m_PrevDateTime.Year <> dt.Year) Or _
           (m_PrevDateTime.Month <> dt.Month) Or _
           (m_PrevDateTime.Day <> dt.Day) Then
            Call DeleteOldLogFiles(dt)
        End If

        'ログ日付セーブ
        m_PrevDateTime = dt

        Return bRet
    End Function


    '*****************************************************
    '* 機能   ： 古いログを削除する
    '* 返却値 ： True - 成功, False - 失敗
    '* 備考   ： 
    '* create ： 
    '*****************************************************
    Public Shared Function DeleteOldLogFiles(ByVal dt As DateTime) As Boolean
        Dim bRet As Boolean = True

        ' A missing or unreadable folder makes GetFiles throw; that is reported as False.
        Dim FileList() As String = Nothing
        Try
            FileList = System.IO.Directory.GetFiles(m_OutputDir, "LOG*.csv")
        Catch ex As Exception
            Return False
        End Try
        If FileList IsNot Nothing Then
            ' Sorting full paths gives date order because each name is LOG plus an eight-digit
            ' date; any other file matching LOG*.csv is counted and sorted too.
            If FileList.Count > m_KeepCnt Then
                'ファイル名でソートする（昇順）
                Array.Sort(FileList)

                ' Example: 9 files with KeepCnt 7 make ii run from 0 to 1, deleting the two
                ' oldest.
                For ii = 0 To (FileList.Count - m_KeepCnt - 1)
                    Try
                        System.IO.File.Delete(FileList(ii))
                    Catch ex As Exception
                        ' A file that cannot be deleted makes the result False, but the loop goes
                        ' on with the rest.
                        bRet = False
                    End Try
                Next
            End If
        End If

        Return bRet
    End Function

End Class
