' Menu form built on Mirenia.Menu_Basis that greys out menu buttons according to the current
' user's permission arrays in AppGlobal.User. The overridden SetMenuButtonEnabledDetails maps each
' permission index to a control named BtnMenu plus that index, and disables it when the matching
' restriction entry forbids it.
Option Compare Text

Public Class Menu
    Inherits Mirenia.Menu_Basis

#Region "コンストラクタ"
    ''' --------------------------------------------------------
    ''' <summary>
    '''     コンストラクタ </summary>
    ''' <param name="intIndex">  [I/ ] 呼び出し部品INDEX値</param>
    ''' <remarks>
    ''' </remarks>
    ''' --------------------------------------------------------
    Public Sub New(Optional ByRef intIndex As Integer = Integer.MinValue)
        ' The index goes to Menu_Basis before InitializeComponent, so the designer controls do not
        ' yet exist while the base constructor runs; Integer.MinValue is used when no index is
        ' passed.
        MyBase.New(intIndex)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub
#End Region '============================================================ END コンストラクタ

#Region "メニュー活性制御"

    ''' --------------------------------------------------------
    ''' <summary>
    '''     ユーザの権限により、メニューのボタンの活性制御をする</summary>
    ''' <remarks>
    ''' </remarks>
    ''' --------------------------------------------------------
    Protected Overrides Sub SetMenuButtonEnabledDetails()

        '' 抽出項目よりユーザー種別でフィルタする
        Dim arrGuestRestrict() As Integer = AppGlobal.User.RestrictGuestUser          ' 一般操作者権限 
        Dim arrPowerRestrict() As Integer = AppGlobal.User.RestrictPowerUser          ' 上級操作者権限  
        Dim arrMasterRestrict() As Boolean = AppGlobal.User.RestrictMaster              ' マスターユーザー権限 
        Dim arrPrintRestrict() As Integer = AppGlobal.User.RestrictPrint

        '----------------------------------------------------
        ' 一般ユーザー        対象
        '----------------------------------------------------
        Dim arrGuestIndex() As Integer = AppGlobal.User.RestrictGuestUserIndex
        ' Each index array pairs position by position with its restriction array, so each
        ' restriction array needs at least as many entries as its index array.
        Dim arrPowerIndex() As Integer = AppGlobal.User.RestrictPowerUserIndex
        For countx As Integer = 0 To arrGuestIndex.Count - 1
            ' Passing True makes Find search nested containers too; only the first match is
            ' changed.
            Dim btn() As Control = Me.Controls.Find("BtnMenu" & arrGuestIndex(countx), True)       ' 対象ボタン
            ' A restriction value of 0 disables the button, so index 5 with value 0 turns off
            ' BtnMenu5, while any nonzero value leaves it as it is.
            If arrGuestRestrict(countx).Equals(0) And btn.Count > 0 Then
                btn(0).Enabled = False
            End If
        Next

        '----------------------------------------------------
        ' 上級ユーザー        対象
        '----------------------------------------------------
        For countx As Integer = 0 To arrPowerIndex.Count - 1
            Dim btn() As Control = Me.Controls.Find("BtnMenu" & arrPowerIndex(countx), True)       ' 対象ボタン
            If arrPowerRestrict(countx).Equals(0) And btn.Count > 0 Then
                btn(0).Enabled = False
            End If
        Next

        '----------------------------------------------------
        ' マスターユーザー  対象
        '----------------------------------------------------

        Dim arrMasterIndex() As Integer = AppGlobal.User.RestrictMasterIndex
        ' Master flags are Boolean, so False here plays the role that 0 plays in the two loops
        ' above.
        For countx As Integer = 0 To arrMasterIndex.Count - 1
            Dim btn() As Control = Me.Controls.Find("BtnMenu" & arrMasterIndex(countx), True)              ' 対象ボタン
            ' This method only disables buttons, so a button turned off by any loop stays off.
            If (Not arrMasterRestrict(countx)) And btn.Count > 0 Then
                'マスターではない場合は、ボタンをグレーアウト表示させる
                btn(0).Enabled = False
            End If
        Next

    End Sub

#End Region


End Class
