' Gathers program-wide constants and shared objects together with modal message helpers. Each
' helper first writes the message to the operation log through clsOpeLog.PutLog, then shows a
' MessageBox, then logs which button was pressed. The log thus records both what the user saw and
' how they answered. GlobalInit must run before g_VerInfo is read, because that field stays
' Nothing until then; AppInit calls it first and AppEnd reads it later.
Option Explicit On

''' <summary>
''' Only one named mutex exists per session. Nothing acquires it (it is made unowned and never
''' waited on); AppEnd only closes the handle.
''' </summary>
Public Class clsGlobal
    Public Shared ReadOnly g_StandAlone As Boolean = False
    Public Shared ReadOnly g_BcrTest As Boolean = True
    Public Shared ReadOnly g_BcrTerminateCode As Integer = 13   'Enter
    Public Shared ReadOnly g_BarCodeNum As Object = 18

    ''' <summary>
    ''' Sixteen labels in four groups of four: 都, 道, 府 and 県, each paired with 区, 市, 町 and 村 in that
    ''' order, so for example 県／市 sits at index 13.
    ''' </summary>
    Public Shared ReadOnly g_VoteArea As String() = _
    {"都／区", "都／市", "都／町", "都／村", _
     "道／区", "道／市", "道／町", "道／村", _
     "府／区", "府／市", "府／町", "府／村", _
     "県／区", "県／市", "県／町", "県／村"}

    Public Shared ReadOnly g_VoteType As String() = _
    {"衆議院（小選挙区）", "最高裁国民審査", _
     "参議院（選挙区）", "参議院（比例代表）", _
     "知事選挙", "都道府県議会選挙", _
     "区・市・町・村長選挙", "区・市・町・村議会選挙", _
     "衆議院（比例代表）", "住民投票", "国民投票", "音声なし", _
     "投票用紙交付機"}


    ''' <summary>
    ''' The same 13 entries in the same order as g_VoteType, so both can be indexed alike; here
    ''' indexes 5 and 7 carry the same short label.
    ''' </summary>
    Public Shared ReadOnly g_VoteType2 As String() = _
    {"衆議院（小選挙区）", "最高裁国民審査", _
     "参議院（選挙区）", "参議院（比例代表）", _
     "知事選挙", "議会選挙", _
     "長選挙", "議会選挙", _
     "衆議院（比例代表）", "住民投票", "国民投票", "音声なし", _
     "投票用紙交付機"}

    Public Shared g_AppMutex As New System.Threading.Mutex(False, "BA-7N")
    Public Shared g_VerInfo As System.Diagnostics.FileVersionInfo
    Public Shared g_Ba7n As New clsBa7nIf
    Public Shared g_ErrMng As New clsError

    Public Shared g_FuncSetFileName As String = "FuncSetting.ini"
    Public Shared g_ServiceInfoFileName As String = "ServiceInfo.ini"


    '*****************************************************
    '* 機能   ： グローバル初期化
    '* 返却値 ： 
    '* 備考   ： 
    '* create ： 
    '*****************************************************
    Public Shared Sub GlobalInit()
        ' Reads the version resource of the running assembly's file; its Comments text is used in
        ' the start and end log lines.
        g_VerInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location)
    End Sub


    '*****************************************************
    '* 機能   ： エラーダイアログ
    '* 返却値 ： 
    '* 備考   ： 
    '* create ： 
    '*****************************************************
    Public Shared Sub ErrDlg(ByVal typ As clsOpeLog.LOGTYP, ByVal msg As String)
        clsOpeLog.PutLog(typ, msg)
        ' Only ERR and WAN show a box; other types are only logged, yet the 【OK】 click line below
        ' is written in every case.
        If typ = clsOpeLog.LOGTYP.ERR Then
            System.Windows.Forms.MessageBox.Show(msg, "エラー", _
                System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error, _
                System.Windows.Forms.MessageBoxDefaultButton.Button1)
        ElseIf typ = clsOpeLog.LOGTYP.WAN Then
            System.Windows.Forms.MessageBox.Show(msg, "警告", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
        End If

        clsOpeLog.PutLog(clsOpeLog.LOGTYP.OPE, "【OK】クリック")
    End Sub


    '*****************************************************
    '* 機能   ： エラーダイアログ→ＯＫ：True Cancel :False
    '* 返却値 ： True - 成功, False - 失敗
    '* 備考   ： 
    '* create ： 
    '*****************************************************
    Public Shared Function ErrDlg2(ByVal typ As clsOpeLog.LOGTYP, ByVal msg As String) As DialogResult
        Dim dlgrtn As DialogResult
        Dim strLogMsg As String = ""

        clsOpeLog.PutLog(typ, msg)
        ' The buttons are Yes and No, so callers compare the result with DialogResult.Yes, not OK.
        If typ = clsOpeLog.LOGTYP.ERR Then
            dlgrtn = System.Windows.Forms.MessageBox.Show(msg, "エラー", _
                                                          System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Error, _
                                                          System.Windows.Forms.MessageBoxDefaultButton.Button1)
        ElseIf typ = clsOpeLog.LOGTYP.WAN Then
            dlgrtn = System.Windows.Forms.MessageBox.Show(msg, "警告", _
                                                          System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Warning)
        End If

        ' Any result other than Yes is logged as いいえ.
        If dlgrtn = DialogResult.Yes Then
            strLogMsg = "【はい】クリック"
        Else
            strLogMsg = "【いいえ】クリック"
        End If
        clsOpeLog.PutLog(clsOpeLog.LOGTYP.OPE, strLogMsg)
        Return dlgrtn
    End Function


    '*****************************************************
    '* 機能   ： メッセージダイアログ
    '* 返却値 ： 
    '* 備考   ： 
    '* create ： 
    '*****************************************************
    Public Shared Sub ConfDlg(ByVal msg As String)
        ' Logged as INF before display, so the message is recorded even if the box is never
        ' answered.
        clsOpeLog.PutLog(clsOpeLog.LOGTYP.INF, msg)
        System.Windows.Forms.MessageBox.Show(msg, "確認", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
        clsOpeLog.PutLog(clsOpeLog.LOGTYP.OPE, "【OK】クリック")
    End Sub


    '*****************************************************
    '* 機能   ： ＯＫ・キャンセルダイアログモード
    '* 返却値 ： 
    '* 備考   ： 
    '* create ： 
    '*****************************************************
    Public Shared Function OkCancelDlg(ByVal msg As String) As DialogResult
        Dim dlgrtn As DialogResult
        Dim strLogMsg As String = ""

        clsOpeLog.PutLog(clsOpeLog.LOGTYP.INF, msg)
        dlgrtn = System.Windows.Forms.MessageBox.Show(msg, "確認", System.Windows.Forms.MessageBoxButtons.OKCancel, System.Windows.Forms.MessageBoxIcon.Question)

        ' Every result other than OK is logged as キャンセル.
        If dlgrtn = DialogResult.OK Then
            strLogMsg = "【OK】クリック"
        Else
            strLogMsg = "【キャンセル】クリック"
        End If
        clsOpeLog.PutLog(clsOpeLog.LOGTYP.OPE, strLogMsg)

        Return dlgrtn
    End Function


    '*****************************************************
    '* 機能   ： ＹＥＳ・ＮＯダイアログモード
    '* 返却値 ： 
    '* 備考   ： 
    '* create ： 
    '*****************************************************
    Public Shared Function YseNoDlg(ByVal msg As String) As DialogResult
        Dim dlgrtn As DialogResult
        Dim strLogMsg As String = ""

        clsOpeLog.PutLog(clsOpeLog.LOGTYP.INF, msg)
        ' Works like OkCancelDlg but with Yes/No buttons; the caller receives the DialogResult
        ' unchanged.
        dlgrtn = System.Windows.Forms.MessageBox.Show(msg, "確認", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question)

        If dlgrtn = DialogResult.Yes Then
            strLogMsg = "【はい】クリック"
        Else
            strLogMsg = "【いいえ】クリック"
        End If
        clsOpeLog.PutLog(clsOpeLog.LOGTYP.OPE, strLogMsg)

        Return dlgrtn
    End Function

End Class
