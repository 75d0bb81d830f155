' Imports a facility master CSV into the grid, validates it, and then replaces the whole 施設マスタ
' table with the grid rows. When the form is shown, the c_key lists of 施設分類マスタ and 施設区分マスタ are
' loaded into GroupHomeArray and DivisionHomeArray, the CSV at f_Path is read into DGVHome, and
' dgvCheck colours bad cells. BtnDecision requires a 施設マスタ view to be found and dgvCheck to pass,
' then sqlHomeView turns each data row into an INSERT and ClearViewData runs a DELETE plus those
' inserts inside transactions. f_Edit is set by any cell edit and cleared after a successful
' write, and FormClosing asks before discarding edits. Rows are read by column index, so the
' column order set in initializeDataGridView must match the INSERT column order.
#Region "Option & Imports"
Option Compare Text
#End Region

Partial Public Class マスタ登録_施設_マスタ更新

#Region "Field"
    ''' <summary>インポート元のCSVファイルパス</summary>
    Private f_Path As String = String.Empty
    ''' <summary>このフォームを閉じる時に相手先情報の編集が終わっていないか</summary>
    Private f_Edit As Boolean = False
    ''' <summary>施設マスタの分類情報</summary>
    Dim GroupHomeArray As New ArrayList
    ''' <summary>施設マスタの区分情報</summary>
    Dim DivisionHomeArray As New ArrayList
    ''' <summary>重複した値をひとまとめにした回数をカウントする</summary>
    Dim doubleCountArray As New ArrayList
    Dim f_Ctrl As Boolean = False
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Stores the CSV path for Form_Shown and styles both buttons from whatever base type the owner
    ''' form turns out to be.
    ''' </summary>
    Public Sub New(ByRef frmOwner As FormBasis, ByRef filePath As String)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        f_Path = filePath

#Region " Design Initialize "
        ' The owner is tried against each base type in a fixed order, and only the first
        ' successful cast is kept, because each later attempt runs only while all earlier results
        ' are Nothing. DirectCast throws on a mismatch, and the Catch turns that into Nothing.
        Dim ownerFormAcceptBase As FormBasisAcceptBase = Nothing
        Dim ownerMasterBase As マスタ登録_Basis
        Dim ownerProgressBase As 帳票_Basis
        Dim ownerSettingBase As 設定_Basis
        Dim ownerModifyBase As 情報修正_Basis
        If Not frmOwner Is Nothing Then
            Try
                ownerFormAcceptBase = DirectCast(frmOwner, FormBasisAcceptBase)
            Catch ex As Exception
                ownerFormAcceptBase = Nothing
            End Try
        End If
        ownerMasterBase = Nothing
        If ownerFormAcceptBase Is Nothing Then
            If Not (frmOwner Is Nothing) Then
                Try
                    ownerMasterBase = DirectCast(frmOwner, マスタ登録_Basis)
                Catch ex As Exception
                    ownerMasterBase = Nothing
                End Try
            End If
        End If
        ownerModifyBase = Nothing
        If ownerFormAcceptBase Is Nothing And ownerMasterBase Is Nothing Then
            If Not (frmOwner Is Nothing) Then
                Try
                    ownerModifyBase = DirectCast(frmOwner, 情報修正_Basis)
                Catch ex As Exception
                    ownerModifyBase = Nothing
                End Try
            End If
        End If
        ownerSettingBase = Nothing
        If ownerFormAcceptBase Is Nothing And ownerMasterBase Is Nothing And ownerModifyBase Is Nothing Then
            If Not (frmOwner Is Nothing) Then
                Try
                    ownerSettingBase = DirectCast(frmOwner, 設定_Basis)
                Catch ex As Exception
                    ownerSettingBase = Nothing
                End Try
            End If
        End If
        ownerProgressBase = Nothing
        If ownerFormAcceptBase Is Nothing And ownerMasterBase Is Nothing And ownerModifyBase Is Nothing And ownerSettingBase Is Nothing Then
            If Not (frmOwner Is Nothing) Then
                Try
                    ownerProgressBase = DirectCast(frmOwner, 帳票_Basis)
                Catch ex As Exception
                    ownerProgressBase = Nothing
                End Try
            End If
        End If

        ' The first non-Nothing owner type picks the button colours. An owner of none of these
        ' types only passes its own BackColor and ForeColor to this form, and a Nothing owner
        ' leaves the designer colours untouched.
        If frmOwner Is Nothing = False Then
            If Not ownerFormAcceptBase Is Nothing Then
                Me.BtnDecision.BackColor = ownerFormAcceptBase.ThemaColor
                Me.BtnDecision.ForeColor = Color.White
                Me.BtnDecision.BackFocus = Me.BtnDecision.BackColor
                Me.BtnDecision.ForeFocusColor = ownerFormAcceptBase.ThemaSubFocusColor
                Me.BtnClose.BackColor = ownerFormAcceptBase.ThemaColor
                Me.BtnClose.ForeColor = Color.White
                Me.BtnClose.BackFocus = Me.BtnClose.BackColor
                Me.BtnClose.ForeFocusColor = ownerFormAcceptBase.ThemaSubFocusColor
            ElseIf Not ownerMasterBase Is Nothing Then
                Me.BtnDecision.BackColor = ownerMasterBase.BUTTON_BACK_COLOR
                Me.BtnDecision.ForeColor = Color.White
                Me.BtnDecision.BackFocus = ownerMasterBase.BUTTON_FORCUS_BACK_COLOR
                Me.BtnDecision.ForeFocusColor = ownerMasterBase.BUTTON_FORCUS_FORE_COLOR_BOLD
                Me.BtnClose.BackColor = ownerMasterBase.BUTTON_BACK_COLOR
                Me.BtnClose.ForeColor = Color.White
                Me.BtnClose.BackFocus = ownerMasterBase.BUTTON_FORCUS_BACK_COLOR
                Me.BtnClose.ForeFocusColor = ownerMasterBase.BUTTON_FORCUS_FORE_COLOR_BOLD
            ElseIf Not ownerModifyBase Is Nothing Then
                Me.BtnDecision.BackColor = ownerModifyBase.BUTTON_BACK_COLOR
                Me.BtnDecision.ForeColor = Color.White
                Me.BtnDecision.BackFocus = ownerModifyBase.BUTTON_FORCUS_BACK_COLOR
                Me.BtnDecision.ForeFocusColor = ownerModifyBase.BUTTON_FORCUS_FORE_COLOR
                Me.BtnClose.BackColor = ownerModifyBase.BUTTON_BACK_COLOR
                Me.BtnClose.ForeColor = Color.White
                Me.BtnClose.BackFocus = ownerModifyBase.BUTTON_FORCUS_BACK_COLOR
                Me.BtnClose.ForeFocusColor = ownerModifyBase.BUTTON_FORCUS_FORE_COLOR
            ElseIf Not ownerSettingBase Is Nothing Then
                Me.BtnDecision.BackColor = ownerSettingBase.BUTTON_BACK_COLOR
                Me.BtnDecision.ForeColor = Color.White
                Me.BtnDecision.BackFocus = ownerSettingBase.BUTTON_FORCUS_BACK_COLOR
                Me.BtnDecision.ForeFocusColor = ownerSettingBase.BUTTON_FORCUS_FORE_COLOR
                Me.BtnClose.BackColor = ownerSettingBase.BUTTON_BACK_COLOR
                Me.BtnClose.ForeColor = Color.White
                Me.BtnClose.BackFocus = ownerSettingBase.BUTTON_FORCUS_BACK_COLOR
                Me.BtnClose.ForeFocusColor = ownerSettingBase.BUTTON_FORCUS_FORE_COLOR
            ElseIf Not ownerProgressBase Is Nothing Then
                ' For a 帳票_Basis owner the colours are fixed values rather than members of the
                ' owner, with the same background used for normal and focused states.
                Me.BtnDecision.BackColor = Color.FromArgb(-13382503)
                Me.BtnDecision.ForeColor = Color.White
                Me.BtnDecision.BackFocus = Color.FromArgb(-13382503)
                Me.BtnDecision.ForeFocusColor = Color.Indigo
                Me.BtnClose.BackColor = Color.FromArgb(-13382503)
                Me.BtnClose.ForeColor = Color.White
                Me.BtnClose.BackFocus = Color.FromArgb(-13382503)
                Me.BtnClose.ForeFocusColor = Color.Indigo
            Else
                Me.BackColor = frmOwner.BackColor
                Me.ForeColor = frmOwner.ForeColor
            End If
        End If
#End Region
    End Sub
#End Region

#Region "EventHandler"

    ''' <summary>
    ''' Columns are created here, before Shown, so DGVHome.ColumnCount is already 11 when Form_Shown
    ''' passes it to CSVRead.
    ''' </summary>
    Private Sub マスタ登録_施設_選択_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Me.InitializeErrorBox(Me, AppGlobal.System)
        Me.initializeDataGridView()
    End Sub

    Private Sub Form_Shown(sender As System.Object, e As System.EventArgs) Handles MyBase.Shown

        ' Only c_key is read, because these lists serve purely as lookups for the 施設分類 and 施設区分
        ' columns in dgvCheck.
        Dim groupSql As String = "SELECT [c_key] FROM [施設分類マスタ] ORDER BY [c_key]"
        Dim groupDt As System.Data.DataTable = Nothing

        Dim divisionSql As String = "SELECT [c_key] FROM [施設区分マスタ] ORDER BY [c_key]"
        Dim divisionDt As System.Data.DataTable = Nothing


        ' Each lookup has its own Try, so a failed 分類 query still lets the 区分 query and the CSV
        ' import run. A failure leaves that array empty, and dgvCheck then shows its mismatch
        ' notice for any entered key.
        Try

            groupDt = AppGlobal.DB.GetDataTable(groupSql)
            If (groupDt.Rows.Count > 0) Then

                For cnt As Integer = 0 To groupDt.Rows.Count - 1

                    ' dgvCheck matches these entries against strings taken from the grid through
                    ' ArrayList.Contains, which uses Equals, so entries only match values of the
                    ' same type.
                    GroupHomeArray.Add(Me.GetString(groupDt.Rows(cnt).Item("c_key")))

                Next
            End If
        Catch ex As Exception
            Me.ShowErrorBox(AppGlobal.User, "施設分類取得中にエラーが発生しました。", ex, groupSql)
            If (Not groupDt Is Nothing) Then
                groupDt.Dispose()
                groupDt = Nothing
            End If
        End Try


        Try

            divisionDt = AppGlobal.DB.GetDataTable(divisionSql)
            If (divisionDt.Rows.Count > 0) Then

                For cnt As Integer = 0 To divisionDt.Rows.Count - 1

                    DivisionHomeArray.Add(Me.GetString(divisionDt.Rows(cnt).Item("c_key")))

                Next
            End If
        Catch ex As Exception
            Me.ShowErrorBox(AppGlobal.User, "施設区分取得中にエラーが発生しました。", ex, divisionSql)
            If (Not divisionDt Is Nothing) Then
                divisionDt.Dispose()
                divisionDt = Nothing
            End If
        End Try

        ' CSVRead fills DGVHome from f_Path across all grid columns. Only when it reports success
        ' is the grid validated at once, so problems are coloured before the user starts editing.
        If Me.CSVRead(Me.f_Path, Me.DGVHome, DGVHome.ColumnCount, 0) Then
            Me.dgvCheck()
        End If

    End Sub

    ''' <summary>
    ''' Writing is gated in order. The 施設マスタ view must be found, then the grid must pass dgvCheck,
    ''' which re-colours cells and may ask about long names, and finally the user must confirm.
    ''' </summary>
    Private Sub BtnDecision_Click(sender As System.Object, e As System.EventArgs) Handles BtnDecision.Click
        If Not Me.checkView("施設マスタ") Then
            Exit Sub
        End If
        If Not Me.dgvCheck Then
            Exit Sub
        End If
        Dim stringList As ArrayList = Me.sqlHomeView()

        If stringList.Count > 0 Then

            If Not Me.ShowQuestionBox(Me, "施設マスタのデータを書き換えます。よろしいですか。", False) Then
                Exit Sub
            End If

            ' ClearViewData deletes every existing row of 施設マスタ before inserting, so the grid
            ' becomes the table's full content. f_Edit is reset only on success, so a failed write
            ' still prompts on close.
            If Me.ClearViewData(stringList) Then
                Me.ShowInformationBox(Me, "データの書き換えが完了しました")
                Me.f_Edit = False
            End If
        End If
    End Sub

    Private Sub BtnClose_Click(sender As System.Object, e As System.EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only user edits raise CellBeginEdit, so values put into the grid by the CSV import do not
    ''' mark it as edited.
    ''' </summary>
    Private Sub DGVHome_CellBeginEdit(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGVHome.CellBeginEdit
        f_Edit = True
    End Sub

    ''' <summary>
    ''' Setting e.Cancel keeps the form open when the user declines. With f_Edit False the form
    ''' closes without asking.
    ''' </summary>
    Private Sub Form_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If f_Edit = True Then
            Dim result As Boolean = Me.ShowQuestionBox(Me, "編集中の情報を保存せずに画面を閉じますか？", False)
            If Not (result) Then
                e.Cancel = True
                Exit Sub
            End If
        End If
    End Sub

#End Region
#Region "Function"

    ''' <summary>
    ''' Validates every data row, colouring cells red for errors and yellow for over-long names,
    ''' then shows notices. It returns False on any format error, on duplicate 不在施設番号 values, or
    ''' when the user declines the long-name warning. Mismatches against the 分類 and 区分 master lists
    ''' only produce a notice and do not change the result.
    ''' </summary>
    Private Function dgvCheck() As Boolean

        Dim result As Boolean = True

        ' The last grid row is treated as the new-row entry and is never checked or inserted, so a
        ' Rows.Count of 1 means there is no data. For example, 3 rows give data indexes 0 and 1.
        If DGVHome.Rows.Count - 2 < 0 Then
            Me.ShowInformationBox(Me, "項目が入力されていません")
            Return Not result
        End If

        Dim dgvReturn As Boolean = True
        Dim num2 As Integer = 0
        Dim c_key_Array As New ArrayList
        Dim c_skey_Array As New ArrayList
        Dim d_key_Array As New ArrayList
        Dim dataFalge As Boolean = False      '戻り値用（30字より大きい値が発見された場合にTrueにする）

        For i As Integer = 0 To (DGVHome.Rows.Count - 2) Step 1

            ' Colours are reset first, so a cell corrected since the previous check loses its old
            ' red or yellow.
            Me.DGVHome.Rows(i).Cells("col_c_id").Style.BackColor = Color.White
            Me.DGVHome.Rows(i).Cells("col_c_key").Style.BackColor = Color.White
            Me.DGVHome.Rows(i).Cells("col_c_skey").Style.BackColor = Color.White
            Me.DGVHome.Rows(i).Cells("col_c_scd").Style.BackColor = Color.White
            Me.DGVHome.Rows(i).Cells("col_c_data").Style.BackColor = Color.White
            Me.DGVHome.Rows(i).Cells("col_c_wk").Style.BackColor = Color.White
            Me.DGVHome.Rows(i).Cells("col_c_swk").Style.BackColor = Color.White
            Me.DGVHome.Rows(i).Cells("col_c_ad").Style.BackColor = Color.White
            Me.DGVHome.Rows(i).Cells("col_c_seki").Style.BackColor = Color.White
            Me.DGVHome.Rows(i).Cells("col_c_ad1").Style.BackColor = Color.White
            Me.DGVHome.Rows(i).Cells("col_c_ad2").Style.BackColor = Color.White

            ' c_id must be exactly the string "08". Equals on the cell object is type-sensitive,
            ' so an Integer 8 or the text "8" fails.
            If Me.DGVHome.Rows(i).Cells("col_c_id").Value Is Nothing = True Then
                Me.DGVHome.Rows(i).Cells("col_c_id").Style.BackColor = Color.Red
                dgvReturn = False
            ElseIf Me.DGVHome.Rows(i).Cells("col_c_id").Value.Equals("08") = False Then
                Me.DGVHome.Rows(i).Cells("col_c_id").Style.BackColor = Color.Red
                dgvReturn = False
            End If

            ' Convert.ToString turns a Nothing cell into an empty string, so a missing key is
            ' caught here. A key must parse as an Integer and have at least PlaceHomeCode1
            ' characters, and only passing keys go into c_key_Array, which both the c_skey prefix
            ' check and the 分類 lookup use.
            If Convert.ToString(Me.DGVHome.Rows(i).Cells("col_c_key").Value) = "" Then
                Me.DGVHome.Rows(i).Cells("col_c_key").Style.BackColor = Color.Red
                dgvReturn = False
            ElseIf Integer.TryParse(Me.DGVHome.Rows(i).Cells("col_c_key").Value, num2) = False Or Me.DGVHome.Rows(i).Cells("col_c_key").Value.ToString.Length > 14 Or Me.DGVHome.Rows(i).Cells("col_c_key").Value.ToString.Length < AppGlobal.System.PlaceHomeCode1 Then
                Me.DGVHome.Rows(i).Cells("col_c_key").Style.BackColor = Color.Red
                dgvReturn = False
            Else
                c_key_Array.Add(CStr(Me.DGVHome.Rows(i).Cells("col_c_key").Value))
            End If

            ' c_skey must parse as an Integer and be exactly PlaceHomeCode characters long. Its
            ' first PlaceHomeCode1 characters must also equal a valid c_key from this row or an
            ' earlier row. Example: with PlaceHomeCode 5 and PlaceHomeCode1 2, the value "12345"
            ' needs "12" to be in c_key_Array.
            If Convert.ToString(Me.DGVHome.Rows(i).Cells("col_c_skey").Value) = "" Then
                Me.DGVHome.Rows(i).Cells("col_c_skey").Style.BackColor = Color.Red
                dgvReturn = False
            ElseIf Integer.TryParse(Me.DGVHome.Rows(i).Cells("col_c_skey").Value, num2) = False Or Me.DGVHome.Rows(i).Cells("col_c_skey").Value.ToString.Length > 12 Or Me.DGVHome.Rows(i).Cells("col_c_skey").Value.ToString.Length.Equals(AppGlobal.System.PlaceHomeCode) = False Then
                Me.DGVHome.Rows(i).Cells("col_c_skey").Style.BackColor = Color.Red
                dgvReturn = False
            ElseIf c_key_Array.Contains(Me.DGVHome.Rows(i).Cells("col_c_skey").Value.ToString.Substring(0, AppGlobal.System.PlaceHomeCode1)) = False Then
                Me.DGVHome.Rows(i).Cells("col_c_skey").Style.BackColor = Color.Red
                dgvReturn = False
            Else
                ' Only c_skey values that passed every check are collected for the duplicate test
                ' after the loop.
                d_key_Array.Add(CStr(Me.DGVHome.Rows(i).Cells("col_c_skey").Value))
            End If

            ' An empty name is allowed. More than 200 characters is an error, while 31 to 200
            ' characters only turns the cell yellow and triggers a question later.
            If Me.DGVHome.Rows(i).Cells("col_c_data").Value Is Nothing = False Then
                If Me.DGVHome.Rows(i).Cells("col_c_data").Value.ToString().Length > 200 Then
                    Me.DGVHome.Rows(i).Cells("col_c_data").Style.BackColor = Color.Red
                    dgvReturn = False
                ElseIf Me.DGVHome.Rows(i).Cells("col_c_data").Value.ToString().Length > 30 Then
                    Me.DGVHome.Rows(i).Cells("col_c_data").Style.BackColor = Color.Yellow
                    dataFalge = True
                End If
            End If

            ' The limits are character counts of the cell text, and 8 + 2 and 40 + 40 give limits
            ' of 10 and 80. Empty cells skip these checks.
            If Me.DGVHome.Rows(i).Cells("col_c_wk").Value Is Nothing = False Then
                If Me.DGVHome.Rows(i).Cells("col_c_wk").Value.ToString().Length > 8 + 2 Then
                    Me.DGVHome.Rows(i).Cells("col_c_wk").Style.BackColor = Color.Red
                    dgvReturn = False
                End If
            End If

            If Me.DGVHome.Rows(i).Cells("col_c_swk").Value Is Nothing = False Then
                If Me.DGVHome.Rows(i).Cells("col_c_swk").Value.ToString().Length > 20 Then
                    Me.DGVHome.Rows(i).Cells("col_c_swk").Style.BackColor = Color.Red
                    dgvReturn = False
                End If
            End If

            If Me.DGVHome.Rows(i).Cells("col_c_ad").Value Is Nothing = False Then
                If Me.DGVHome.Rows(i).Cells("col_c_ad").Value.ToString().Length > 40 + 40 Then
                    Me.DGVHome.Rows(i).Cells("col_c_ad").Style.BackColor = Color.Red
                    dgvReturn = False
                End If
            End If

            If Me.DGVHome.Rows(i).Cells("col_c_seki").Value Is Nothing = False Then
                If Me.DGVHome.Rows(i).Cells("col_c_seki").Value.ToString().Length > 200 Then
                    Me.DGVHome.Rows(i).Cells("col_c_seki").Style.BackColor = Color.Red
                    dgvReturn = False
                End If
            End If

            ' c_scd is required and must be a single character that parses as an Integer, so in
            ' practice one digit. Valid values go into c_skey_Array for the 区分 lookup.
            If Convert.ToString(Me.DGVHome.Rows(i).Cells("col_c_scd").Value) = "" Then
                Me.DGVHome.Rows(i).Cells("col_c_scd").Style.BackColor = Color.Red
                dgvReturn = False
            ElseIf Integer.TryParse(Me.DGVHome.Rows(i).Cells("col_c_scd").Value, num2) = False Or Me.DGVHome.Rows(i).Cells("col_c_scd").Value.ToString.Length > 1 Then
                Me.DGVHome.Rows(i).Cells("col_c_scd").Style.BackColor = Color.Red
                dgvReturn = False
            Else
                c_skey_Array.Add(CStr(Me.DGVHome.Rows(i).Cells("col_c_scd").Value))
            End If

            If Me.DGVHome.Rows(i).Cells("col_c_ad1").Value Is Nothing = False Then
                If Me.DGVHome.Rows(i).Cells("col_c_ad1").Value.ToString().Length > 200 Then
                    Me.DGVHome.Rows(i).Cells("col_c_ad1").Style.BackColor = Color.Red
                    dgvReturn = False
                End If
            End If

            If Me.DGVHome.Rows(i).Cells("col_c_ad2").Value Is Nothing = False Then
                If Me.DGVHome.Rows(i).Cells("col_c_ad2").Value.ToString().Length > 200 Then
                    Me.DGVHome.Rows(i).Cells("col_c_ad2").Style.BackColor = Color.Red
                    dgvReturn = False
                End If
            End If


        Next

        ' All row errors are reported with one notice after the loop rather than one per cell.
        If dgvReturn = False Then
            Me.ShowInformationBox(Me, "施設マスタには登録できない書式が含まれています")
            result = False
        End If

        ' The long-name question is asked even if format errors were already found, and answering
        ' No makes the result False.
        If dataFalge = True Then
            If Me.ShowQuestionBox(Me, "施設名が30字を超えるデータが含まれています。" + vbCrLf + "ラベル出力では表示が切れてしまいますが、このまま登録しますか?", False) = False Then
                result = False
            End If
        End If

        ' Only the first key missing from GroupHomeArray is reported, and this check leaves the
        ' result unchanged.
        If c_key_Array.Count > 0 Then
            For i As Integer = 0 To c_key_Array.Count - 1 Step 1
                If GroupHomeArray.Contains(c_key_Array(i)) = False Then
                    Me.ShowInformationBox(Me, "入力されている施設分類と登録されている施設分類の値が異なります")
                    Exit For
                End If
            Next
        End If

        ' Sorting puts equal values next to each other, which removeOverlap relies on. Example:
        ' "205","101","101" sorts to "101","101","205". removeOverlap returns two items against
        ' three, doubleCountArray holds "101", and every row with that c_skey turns red.
        d_key_Array.Sort()

        If removeOverlap(d_key_Array).Count.Equals(d_key_Array.Count) = False Then
            For i As Integer = 0 To DGVHome.Rows.Count - 2 Step 1
                ' Rows are matched by cell value with Contains, so every copy of a duplicated
                ' number is marked, not just the later ones.
                If doubleCountArray.Contains(Me.DGVHome.Rows(i).Cells("col_c_skey").Value) Then
                    Me.DGVHome.Rows(i).Cells("col_c_skey").Style.BackColor = Color.Red
                End If
            Next
            Me.ShowInformationBox(Me, "重複した値が含まれています")
            result = False
        End If
        ' doubleCountArray is a field that removeOverlap fills, so it is emptied here to stop one
        ' check's duplicates from marking rows in the next check.
        doubleCountArray.Clear()

        ' Only the first c_scd value missing from DivisionHomeArray is reported, and this check
        ' also leaves the result unchanged.
        If c_skey_Array.Count > 0 Then
            For i As Integer = 0 To c_skey_Array.Count - 1 Step 1
                If DivisionHomeArray.Contains(c_skey_Array(i)) = False Then
                    Me.ShowInformationBox(Me, "入力されている施設区分と登録されている施設区分の値が異なります")
                    Exit For
                End If
            Next
        End If


        Return result

    End Function

    ''' <summary>
    ''' Returns the distinct values of an already sorted list by keeping the first item and each
    ''' item that differs from its predecessor. Each equal adjacent pair adds the earlier value to
    ''' doubleCountArray, so a value seen three times is added twice. An empty input returns an
    ''' empty list, and the input list itself is not modified.
    ''' </summary>
    Private Function removeOverlap(ByRef numArray As ArrayList) As ArrayList

        Dim resultArray As New ArrayList


        If numArray.Count > 0 Then
            resultArray.Add(numArray.Item(0))
            If numArray.Count > 1 Then
                For i As Integer = 0 To numArray.Count - 2 Step 1
                    If numArray.Item(i).Equals(numArray.Item(i + 1)) = False Then
                        resultArray.Add(numArray.Item(i + 1))
                    Else
                        doubleCountArray.Add(numArray.Item(i))
                    End If
                Next
            End If
        End If

        Return resultArray

    End Function


    ''' <summary>
    ''' 指定されたビュー・テーブルが存在するか調べる
    ''' </summary>
    ''' <param name="viewName">調査対象のビュー・テーブル</param>
    ''' <returns>
    ''' 有りの場合Trueを返す
    ''' </returns>
    Private Function checkView(ByVal viewName As String) As Boolean

        ' The result starts False and becomes True only when a schema entry of type VIEW has a
        ' matching name. For MdbJetDouble or any other database kind nothing is checked and False
        ' is returned, which stops BtnDecision.
        checkView = False

        Dim database As DatabaseKind = AppGlobal.DB.GetSettingDatabaseKind(False)
        Dim cnt As Integer

        Select Case database

            Case DatabaseKind.SqlServer

                ''********************************************
                ''* SQL接続文字列を使用する場合

                Dim dbConn As System.Data.Common.DbConnection = Nothing
                Dim dtWk As System.Data.DataTable = Nothing

                Try
                    '********************************************
                    '* DBへ接続する
                    '********************************************
                    AppGlobal.DB.OpenConnection(False)

                    dbConn = AppGlobal.DB.GetConnection()

                    ' The fourth restriction filters on table type, so only views are listed, and
                    ' a plain table with the same name is not found.
                    dtWk = dbConn.GetSchema("Tables", New String() {Nothing, Nothing, Nothing, "VIEW"})

                    For cnt = 0 To dtWk.Rows.Count - 1
                        ' String.Equals is ordinal and ignores Option Compare Text, and the schema
                        ' name is upper-cased first. viewName must therefore be given in upper
                        ' case to match a name that contains letters.
                        If viewName.Equals(dtWk.Rows(cnt).Item("TABLE_NAME").ToString().ToUpper()) = True Then
                            checkView = True
                        End If
                    Next cnt

                Catch ex As Exception
                    'エラー発生時
                    Me.ShowErrorBox(AppGlobal.User, "マスタ情報取得中にエラーが発生しました。", ex)
                    If (Not dtWk Is Nothing) Then
                        dtWk.Dispose()
                        dtWk = Nothing
                    End If
                End Try

                'データベース接続を閉じる
                If (AppGlobal.DB.IsOpened() = True) Then
                    ' The shared connection opened by OpenConnection is closed here whether or not
                    ' the schema read failed.
                    AppGlobal.DB.CloseConnection(False)
                End If

                If (Not dbConn Is Nothing) Then
                    dbConn = Nothing
                End If

                If (Not dtWk Is Nothing) Then
                    dtWk.Dispose()
                    dtWk = Nothing
                End If

            Case DatabaseKind.MdbJet

                Dim dt As System.Data.DataTable = Nothing

                Dim dbConn As System.Data.OleDb.OleDbConnection
                Dim strCreateRapd As System.Data.OleDb.OleDbConnectionStringBuilder

                ' The Jet path opens its own OleDbConnection from the settings connection string
                ' instead of using the shared connection.
                dbConn = New System.Data.OleDb.OleDbConnection

                Try
                    strCreateRapd = AppGlobal.DB.GetConnectionStringMdb(0, False)
                    dbConn.ConnectionString = strCreateRapd.ConnectionString
                    dbConn.Open()
                    dt = dbConn.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "VIEW"})

                    For cnt = 0 To dt.Rows.Count - 1
                        If viewName.Equals(dt.Rows(cnt).Item("TABLE_NAME").ToString().ToUpper()) = True Then
                            checkView = True
                        End If
                    Next cnt

                Catch ex As Exception
                    'エラー発生時
                    Me.ShowErrorBox(AppGlobal.User, "マスタ情報取得中にエラーが発生しました。", ex)
                    dbConn.Close()
                End Try
                ' This Close also runs after the Catch has already closed the connection, and
                ' OleDbConnection allows Close on an already closed connection.
                dbConn.Close()

            Case DatabaseKind.MdbJetDouble


        End Select

    End Function
    ''' <summary>
    ''' Builds one INSERT per data row, reading cells by index 0 to 10 in the order created by
    ''' initializeDataGridView, which matches the INSERT column list. Single quotes are doubled, so
    ''' ab'c becomes 'ab''c'. Empty optional cells become '' through Convert.ToString, so they are
    ''' stored as empty strings rather than NULL.
    ''' </summary>
    Private Function sqlHomeView() As ArrayList

        Dim resultSqlString As New ArrayList
        Dim sqlViewTypeModify As String = String.Empty

        For i As Integer = 0 To Me.DGVHome.Rows.Count - 2 Step 1

            sqlViewTypeModify = "INSERT INTO 施設マスタ([c_id],[c_key],[c_skey],[c_data],[c_wk],[c_swk],[c_ad],[c_seki],[c_scd],[c_ad1],[c_ad2])"
            sqlViewTypeModify &= "VALUES('" & Replace(CStr(Me.DGVHome.Item(0, i).Value), "'", "''") _
                                     & "','" & Replace(CStr(Me.DGVHome.Item(1, i).Value), "'", "''") _
                                     & "','" & Replace(CStr(Me.DGVHome.Item(2, i).Value), "'", "''") & "'"
            sqlViewTypeModify &= ",'" & Replace(Convert.ToString(Me.DGVHome.Item(3, i).Value), "'", "''") _
                                     & "','" & Replace(Convert.ToString(Me.DGVHome.Item(4, i).Value), "'", "''") _
                                     & "','" & Replace(Convert.ToString(Me.DGVHome.Item(5, i).Value), "'", "''") & "'"
            sqlViewTypeModify &= ",'" & Replace(Convert.ToString(Me.DGVHome.Item(6, i).Value), "'", "''") _
                                     & "','" & Replace(Convert.ToString(Me.DGVHome.Item(7, i).Value), "'", "''") _
                                     & "','" & Replace(Convert.ToString(Me.DGVHome.Item(8, i).Value), "'", "''") & "'"
            sqlViewTypeModify &= ",'" & Replace(Convert.ToString(Me.DGVHome.Item(9, i).Value), "'", "''") _
                                     & "','" & Replace(Convert.ToString(Me.DGVHome.Item(10, i).Value), "'", "''") & "')"

            resultSqlString.Add(sqlViewTypeModify)

        Next

        Return resultSqlString

    End Function


    ''' <summary>
    ''' 指定されたテーブルのデータを削除しリストの内容を登録する
    ''' </summary>
    ''' <param name="insertArray">登録用SQLのリスト</param>
    ''' <returns>
    ''' False　処理エラー時
    ''' </returns>
    Private Function ClearViewData(ByRef insertArray As ArrayList) As Boolean


        ' This flag decides Commit or Rollback below, so an exception in the DELETE or in any
        ' INSERT undoes the whole replacement.
        Dim result As Boolean = True
        Dim dt As System.Data.DataTable = Nothing
        Dim dbTransaction() As System.Data.Common.DbTransaction = Nothing
        Dim dbCommand() As System.Data.Common.DbCommand = Nothing

        Try
            'SQL発行準備(トランザクション対応)
            AppGlobal.DB.OpenConnection(False)
            ' Both calls return arrays. Commands are paired with transactions by index, and each
            ' pair runs the same DELETE and the same full list of inserts.
            dbTransaction = AppGlobal.DB.GetDataTransaction(IsolationLevel.Serializable)
            dbCommand = AppGlobal.DB.GetDataCommand()

            For i As Integer = 0 To dbTransaction.Length - 1
                dbCommand(i).Transaction = dbTransaction(i)
            Next


            'SQL発行

            Dim ret As Integer
            For i As Integer = 0 To dbTransaction.Length - 1
                ' A CommandTimeout of 0 lets each statement run with no time limit.
                dbCommand(i).CommandTimeout = 0
                ' Every row of 施設マスタ is deleted first, so the inserts rebuild the table from the
                ' grid alone.
                ret = AppGlobal.DB.ExecuteCommandSql(dbCommand(i), "DELETE FROM 施設マスタ")
            Next

            For j As Integer = 0 To dbTransaction.Length - 1
                For i As Integer = 0 To insertArray.Count - 1 Step 1
                    dbCommand(j).CommandTimeout = 0
                    ret = AppGlobal.DB.ExecuteCommandSql(dbCommand(j), CStr(insertArray(i)))

                Next
            Next

        Catch ex As MessageDialogErrorException
            'エラー発生時
            Me.ShowErrorBox(AppGlobal.User, "処理中にエラーが発生しました。", ex)
            result = False
        Catch ex As Exception
            'エラー発生時
            Me.ShowErrorBox(AppGlobal.User, "処理中にエラーが発生しました。", ex)
            result = False
        End Try

        Try
            ' Every transaction gets the same outcome. dbTransaction is Nothing only when the
            ' failure came before GetDataTransaction returned, and in that case there is nothing
            ' to end.
            If dbTransaction Is Nothing = False Then
                For i As Integer = 0 To dbTransaction.Length - 1
                    If result = True Then
                        dbTransaction(i).Commit()
                    Else
                        dbTransaction(i).Rollback()
                    End If
                Next
            End If

        Catch ex As Exception
            'エラー発生時
            Me.ShowErrorBox(AppGlobal.User, "処理中にエラーが発生しました。", ex)
            result = False
        End Try

        'SQL発行破棄
        If (AppGlobal.DB.IsOpened = True) Then
            ' The connection is closed and the commands and transactions are disposed whether or
            ' not the write succeeded.
            AppGlobal.DB.CloseConnection(False)
        End If

        If dbCommand Is Nothing = False Then
            For i As Integer = 0 To dbCommand.Length - 1
                dbCommand(i).Dispose()
                dbCommand(i) = Nothing
            Next
            dbCommand = Nothing
        End If

        If dbTransaction Is Nothing = False Then
            For i As Integer = 0 To dbTransaction.Length - 1
                dbTransaction(i).Dispose()
                dbTransaction(i) = Nothing
            Next
            dbTransaction = Nothing
        End If


        'DTクリア
        If dt Is Nothing = False Then
            dt.Dispose()
            dt = Nothing
        End If

        If result = True Then
            'TRACEパス
            Return result
        Else
            'TRACEパス
            Return result
        End If

    End Function

    ''' <summary>
    ''' Creates the eleven columns in the order that sqlHomeView and the INSERT column list rely on.
    ''' Adding, removing or moving a column shifts the indexes used there and the font indexes
    ''' below.
    ''' </summary>
    Private Sub initializeDataGridView()
        Me.DGVHome.Columns.Add("col_c_id", "ID")
        Me.DGVHome.Columns(0).Width = 50
        ' Sorting is disabled on every column, so rows stay in the order they were imported.
        Me.DGVHome.Columns("col_c_id").SortMode = DataGridViewColumnSortMode.NotSortable
        Me.DGVHome.Columns.Add("col_c_key", "施設分類")
        Me.DGVHome.Columns("col_c_key").SortMode = DataGridViewColumnSortMode.NotSortable
        Me.DGVHome.Columns.Add("col_c_skey", "不在施設番号")
        Me.DGVHome.Columns("col_c_skey").SortMode = DataGridViewColumnSortMode.NotSortable
        Me.DGVHome.Columns.Add("col_c_data", "施設の名称")
        Me.DGVHome.Columns("col_c_data").SortMode = DataGridViewColumnSortMode.NotSortable
        Me.DGVHome.Columns.Add("col_c_wk", "管理番号")
        Me.DGVHome.Columns("col_c_wk").SortMode = DataGridViewColumnSortMode.NotSortable
        Me.DGVHome.Columns.Add("col_c_swk", "敬称")
        Me.DGVHome.Columns("col_c_swk").SortMode = DataGridViewColumnSortMode.NotSortable
        Me.DGVHome.Columns.Add("col_c_ad", "住所")
        Me.DGVHome.Columns("col_c_ad").SortMode = DataGridViewColumnSortMode.NotSortable
        Me.DGVHome.Columns.Add("col_c_seki", "電話番号＋宛名")
        Me.DGVHome.Columns("col_c_seki").SortMode = DataGridViewColumnSortMode.NotSortable
        Me.DGVHome.Columns.Add("col_c_scd", "施設区分")
        Me.DGVHome.Columns("col_c_scd").SortMode = DataGridViewColumnSortMode.NotSortable
        Me.DGVHome.Columns.Add("col_c_ad1", "郵便番号")
        Me.DGVHome.Columns("col_c_ad1").SortMode = DataGridViewColumnSortMode.NotSortable
        Me.DGVHome.Columns.Add("col_c_ad2", "その他")
        Me.DGVHome.Columns("col_c_ad2").SortMode = DataGridViewColumnSortMode.NotSortable

        ' Indexes 3, 6, 7 and 10 are 施設の名称, 住所, 電話番号＋宛名 and その他. When GetFontFamilyForPersonal
        ' returns a family, these columns get it at size 10.
        If Me.GetFontFamilyForPersonal() IsNot Nothing Then
            Me.DGVHome.Columns(3).DefaultCellStyle.Font = New Font(Me.GetFontFamilyForPersonal(), 10, FontStyle.Regular)
            Me.DGVHome.Columns(6).DefaultCellStyle.Font = New Font(Me.GetFontFamilyForPersonal(), 10, FontStyle.Regular)
            Me.DGVHome.Columns(7).DefaultCellStyle.Font = New Font(Me.GetFontFamilyForPersonal(), 10, FontStyle.Regular)
            Me.DGVHome.Columns(10).DefaultCellStyle.Font = New Font(Me.GetFontFamilyForPersonal(), 10, FontStyle.Regular)
        End If
    End Sub

    Private Sub DGVHome_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles DGVHome.CellPainting
        ' Row header cells have ColumnIndex -1. For these the default parts are painted first,
        ' then the 1-based row number is drawn right-aligned inside a 2-pixel inset, so row index
        ' 0 shows 1.
        If e.ColumnIndex < 0 And e.RowIndex >= 0 Then
            e.Paint(e.ClipBounds, DataGridViewPaintParts.All)

            Dim headerBounds As Rectangle = e.CellBounds
            headerBounds.Inflate(-2, -2)
            TextRenderer.DrawText(e.Graphics, _
                                  (e.RowIndex + 1).ToString(), _
                                  e.CellStyle.Font, _
                                  headerBounds, _
                                  e.CellStyle.ForeColor, _
                                  TextFormatFlags.VerticalCenter Or _
                                  TextFormatFlags.Right)
            ' Handled stops the grid from painting the header again over the drawn number.
            e.Handled = True
        End If
    End Sub

#End Region

End Class
