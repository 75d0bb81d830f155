' Runs start-up and shutdown: Main turns on visual styles, then calls AppInit and AppEnd straight
' after it whatever AppInit returned. AppInit must begin with GlobalInit and DefaultSetting so the
' version text and log folder exist before the first PutLog.
Option Explicit On

Imports System.IO

Public Class clsMain

    Public Shared Sub Main()
        Call System.Windows.Forms.Application.EnableVisualStyles()

        Dim RetBool As Boolean = AppInit()
        RetBool = AppEnd()
    End Sub

    '****************************************************************
    '* 機能   ： アプリケーション初期化
    '* 返却値 ： True - 成功, False - 失敗
    '* 備考   ： 大域変数の初期化とパラメータファイルの読み込みを行う
    '* create ： 
    '****************************************************************
    Public Shared Function AppInit() As Boolean
        Dim bRet As Boolean = True

        Call clsGlobal.GlobalInit()

        '操作ログ初期化
        If bRet = True Then
            Call clsOpeLog.DefaultSetting()
            Call clsOpeLog.PutLog(clsOpeLog.LOGTYP.INF, "☆☆☆" & clsGlobal.g_VerInfo.Comments & "起動☆☆☆")
            bRet = clsGlobal.g_ErrMng.ReadErrorCsv
            Call clsOpeLog.PutLog(clsOpeLog.LOGTYP.INF, "エラー定義ファイルリード(" & bRet.ToString & ")")

            'エラー定義ファイルリード
            If bRet = False Then
                ' ErrDlg logs this as ERR and shows an error box, and AppInit then returns False.
                clsGlobal.ErrDlg(clsOpeLog.LOGTYP.ERR, "エラー定義ファイルが読み込めません。")
            End If
        End If

        Return bRet
    End Function


    '*****************************************************
    '* 機能   ： アプリケーション終了処理
    '* 返却値 ： True - 成功, False - 失敗
    '* 備考   ： 
    '* create ： 
    '*****************************************************
    Public Shared Function AppEnd() As Boolean
        Dim bRet As Boolean = False

        Call clsOpeLog.PutLog(clsOpeLog.LOGTYP.INF, "★★★" & clsGlobal.g_VerInfo.Comments & "" & "終了★★★")
        ' The end message is logged before the mutex handle is closed.
        clsGlobal.g_AppMutex.Close()

        Return bRet
    End Function


    Public Shared Sub Ban7IfTest()
        Dim ret As Integer
        Dim Req As clsBa7nIf.T_SERVICEREQ = Nothing
        Dim Rep As clsBa7nIf.T_SERVICEINFO = Nothing
        Dim nowPath = System.IO.Directory.GetCurrentDirectory

        ret = clsBa7nIf.BA7N_Open()

        ' For bounds are inclusive, so this sends 1001 requests; each return value overwrites ret
        ' and is not checked.
        For ii = 0 To 1000
            Req.m_Head.m_Cmd = 199
            Req.m_Head.m_Len = 0
            ret = clsBa7nIf.BA7N_Request(Req, 2UI, Rep, 192UI)
        Next

        ret = clsBa7nIf.BA7N_Close()
    End Sub


End Class
