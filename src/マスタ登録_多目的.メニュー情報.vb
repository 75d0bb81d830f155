' Declares the menu buttons, panels and other controls of the form, and provides three lookups
' that turn one group of menu buttons into a plain array. Each lookup reads mMenuButtonRef, an
' array indexed by group ID whose elements hold that group's buttons in order. Each lookup returns
' Nothing when that array is absent or the group ID is out of range, and otherwise copies one
' property from each button. The three results line up by position, so index i in each refers to
' the same button as long as mMenuButtonRef is not changed between calls.
Option Strict On
Option Explicit On

Partial Public Class マスタ登録_多目的
    Inherits Mirenia.マスタ登録_Basis

    ''' <summary>
    ''' WithEvents lets any Handles clauses on the form attach to these buttons when the fields are
    ''' assigned. The lookups below never read these fields directly, so the order of these
    ''' declarations has no effect on the order of their results.
    ''' </summary>
    Friend WithEvents BtnMenuS00 As ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuG00 As ControlButtonMasterEditMenu
    Friend WithEvents PnlTormedex As CustomPanel
    Friend WithEvents PnlGeneral As CustomPanel
    Friend WithEvents BtnMenuS01 As ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuS04 As ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuS03 As ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuS02 As ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuS08 As ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuS07 As ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuS06 As ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuS05 As ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuS11 As ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuS10 As ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuS09 As ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuS13 As ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuS14 As ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuS12 As ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuS15 As ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuS16 As ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuS17 As ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuS23 As ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuS22 As ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuS21 As ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuS20 As ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuS19 As ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuS18 As ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuS24 As ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuG06 As ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuG05 As ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuG04 As ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuG03 As ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuG02 As ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuG01 As ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuG08 As ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuG07 As ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuG13 As ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuG12 As ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuG11 As ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuG10 As ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuG09 As ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuG15 As ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuG14 As ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuG17 As ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuG16 As ControlButtonMasterEditMenu
    ''' <summary>
    ''' Unlike the menu fields, BtnClose and BtnOutputCsv are declared as ControlBasisButton rather
    ''' than ControlButtonMasterEditMenu.
    ''' </summary>
    Friend WithEvents BtnClose As Mirenia.ControlBasisButton
    Friend WithEvents PnlCsv As System.Windows.Forms.Panel
    Friend WithEvents BtnOutputCsv As Mirenia.ControlBasisButton
    Friend WithEvents LblStateCsv As System.Windows.Forms.Label
    Friend WithEvents PrgCsv As System.Windows.Forms.ProgressBar
    Friend WithEvents BtnMenuG21 As Mirenia.ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuG20 As Mirenia.ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuG19 As Mirenia.ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuG18 As Mirenia.ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuG23 As Mirenia.ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuG22 As Mirenia.ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuG24 As Mirenia.ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuG25 As Mirenia.ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuS25 As Mirenia.ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuG28 As Mirenia.ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuG27 As Mirenia.ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuG26 As Mirenia.ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuG29 As Mirenia.ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuG30 As Mirenia.ControlButtonMasterEditMenu
    Friend WithEvents BtnMenuS26 As Mirenia.ControlButtonMasterEditMenu
    ''' <summary>
    ''' Button1 and Button2 are standard WinForms buttons, not Mirenia control types.
    ''' </summary>
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button

    '－－－－－－－－－－－－－－－－－－－－－－－－－－
    '機能：マスタID一覧応答関数
    '引数：IN     intIndex  グループID
    '戻値：多目的タブのコントロール並び順に対応したマスタID配列
    '補足：メニューボタンの配置順を参照する
    '－－－－－－－－－－－－－－－－－－－－－－－－－－
    Public Function GetMenuIDs(ByRef intIndex As Integer) As String()

        'メニューボタン参照配列が生成されていない場合、終了する
        If mMenuButtonRef Is Nothing Then Return Nothing

        '指定されたグループIDがメニュー数上限を越える場合
        If intIndex < 0 Or intIndex >= mMenuButtonRef.Length Then
            'Nothingを返して終了
            Return Nothing
        End If
        '返却する配列を生成
        Dim strMenuIDs(mMenuButtonRef(intIndex).Count - 1) As String

        'メニュー数分繰り返し
        For i As Integer = 0 To mMenuButtonRef(intIndex).Count - 1
            '返却する配列にIDを設定する
            strMenuIDs(i) = CType(mMenuButtonRef(intIndex).Item(i), ControlButtonMasterEditMenu).SqlMasterID
        Next

        ' The array has one slot per button in the group, filled in the group's order, so a group
        ' holding three buttons gives a three-element array. For an empty group, Count - 1 is -1,
        ' which declares a zero-length array rather than Nothing. The CType cast throws
        ' InvalidCastException if an element of the group is not a ControlButtonMasterEditMenu.
        ' intIndex is passed ByRef but is never assigned, so the caller's variable is left
        ' unchanged.
        Return strMenuIDs
    End Function

    '－－－－－－－－－－－－－－－－－－－－－－－－－－
    '機能：マスタ名一覧応答関数
    '引数：IN     intIndex  グループID
    '戻値：多目的タブのコントロール並び順に対応したマスタ名配列
    '補足：メニューボタンの配置順を参照する
    '－－－－－－－－－－－－－－－－－－－－－－－－－－
    Public Function GetMenuNames(ByRef intIndex As Integer) As String()

        'メニューボタン参照配列が生成されていない場合、終了する
        If mMenuButtonRef Is Nothing Then Return Nothing

        '指定されたグループIDがメニュー数上限を越える場合
        If intIndex < 0 Or intIndex >= mMenuButtonRef.Length Then
            'Nothingを返して終了
            Return Nothing
        End If
        '返却する配列を生成
        Dim strMenuNames(mMenuButtonRef(intIndex).Count - 1) As String

        'メニュー数分繰り返し
        For i As Integer = 0 To mMenuButtonRef(intIndex).Count - 1
            '返却する配列に名称を設定する
            strMenuNames(i) = CType(mMenuButtonRef(intIndex).Item(i), ControlButtonMasterEditMenu).ItemName
        Next

        ' The range check and sizing match GetMenuIDs. As a result, GetMenuNames(g)(i) is the name
        ' of the master whose ID is GetMenuIDs(g)(i), provided mMenuButtonRef is not rebuilt
        ' between the two calls.
        Return strMenuNames
    End Function

    '－－－－－－－－－－－－－－－－－－－－－－－－－－
    '機能：メニューデフォルト選択状態一覧応答関数
    '引数：IN     intIndex  グループID
    '戻値：多目的タブのコントロール並び順に対応したメニューデフォルト選択状態配列
    '補足：メニューボタンの配置順を参照する
    '－－－－－－－－－－－－－－－－－－－－－－－－－－
    Public Function GetMenuDefaultEnabled(ByRef intIndex As Integer) As Boolean()

        'メニューボタン参照配列が生成されていない場合、終了する
        If mMenuButtonRef Is Nothing Then Return Nothing

        '指定されたグループIDがメニュー数上限を越える場合
        If intIndex < 0 Or intIndex >= mMenuButtonRef.Length Then
            'Nothingを返して終了
            Return Nothing
        End If
        '返却する配列を生成
        Dim blnMenu(mMenuButtonRef(intIndex).Count - 1) As Boolean

        'メニュー数分繰り返し
        For i As Integer = 0 To mMenuButtonRef(intIndex).Count - 1
            '返却する配列に選択状態を設定する
            blnMenu(i) = CType(mMenuButtonRef(intIndex).Item(i), ControlButtonMasterEditMenu).DefaultEnabled
        Next

        ' The result is Nothing when mMenuButtonRef is absent or the group ID is out of range, but
        ' a zero-length array when the group exists and is empty. A caller must therefore test for
        ' Nothing before reading Length, as with the other two lookups. Because the check uses Or
        ' rather than OrElse, both comparisons are always evaluated, which is harmless here since
        ' neither comparison can throw.
        Return blnMenu
    End Function

End Class
