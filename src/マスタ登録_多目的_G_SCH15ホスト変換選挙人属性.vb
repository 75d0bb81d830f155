' Maps each code of a source master (the 選挙人属性マスタ by default) to a code in the DataS column, with
' one grid row per source code. InitializeSetting reads the source master once into mSourceInner,
' which feeds the CodeS combo column. SetTableDefault then adds a default row for every source
' code, and AdjustTable adds rows only for codes missing from the loaded table. mSourceInner must
' be filled before either table method runs, and DisposeValue clears it.
Option Compare Text

Public Class マスタ登録_多目的_G_SCH15ホスト変換選挙人属性
    Inherits マスタ登録_多目的_Basis汎用マスタ

#Region "ローカルメンバー変数の定義 --------------"
    ''' <summary>
    ''' Holds the source master's items in c_key order. After a failed or empty read it holds a
    ''' zero-length array, never Nothing.
    ''' </summary>
    Private mSourceInner() As CodeItemString
    ' The master whose codes are mapped, and its name in messages; G_SCH04 maps 投票事由 instead.
    Protected mSourceMaster As String = "選挙人属性マスタ"
    Protected mSourceName As String = "選挙人属性"
#End Region

#Region "テーブルの編集処理の実装 SET/DISP/GET ----"

    ''' <summary>
    ''' 画面コントロールの初期化を行います。
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub InitializeSetting()
        LOCK_COLUMN = New String() {"CodeS"}
        ITEMLOCK_USE = True

        ' Must run here, because SetTableDefault and AdjustTable index mSourceInner.
        initializeDataGridView()
    End Sub

    ''' <summary>
    ''' テーブルに初期値を設定します。
    ''' </summary>
    ''' <param name="datTable"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub SetTableDefault(ByRef datTable As DataTable)
        Dim i As Integer

        For i = 0 To mSourceInner.Length - 1
            addDefaultNewRow(datTable, i)
        Next
    End Sub

    ''' <summary>
    ''' 取得したテーブルを編集します
    ''' </summary>
    ''' <param name="datTable"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub AdjustTable(ByRef datTable As DataTable)
        Dim i As Integer

        For i = 0 To mSourceInner.Length - 1
            ' Quotes are doubled, so a code A'1 becomes the filter [CodeS]='A''1'.
            Dim objDataRow() As DataRow = datTable.Select("[CodeS]='" & mSourceInner(i).Code.Replace("'", "''") & "'")

            ' Only codes that have no row get one, so an existing row keeps its DataS value.
            If objDataRow.Length < 1 Then
                addDefaultNewRow(datTable, i)
            End If
        Next
    End Sub

    ''' <summary>
    ''' 登録処理で入力チェックに引っかかった場合、その内容を返します。
    ''' </summary>
    ''' <param name="intRow"></param>
    ''' <param name="intCol"></param>
    ''' <param name="strValue">エラーの内容を返します</param>
    ''' <remarks></remarks>
    Protected Overrides Function CheckInputData(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean
        Dim blnResult As Boolean = True

        ' Columns other than DataS always pass with True.
        If DgvEdit.Columns(intCol).Name.Equals("DataS") Then
            blnResult = IsInputValueExist(intRow, intCol, strValue)
        End If

        Return blnResult
    End Function

    ''' <summary>
    ''' データをクリアします。
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub DisposeValue()
        mSourceInner = Nothing
    End Sub
#End Region

#Region "ローカルプロシージャーの定義 ------------"

    Private Sub addDefaultNewRow(ByRef datTable As DataTable, ByRef intIndex As Integer)
        Dim datRow As DataRow = datTable.NewRow

        SetAddRowDefault(datRow)

        datRow.Item("CodeS") = mSourceInner(intIndex).Code
        ' A new row starts by mapping the code to itself, for example code 3 to 3, until it is
        ' edited.
        datRow.Item("DataS") = mSourceInner(intIndex).Code

        datTable.Rows.Add(datRow)
    End Sub

    Private Sub initializeDataGridView()
        mSourceInner = Nothing

        Dim dgcCell As DataGridViewComboBoxColumn
        Dim strSQL As String
        Dim tblResult As DataTable = Nothing

        ' The table name comes from mSourceMaster, so a subclass that changes it reads a different
        ' master with the same column names.
        strSQL = "SELECT [c_key]AS[Code],[c_data]AS[Text] FROM " & mSourceMaster & " ORDER BY [c_key] ASC;"

        Try
            Dim strKey As String
            Dim strItem As String

            tblResult = AppGlobal.DB.GetDataTable(strSQL)

            If tblResult.Rows.Count > 0 Then
                ReDim mSourceInner(tblResult.Rows.Count - 1)

                If tblResult.Rows.Count > 0 Then
                    Dim i As Integer
                    For i = 0 To tblResult.Rows.Count - 1
                        strKey = GetString(tblResult.Rows(i).Item("Code"))
                        strItem = GetString(tblResult.Rows(i).Item("Text")).Trim

                        ' The combo shows this item's ItemText and stores its Code.
                        mSourceInner(i) = New CodeItemString(strItem, strKey, True, "：")
                    Next
                End If
            End If
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, mSourceName & "の取得中にエラーが発生しました。", ex, strSQL)
            ' Resetting here sends the failure to the zero-length case below.
            mSourceInner = Nothing
        Finally
            If tblResult IsNot Nothing Then
                tblResult.Dispose()
                tblResult = Nothing
            End If
        End Try

        If mSourceInner Is Nothing Then
            ' A zero-length array keeps the DataSource valid and makes every Length loop run zero
            ' times.
            ReDim mSourceInner(-1)
        End If

        dgcCell = CType(DgvEdit.Columns("CodeS"), DataGridViewComboBoxColumn)

        dgcCell.DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton
        dgcCell.DataSource = mSourceInner
        dgcCell.DisplayMember = "ItemText"
        dgcCell.ValueMember = "Code"
        ' String matches the Code values that addDefaultNewRow writes into CodeS.
        dgcCell.ValueType = GetType(String)
    End Sub

#End Region
End Class
