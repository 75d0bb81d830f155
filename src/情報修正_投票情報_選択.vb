' Shows the vote-information rows handed in by an owner form in a grid, lets the user pick one,
' and sets the owner's VoteInfo to the matching DataRow. Form_Load turns each table row into
' display strings, converting codes into labels. BtnSelect_Click rebuilds the personal-number,
' execution-date and election-name strings for every table row and compares them with the selected
' grid row to find its source row. Double-click and Enter go through BtnSelect via PerformClick.
' All of these are gated by mEnabled, which Load sets last. FormClosed releases the table and
' owner references.
Option Compare Text

Public Class 情報修正_投票情報_選択
    Inherits FormBasis

    ''' <summary>
    ''' 名簿の一覧表示時の列
    ''' </summary>
    Protected Enum VoterCol As Integer
        ''' <summary>
        ''' 名簿区分
        ''' </summary>
        名簿区分 = 0

        ''' <summary>
        ''' 漢字氏名
        ''' </summary>
        漢字氏名 = 1

        ''' <summary>
        ''' 生年月日
        ''' </summary>
        生年月日 = 2

        ''' <summary>
        ''' 性別
        ''' </summary>
        性別 = 3

        ''' <summary>
        ''' 執行日
        ''' </summary>
        執行日 = 4

        ''' <summary>
        ''' 選挙名
        ''' </summary>
        選挙名 = 5

        ''' <summary>
        ''' 個人番号
        ''' </summary>
        個人番号 = 6
    End Enum

    ''' <summary>
    ''' Used both when filling the grid and when matching in BtnSelect_Click, so both sides produce
    ''' the same date text; changing it in one place only would make matching fail.
    ''' </summary>
    Private Const FORMAT_DAY_TABLE As String = "gyy/MM/dd"
    Private Const FORMAT_DAY_TABLE_KIND As EraNameTextKind = EraNameTextKind.UPPER

    ''' <summary>
    ''' Rows must provide the columns 個人番号, 執行日, 選挙ID, 漢字氏名, 生年月日, 名簿区分 and 性別, which Load reads by
    ''' name.
    ''' </summary>
    Private mData As DataTable
    Private mOwner As 情報修正_投票情報修正

    Private mDataRows As DataRowCollection
    ''' <summary>
    ''' Stays False until the end of Form_Load, so the SelectionChanged events raised while rows are
    ''' added during loading return early.
    ''' </summary>
    Private mEnabled As Boolean

    Private BUTTON_BACK_COLOR As Color = Color.FromArgb(&HFF3399FF)
    Private BUTTON_FORE_COLOR As Color = Color.White
    ''' <summary>
    ''' Same as the normal back color, so focus is shown only by the fore color.
    ''' </summary>
    Private BUTTON_FORCUS_BACK_COLOR As Color = BUTTON_BACK_COLOR
    Private BUTTON_FORCUS_FORE_COLOR As Color = Color.FromArgb(&HFF000066)
    Private BUTTON_FORCUS_FORE_COLOR_BOLD As Color = Color.Yellow

    ''' <summary>
    ''' Only the references are stored; the grid is filled later, in Form_Load.
    ''' </summary>
    Public Sub New(ByRef datTable As DataTable, ByRef frmOwner As 情報修正_投票情報修正)
        MyBase.New()
        InitializeComponent()
        mData = datTable
        mOwner = frmOwner

    End Sub

    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        Me.Close()
    End Sub

    Private Sub BtnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSelect.Click
        If ((mOwner Is Nothing) Or (mData Is Nothing)) Then
            Return
        End If

        Dim selectData As List(Of String)
        Dim columnCount As Integer, selectRowIndex As Integer

        Dim strKojinNo As String, strExecuteDate As String, strElectionName As String
        Dim col As Integer, rowIndex As Integer
        Dim tempDate As Date, tempInteger As Integer
        Dim data() As String

        If (Me.DgvVoter.SelectedRows.Count < 1) Then
            Me.ShowInformationBox(Me, "情報を選択してください。")
            Return
        End If

        selectData = New List(Of String)
        '選択した情報をリストに入れる
        selectRowIndex = Me.DgvVoter.CurrentCell.RowIndex
        columnCount = Me.DgvVoter.ColumnCount
        ' Checks that the selected grid index falls within the table's row range before matching.
        If (Me.DgvVoter.SelectedRows.Item(0).Index < mData.Rows.Count) Then
            For col = 0 To columnCount - 1
                selectData.Add(If(CStr(Me.DgvVoter.Item(col, selectRowIndex).Value), String.Empty))
            Next

            strKojinNo = String.Empty
            strExecuteDate = String.Empty
            strElectionName = String.Empty

            If ((mData IsNot Nothing) And (mOwner IsNot Nothing)) Then
                Try

                    ' Each row's key is rebuilt exactly as Form_Load built it; for example 個人番号
                    ' 123 with PlacePersonNumber 8 gives "00000123". The loop does not stop on a
                    ' match, so if several rows match, the last one is assigned. Name, birth date,
                    ' kind and sex are not compared.
                    For rowIndex = 0 To mData.Rows.Count - 1
                        ReDim data(Me.DgvVoter.ColumnCount - 1)

                        For col = 0 To 0
                            data(col) = String.Empty
                        Next
                        strKojinNo = Me.GetLong(mData.Rows(rowIndex)("個人番号")).ToString.PadLeft(AppGlobal.System.PlacePersonNumber, "0"c)

                        tempDate = Me.GetDate(mData.Rows(rowIndex)("執行日"))
                        ' Date.MinValue means no date; Load leaves that cell empty, so an empty
                        ' string is used here to match it.
                        If (tempDate <> Date.MinValue) Then
                            strExecuteDate = AppGlobal.Format.ToJP(tempDate, FORMAT_DAY_TABLE, FORMAT_DAY_TABLE_KIND)
                        Else
                            strExecuteDate = String.Empty
                        End If

                        tempInteger = Me.GetInteger(mData.Rows(rowIndex)("選挙ID"))
                        strElectionName = AppGlobal.Election.GetElectionName(tempInteger)

                        If ((strKojinNo.Equals(selectData(VoterCol.個人番号))) And (strExecuteDate.Equals(selectData(VoterCol.執行日))) And (strElectionName.Equals(selectData(VoterCol.選挙名)))) Then
                            mOwner.VoteInfo = mData.Rows(rowIndex)
                        End If
                    Next

                Catch ex As Exception
                    ' If a row fails to convert, the grid is cleared and the form still closes
                    ' below; a VoteInfo already assigned before the error is kept.
                    Me.ShowErrorBox(AppGlobal.User, "情報の表示中にエラーが発生しました。", ex)
                    Me.DgvVoter.Rows.Clear()
                End Try
            End If
        End If
        ' Closes whether or not a row matched; with no match, the owner's VoteInfo is left as it
        ' was.
        Me.Close()
    End Sub

    Private Sub Form_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        mData = Nothing
        mOwner = Nothing
    End Sub

    Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Set up first so that the load errors below can be reported.
        Me.InitializeErrorBox(Me, AppGlobal.System)
        If (mOwner IsNot Nothing) Then
            Me.BtnSelect.BackColor = Me.BUTTON_BACK_COLOR
            Me.BtnSelect.BackFocus = Me.BUTTON_FORCUS_BACK_COLOR
            Me.BtnSelect.ForeColor = Me.BUTTON_FORE_COLOR
            ' The focus fore color depends on the focus font: yellow for a bold focus font,
            ' otherwise BUTTON_FORCUS_FORE_COLOR.
            If (Me.BtnSelect.FocusFont Is Nothing) Then
                Me.BtnSelect.ForeFocusColor = Me.BUTTON_FORCUS_FORE_COLOR
            ElseIf (Me.BtnSelect.FocusFont.Bold = True) Then
                Me.BtnSelect.ForeFocusColor = Me.BUTTON_FORCUS_FORE_COLOR_BOLD
            Else
                Me.BtnSelect.ForeFocusColor = Me.BUTTON_FORCUS_FORE_COLOR
            End If

            Me.BtnCancel.BackColor = Me.BUTTON_BACK_COLOR
            Me.BtnCancel.BackFocus = Me.BUTTON_FORCUS_BACK_COLOR
            Me.BtnCancel.ForeColor = Me.BUTTON_FORE_COLOR
            If (Me.BtnCancel.FocusFont Is Nothing) Then
                Me.BtnCancel.ForeFocusColor = Me.BUTTON_FORCUS_FORE_COLOR
            ElseIf (Me.BtnCancel.FocusFont.Bold = True) Then
                Me.BtnCancel.ForeFocusColor = Me.BUTTON_FORCUS_FORE_COLOR_BOLD
            Else
                Me.BtnCancel.ForeFocusColor = Me.BUTTON_FORCUS_FORE_COLOR
            End If

            ' Grid selection colors come from the owner's text focus colors, so the selection
            ' looks the same as on the owner form.
            Me.DgvVoter.DefaultCellStyle.SelectionBackColor = mOwner.TEXT_FORCUS_BACK_COLOR
            Me.DgvVoter.ColumnHeadersDefaultCellStyle.SelectionBackColor = mOwner.TEXT_FORCUS_BACK_COLOR
            Me.DgvVoter.RowHeadersDefaultCellStyle.SelectionBackColor = mOwner.TEXT_FORCUS_BACK_COLOR
            Me.DgvVoter.DefaultCellStyle.SelectionForeColor = mOwner.TEXT_FORCUS_FORE_COLOR
            Me.DgvVoter.ColumnHeadersDefaultCellStyle.SelectionForeColor = mOwner.TEXT_FORCUS_FORE_COLOR
            Me.DgvVoter.RowHeadersDefaultCellStyle.SelectionForeColor = mOwner.TEXT_FORCUS_FORE_COLOR
        End If

        ' Clears the grid so it holds only the rows built from mData.
        Me.DgvVoter.Rows.Clear()

        Dim result As Boolean
        Dim col As Integer, rowIndex As Integer
        Dim strKindStr As String
        Dim tempDate As Date, tempInteger As Integer
        Dim data() As String

        ' Select stays disabled unless both the table and the owner are present and filling
        ' succeeds.
        result = (mData IsNot Nothing) And (mOwner IsNot Nothing)

        If ((mData Is Nothing) = False And (mOwner Is Nothing) = False) Then
            Try
                For rowIndex = 0 To mData.Rows.Count - 1
                    ' One string per grid column, placed by VoterCol indexes, so the grid's column
                    ' order must match that enum.
                    ReDim data(Me.DgvVoter.ColumnCount - 1)

                    For col = 0 To 0
                        data(col) = String.Empty
                    Next
                    data(VoterCol.漢字氏名) = Me.GetString(mData.Rows(rowIndex)("漢字氏名"))
                    data(VoterCol.生年月日) = Me.GetDateIntJP(mData.Rows(rowIndex)("生年月日"))

                    tempDate = Me.GetDate(mData.Rows(rowIndex)("執行日"))
                    If (tempDate <> Date.MinValue) Then
                        data(VoterCol.執行日) = AppGlobal.Format.ToJP(tempDate, FORMAT_DAY_TABLE, FORMAT_DAY_TABLE_KIND)
                    End If

                    tempInteger = Me.GetInteger(mData.Rows(rowIndex)("選挙ID"))
                    data(VoterCol.選挙名) = AppGlobal.Election.GetElectionName(tempInteger)

                    strKindStr = Me.GetString(mData.Rows(rowIndex)("名簿区分"))
                    ' 名簿区分 codes 0 to 4 and 9 get labels; any other code leaves the cell empty.
                    If (strKindStr.Equals("0")) Then
                        data(VoterCol.名簿区分) = "通常選挙"
                    ElseIf (strKindStr.Equals("1")) Then
                        data(VoterCol.名簿区分) = "農業委員会選挙"
                    ElseIf (strKindStr.Equals("2")) Then
                        data(VoterCol.名簿区分) = "海区選挙"
                    ElseIf (strKindStr.Equals("3")) Then
                        data(VoterCol.名簿区分) = "財産区選挙"
                    ElseIf (strKindStr.Equals("4")) Then
                        data(VoterCol.名簿区分) = "土地改良区選挙"
                    ElseIf (strKindStr.Equals("9")) Then
                        data(VoterCol.名簿区分) = "国民投票"
                    End If

                    ' 1 and 2 are shown as 男 and 女; any other value leaves the cell empty.
                    tempInteger = Me.GetInteger(mData.Rows(rowIndex)("性別"))
                    If (tempInteger = 1) Then
                        data(VoterCol.性別) = "男"
                    ElseIf (tempInteger = 2) Then
                        data(VoterCol.性別) = "女"
                    End If

                    ' The padded form must match the one built in BtnSelect_Click, or no row will
                    ' be found.
                    data(VoterCol.個人番号) = Me.GetLong(mData.Rows(rowIndex)("個人番号")).ToString.PadLeft(AppGlobal.System.PlacePersonNumber, "0"c)

                    Me.DgvVoter.Rows.Add(data)
                Next
            Catch ex As Exception
                Me.ShowErrorBox(AppGlobal.User, "情報の表示中にエラーが発生しました。", ex)
                ' Removes any rows added before the failure and disables selection through result.
                Me.DgvVoter.Rows.Clear()
                result = False
            End Try
        End If
        ' Selects the first row so Select can be used at once.
        If (Me.DgvVoter.Rows.Count > 0) Then Me.DgvVoter.Rows(0).Selected = True

        ' Column 1's font is taken from its own style, then its inherited style, then a 10-point
        ' regular font of the form's family, and then passed to CreateFontForPersonal; it is
        ' applied only if that returns a font.
        Dim cellFont As Font = Nothing
        If (Me.DgvVoter.Columns(1).HasDefaultCellStyle = True) Then
            cellFont = Me.DgvVoter.Columns(1).DefaultCellStyle.Font
        End If
        If (cellFont Is Nothing) Then
            cellFont = Me.DgvVoter.Columns(1).InheritedStyle.Font
        End If
        If (cellFont Is Nothing) Then
            cellFont = New Font(Me.Font.FontFamily, 10, FontStyle.Regular)
        End If
        cellFont = Me.CreateFontForPersonal(cellFont)
        If (cellFont IsNot Nothing) Then
            Me.DgvVoter.Columns(1).DefaultCellStyle.Font = cellFont
        End If

        Me.BtnSelect.Enabled = result
        mEnabled = result

    End Sub

    Private Sub DgvVoter_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles DgvVoter.DoubleClick
        ' Ignored until loading has succeeded; a double-click acts only when exactly one row is
        ' selected.
        If (mEnabled = False) Then Return

        If (Me.DgvVoter.SelectedRows.Count = 1) Then
            Me.BtnSelect.PerformClick()
        End If
    End Sub

    Private Sub DgvVoter_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles DgvVoter.KeyDown
        ' Enter acts as Select only after a successful load and when exactly one row is selected.
        If (mEnabled = False) Then Return

        If ((e.KeyValue = System.Windows.Forms.Keys.Enter) AndAlso (Me.DgvVoter.SelectedRows.Count = 1)) Then
            Me.BtnSelect.PerformClick()
        End If
    End Sub

    Private Sub DgvVoter_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles DgvVoter.SelectionChanged
        If (mEnabled = False) Then Return

        ' After loading, Select is enabled exactly when one row is selected.
        Me.BtnSelect.Enabled = (Me.DgvVoter.SelectedRows.Count = 1)
    End Sub

End Class
