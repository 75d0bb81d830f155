' Edits a master table limited to a fixed set of codes, which the menu form passes in at
' construction as three parallel arrays of codes, display names and default on/off flags. The
' settings build a filter from those codes, lock the CodeS column and turn off adding rows. When
' data is loaded, each code without a row gets a default row. Edits to CodeS are accepted only
' when the value is one of those codes.
Option Compare Text
Public Class マスタ登録_多目的_G_SET00管理マスタ
    '/*****************************************
    ' * メンバー変数定義 * 
    ' *****************************************/
    Private mMasterIDs() As String
    Private mMasterNames() As String
    Private mDefaultEditable() As Boolean

#Region " 初期処理 "
    ''' <summary>
    ''' The three arrays are fetched with argument 1 and are read together by index, so index i must
    ''' describe the same entry in all of them.
    ''' </summary>
    Public Sub New(ByRef frmMenu As マスタ登録_多目的)
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        mMasterIDs = Nothing
        mMasterNames = Nothing
        mDefaultEditable = Nothing

        If Not frmMenu Is Nothing Then
            mMasterIDs = frmMenu.GetMenuIDs(1)
            mMasterNames = frmMenu.GetMenuNames(1)
            mDefaultEditable = frmMenu.GetMenuDefaultEnabled(1)
        End If

    End Sub

    Protected Overrides Sub InitializeSetting()
        ' Example: codes A01 and B02 give [CodeS]IN('A01','B02').
        SQL_WHERE = "[CodeS]IN('" & Join(mMasterIDs, "','") & "')"
        LOCK_COLUMN = New String() {"CodeS"}

        ITEMLOCK_USE = True
        ADD_ROW_USE = False
    End Sub
#End Region

#Region " データセット処理 "
    Protected Overrides Sub SetTableDefault(ByRef datTable As DataTable)
        Dim i As Integer

        For i = 0 To mMasterIDs.Length - 1
            addDefaultNewRow(datTable, i)
        Next i
    End Sub

    Protected Overrides Sub AdjustTable(ByRef datTable As DataTable)
        Dim drTarget() As DataRow
        Dim i As Integer

        For i = 0 To mMasterIDs.Length - 1
            ' A row is added only when no row has this code, so existing rows keep their values
            ' and no code gets two rows.
            drTarget = datTable.Select("[CodeS]='" & mMasterIDs(i) & "'")
            If drTarget.Length < 1 Then
                addDefaultNewRow(datTable, i)
            End If
        Next i

    End Sub

    Private Sub addDefaultNewRow(ByRef datTable As DataTable, ByRef intIndex As Integer)
        Dim dgcBoolean As DataGridViewCheckBoxColumn
        Dim dr As DataRow

        dr = datTable.NewRow()

        '戻り行デフォルト値設定
        SetAddRowDefault(dr)
        dr.Item("CodeS") = mMasterIDs(intIndex)
        dr.Item("DataS") = mMasterNames(intIndex)

        ' DataI stores the checkbox column's TrueValue or FalseValue, parsed as an integer. When
        ' that value is Nothing, DataI keeps the value set by SetAddRowDefault.
        dgcBoolean = DgvEdit.Columns("DataI")
        If mDefaultEditable(intIndex) Then
            If Not dgcBoolean.TrueValue Is Nothing Then
                dr.Item("DataI") = AppGlobal.Format.ParseInteger(dgcBoolean.TrueValue)
            End If

        Else
            If Not dgcBoolean.FalseValue Is Nothing Then
                dr.Item("DataI") = AppGlobal.Format.ParseInteger(dgcBoolean.FalseValue)
            End If
        End If

        datTable.Rows.Add(dr)
    End Sub
#End Region

#Region "クラスプロパティ定義"
#End Region

#Region " メンバーメソッド定義 "
    Protected Overrides Sub DisposeValue()
        mMasterIDs = Nothing
        mMasterNames = Nothing
        mDefaultEditable = Nothing
    End Sub

#End Region

    Protected Overrides Function CheckInputData(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean
        Dim blnResult As Boolean = True

        If DgvEdit.Columns(intCol).Name.Equals("CodeS") Then
            ' The value must first pass the alphanumeric check with length argument 5. It must
            ' then exactly match one of the codes, since String.Equals is case-sensitive. Columns
            ' other than CodeS always return True.
            blnResult = IsInputValueAlphabetNumber(intRow, intCol, strValue, 5)
            If blnResult Then
                blnResult = False
                Dim i As Integer
                For i = 0 To mMasterIDs.Length - 1
                    If strValue.Equals(mMasterIDs(i)) Then
                        blnResult = True
                        Exit For
                    End If
                Next i
                If blnResult = False Then
                    ShowInformationBox(Me, DgvEdit.Columns(intCol).HeaderText & "に設定できない値が入力されています。")
                End If
            End If
        End If

        Return blnResult
    End Function

End Class
