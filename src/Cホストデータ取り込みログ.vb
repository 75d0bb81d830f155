' Writes the import run's logs to timestamped text files through Cテキスト作成: a main log for general,
' update and per-column check messages, and a pair of error logs, A and B, for registration
' failures. Files are opened lazily. Each write method first calls 初期設定, which opens the file on
' first use, records its path in the matching パス_ field and writes the source-file header;
' ホストデータファイル and 文字エンコーディング must therefore be set before the first write. Per-column check
' messages are buffered in mstr論理ログデータ and reach the file only when the parameterless 論理エラーログ出力
' runs. Methods return False on failure and leave the reason in エラー内容.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System
Imports System.Management

Public Class Cホストデータ取り込みログ
    ''' <summary>
    ''' Stays Nothing until the first write or ファイル名指定初期設定 opens it; it is reset to Nothing whenever
    ''' opening fails, so the next call retries.
    ''' </summary>
    Private mobjログ As Cテキスト作成

    ''' <summary>
    ''' Both are opened by 登録エラーログ出力 and both get the row and error line; A then gets the row data
    ''' and B the executed SQL.
    ''' </summary>
    Private mobjエラーログA As Cテキスト作成
    Private mobjエラーログB As Cテキスト作成
    Private mobj異動更新ログ As Cテキスト作成

    ''' <summary>
    ''' Holds the current row's check messages: one header with the whole row, then one block per
    ''' failing column, until 論理エラーログ出力() writes and clears it.
    ''' </summary>
    Private mstr論理ログデータ As String

    Friend パス_取込ログ As String
    Friend パス_異動更新ログ As String
    Friend パス_登録エラーログA As String
    Friend パス_登録エラーログB As String

    Friend ホストデータファイル As String

    Friend 文字エンコーディング As Cテキストベース.EncodingEnum
    ''' <summary>
    ''' When False, any call flagged with bln論理エラー = True returns True without writing.
    ''' </summary>
    Friend Is論理エラーログ出力 As Boolean

    ''' <summary>
    ''' Holds the text copied from whichever Cテキスト作成 instance last failed; later successful calls do
    ''' not clear it.
    ''' </summary>
    Private mstrエラー内容 As String
    Public ReadOnly Property エラー内容() As String
        Get
            エラー内容 = mstrエラー内容
        End Get
    End Property


    '--------------------------------------------------------------------------------
    '機能：単純ログ出力
    '
    '引数：strログデータ
    '
    '備考：
    '
    '--------------------------------------------------------------------------------
    Friend Function 単純ログ出力(ByVal strログデータ As String) As Boolean

        Dim blnRet As Boolean = True

        ' Opens the main log on first use; if that fails, the write is skipped and the reason is
        ' already in mstrエラー内容.
        blnRet = 初期設定()

        If blnRet = True Then
            With mobjログ
                blnRet = .テキスト１行出力(strログデータ)
                If blnRet = False Then
                    mstrエラー内容 = .エラー内容
                End If
            End With
        End If

        Return blnRet

    End Function
    '--------------------------------------------------------------------------------
    '機能：異動更新ログ出力
    '
    '引数：int行番号,blnＤＢ登録結果, blnデータ識別結果, str実行SQL
    '
    '備考：
    '
    '--------------------------------------------------------------------------------
    Friend Function 異動更新ログ出力(ByVal int行番号 As Integer, ByVal blnＤＢ登録結果 As Boolean, ByVal blnデータ識別結果 As Boolean, ByVal str実行SQL As String) As Boolean

        Dim blnRet As Boolean = True

        blnRet = 初期設定()

        If blnRet = True Then
            Dim strログデータ As String
            Dim strログ区分 As String = ""
            ' A failed database result takes precedence: 論理エラー appears only when registration
            ' succeeded but the data check failed, e.g. True/False gives 論理エラー and False/False
            ' gives 登録エラー.
            If blnＤＢ登録結果 = False Then
                strログ区分 = "登録エラー"
            ElseIf blnデータ識別結果 = False Then
                strログ区分 = "論理エラー"
            Else
                strログ区分 = "正常登録"
            End If
            ' Each entry starts on a new, tab-indented line; for example, row 12 with a failed
            ' check gives CRLF, tab, 行12, tab, 論理エラー, tab, 実行SQL「…」.
            strログデータ = vbCrLf & vbTab & "行" & int行番号.ToString
            strログデータ &= vbTab & strログ区分
            strログデータ &= vbTab & "実行SQL「" & str実行SQL & "」"

            With mobjログ
                blnRet = .テキスト１行出力(strログデータ)
                If blnRet = False Then
                    mstrエラー内容 = .エラー内容
                End If
            End With
        End If

        Return blnRet

    End Function
    '--------------------------------------------------------------------------------
    '機能：登録エラーログ出力
    '
    '引数：int行番号
    '      str項目別データ
    '      strエラー内容
    '      str実行SQL
    '
    '備考：
    '
    '--------------------------------------------------------------------------------
    Friend Function 登録エラーログ出力(ByVal int行番号 As Integer, ByRef str項目別データ() As String, ByVal strエラー内容 As String, ByVal str実行SQL As String) As Boolean

        Dim blnRet As Boolean = True

        ' B is opened only if A opened, so a failure opening A returns False before anything is
        ' written to either file.
        blnRet = 初期設定(mobjエラーログA, "取込エラーＡ", パス_登録エラーログA)
        If blnRet = True Then
            blnRet = 初期設定(mobjエラーログB, "取込エラーＢ", パス_登録エラーログB)
        End If

        If blnRet = True Then
            Dim strログデータA1 As String
            Dim strログデータA2 As String
            Dim strログデータB1 As String

            strログデータA1 = vbCrLf & vbTab & "行" & int行番号.ToString
            strログデータA1 &= vbTab & "エラー内容「" & strエラー内容 & "」"
            strログデータA2 = vbCrLf & vbTab & "データ「" & 項目結合(str項目別データ) & "」"
            strログデータB1 = vbCrLf & vbTab & "実行SQL「" & str実行SQL & "」"

            With mobjエラーログA
                ' The second line is written only if the first succeeded.
                blnRet = .テキスト１行出力(strログデータA1)
                If blnRet = True Then
                    blnRet = .テキスト１行出力(strログデータA2)
                End If
                If blnRet = False Then
                    mstrエラー内容 = .エラー内容
                End If
            End With

            With mobjエラーログB
                ' B is written even when A's write failed, and B's outcome becomes the method's
                ' return value.
                blnRet = .テキスト１行出力(strログデータA1)
                If blnRet = True Then
                    blnRet = .テキスト１行出力(strログデータB1)
                End If
                If blnRet = False Then
                    mstrエラー内容 = .エラー内容
                End If
            End With
        End If

        Return blnRet

    End Function
    ''' <summary>
    ''' Joins the fields with plain commas and no quoting, e.g. {"a","b","c"} gives "a,b,c"; an
    ''' empty array has upper bound -1, so the loop never runs and "" is returned.
    ''' </summary>
    Private Function 項目結合(ByRef str文字列配列() As String) As String
        Dim blnRet As Boolean = True
        Dim int As Integer
        Dim strRet As String = ""
        For int = 0 To str文字列配列.GetUpperBound(0)
            strRet &= str文字列配列(int)
            If int < str文字列配列.GetUpperBound(0) Then
                strRet &= ","
            End If
        Next
        Return strRet
    End Function


    Friend Function ログ出力(ByVal strログデータ As String, Optional ByVal bln論理エラー As Boolean = False) As Boolean

        Dim blnRet As Boolean = True
        ' A suppressed check message counts as success, so callers need not test the flag
        ' themselves.
        If Is論理エラーログ出力 = False AndAlso bln論理エラー = True Then
            Return blnRet
        End If

        blnRet = 初期設定()

        If blnRet = True Then
            With mobjログ
                blnRet = .テキスト１行出力(vbCrLf & vbTab & "エラー内容「" & strログデータ & "」")
                If blnRet = False Then
                    mstrエラー内容 = .エラー内容
                End If
            End With
        End If

        Return blnRet

    End Function

    ''' <summary>
    ''' Writes the buffered row. An empty buffer returns True without touching the file. The buffer
    ''' is cleared even when the write fails, so the same row is never written twice.
    ''' </summary>
    Friend Function 論理エラーログ出力() As Boolean

        Dim blnRet As Boolean = True

        If mstr論理ログデータ = "" Then
            Return blnRet
        End If

        With mobjログ
            blnRet = .テキスト１行出力(mstr論理ログデータ)
            mstr論理ログデータ = ""
            If blnRet = False Then
                mstrエラー内容 = .エラー内容
            End If
        End With

        Return blnRet

    End Function

    ''' <summary>
    ''' Adds one failing column to the buffer. The header (row number, 強制登録不可 when bln強制登録可 is
    ''' False, and the whole row via テキスト１行ＣＳＶ形式編集) is built only while the buffer is empty, so
    ''' callers must flush with 論理エラーログ出力() between rows; otherwise the next row's columns fall
    ''' under the previous header.
    ''' </summary>
    Friend Function 論理エラーログ出力(ByVal int行番号 As Integer, ByVal int列番号 As Integer, ByVal str列名 As String, ByRef str項目別データ() As String, ByVal str項目別エラー As String, Optional ByVal bln論理エラー As Boolean = False, Optional ByVal bln強制登録可 As Boolean = False) As Boolean
        Dim blnRet As Boolean = True
        If Is論理エラーログ出力 = False AndAlso bln論理エラー = True Then
            Return blnRet
        End If

        blnRet = 初期設定()

        If blnRet = True Then

            If mstr論理ログデータ = "" Then
                With mobjログ
                    mstr論理ログデータ = vbCrLf
                    mstr論理ログデータ &= vbTab & "行" & int行番号 & IIf(bln強制登録可, " ", " 強制登録不可").ToString
                    mstr論理ログデータ &= vbTab & "データ「"
                    mstr論理ログデータ &= .テキスト１行ＣＳＶ形式編集(str項目別データ)
                    mstr論理ログデータ &= "」"
                End With
            End If
            ' A negative column number records only the row header; otherwise int列番号 must be a
            ' valid index into str項目別データ.
            If int列番号 >= 0 Then
                mstr論理ログデータ &= vbCrLf
                ' + binds tighter than &, so column index 0 is shown as 列:1.
                mstr論理ログデータ &= vbTab & "列:" & int列番号 + 1
                mstr論理ログデータ &= vbTab & str列名
                mstr論理ログデータ &= vbTab & "データ「" & str項目別データ(int列番号) & "」"
                mstr論理ログデータ &= vbTab & "エラー内容「" & str項目別エラー & "」"
            End If
        End If

        Return blnRet

    End Function
    ''' <summary>
    ''' Supplies the header line written at the top of each log file; it is empty when no source
    ''' file is set.
    ''' </summary>
    Friend Function 読み込みファイル名() As String
        Dim strRet As String = ""
        If ホストデータファイル <> "" Then
            strRet = "読み込みファイル名" & vbTab & ホストデータファイル
        End If
        Return strRet
    End Function

    ''' <summary>
    ''' A new main log also empties the check-message buffer, so a partly built row left over from
    ''' before ファイルClose is dropped.
    ''' </summary>
    Private Function 初期設定() As Boolean
        Dim blnRet As Boolean = True

        If mobjログ Is Nothing Then
            mstr論理ログデータ = ""
            mobjログ = New Cテキスト作成

            With mobjログ
                パス_取込ログ = ログ出力フォルダ() & "取込" & AppGlobal.Format.ToGG(Now, "yyyyMMdd_HHmmss") & ".log"
                blnRet = .Open(パス_取込ログ, 文字エンコーディング)
                If blnRet = True Then
                    blnRet = .テキスト１行出力(読み込みファイル名)
                End If
                If blnRet = False Then
                    mstrエラー内容 = .エラー内容
                End If
            End With
            If blnRet = False Then
                ' Dropping the failed instance lets the next call try again with a new file name.
                mobjログ = Nothing
            End If
        End If

        Return blnRet
    End Function
    ''' <summary>
    ''' Does the same lazy open for a log held in the caller's field. objログ and strフルパス are ByRef,
    ''' so the new instance and its path land in that field and its パス_ field; unlike the other
    ''' overload, this one leaves the buffer alone.
    ''' </summary>
    Private Function 初期設定(ByRef objログ As Cテキスト作成, ByVal strログファイル名 As String, ByRef strフルパス As String) As Boolean
        Dim blnRet As Boolean = True

        If objログ Is Nothing Then
            objログ = New Cテキスト作成

            With objログ
                strフルパス = ログ出力フォルダ() & strログファイル名 & AppGlobal.Format.ToGG(Now, "yyyyMMdd_HHmmss") & ".log"
                blnRet = .Open(strフルパス, 文字エンコーディング)
                If blnRet = True Then
                    blnRet = .テキスト１行出力(読み込みファイル名)
                End If
                If blnRet = False Then
                    mstrエラー内容 = .エラー内容
                End If
            End With
            If blnRet = False Then
                objログ = Nothing
            End If
        End If

        Return blnRet
    End Function

    ''' <summary>
    ''' Opens the main log under a caller-chosen name, in strパス if given or else the error-log
    ''' folder. It takes effect only before any other write, because once mobjログ exists it returns
    ''' True without changes; it writes no header line.
    ''' </summary>
    Friend Function ファイル名指定初期設定(ByVal strログファイル名 As String, Optional ByVal strパス As String = "") As Boolean
        Dim blnRet As Boolean = True

        If mobjログ Is Nothing Then
            mobjログ = New Cテキスト作成

            With mobjログ
                パス_取込ログ = strログファイル名 & AppGlobal.Format.ToGG(Now, "yyyyMMdd_HHmmss") & ".log"
                If strパス <> "" Then
                    ' Adds a missing trailing backslash, so strパス values X and X\ both give X\
                    ' followed by the name and timestamp.
                    If strパス.EndsWith("\") = False Then
                        strパス &= "\"
                    End If
                    パス_取込ログ = strパス & パス_取込ログ
                Else
                    パス_取込ログ = ログ出力フォルダ() & パス_取込ログ
                End If
                blnRet = .Open(パス_取込ログ, 文字エンコーディング)
                If blnRet = False Then
                    mstrエラー内容 = .エラー内容
                End If
            End With
            If blnRet = False Then
                mobjログ = Nothing
            End If
        End If

        Return blnRet
    End Function

    Private Function ログ出力フォルダ() As String
        ' The trailing separator lets callers append a file name directly.
        Return AppGlobal.System.ErrorLogDirFullPath & "\"
    End Function

    ''' <summary>
    ''' Each log is closed and reset to Nothing, so any later write opens a fresh timestamped file.
    ''' </summary>
    Public Sub ファイルClose()
        If mobjログ IsNot Nothing Then
            mobjログ.Close()
            mobjログ = Nothing
        End If
        If mobjエラーログA IsNot Nothing Then
            mobjエラーログA.Close()
            mobjエラーログA = Nothing
        End If
        If mobjエラーログB IsNot Nothing Then
            mobjエラーログB.Close()
            mobjエラーログB = Nothing
        End If
    End Sub

    Public Sub New()
        mobjログ = Nothing

        mobjエラーログA = Nothing
        mobjエラーログB = Nothing
        mobj異動更新ログ = Nothing

        mstr論理ログデータ = ""

        パス_取込ログ = ""
        パス_異動更新ログ = ""
        パス_登録エラーログA = ""
        パス_登録エラーログB = ""

        ホストデータファイル = ""

    End Sub

End Class
