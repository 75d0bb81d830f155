' Fills the code drop-down column of the shared edit grid with a code/name list chosen by
' PlaceKind, and switches the grid's input mode per column. Each subclass sets PlaceKind in its
' constructor after InitializeComponent. The InitializeSetting override then runs
' initializeDataGridView, which queries either the reception place table or the voting district
' table. It turns the rows into CodeItemString pairs and binds them to the CodeS column with a
' matching header.
Option Compare Text

Imports System.Data
Imports System.Text

Partial Public Class マスタ登録_多目的_G_PVH_Basis
    Inherits マスタ登録_多目的_Basis汎用マスタ


    '受付場所コード一覧
    Private mSourcePlace As CodeItemString()

    ''' <summary>区分番号</summary>
    Protected Enum enmPlaceKind
        ''' <summary>受付場所コード</summary>
        UketukeBasyo = 1
        ''' <summary>投票区コード</summary>
        Touhyouku = 2
    End Enum

    ''' <summary>
    ''' Selects which table and header the drop-down uses; it must be set before InitializeSetting
    ''' runs.
    ''' </summary>
    Protected PlaceKind As enmPlaceKind

    ''' <summary>初期処理（各自オーバーライド要）</summary>
    Protected Overrides Sub InitializeSetting()

        'DataGridView初期化
        Me.initializeDataGridView()

    End Sub

    ''' <summary>デフォルトのデータ定義をセットする（各自オーバーライド要）</summary>
    Protected Overrides Sub SetTableDefault(ByRef datTable As DataTable)

    End Sub

    ''' <summary>DataGridView初期化</summary>
    Private Sub initializeDataGridView()

        ' Without an open database the column is left unbound and keeps its designer header.
        If AppGlobal.DB Is Nothing Then Exit Sub
        If AppGlobal.DB.IsCreated() = False Then Exit Sub

        '受付場所コード一覧取得
        mSourcePlace = Nothing
        Dim dcCodeS As DataGridViewComboBoxColumn
        Dim datCodeName As DataTable = Nothing
        Dim buf As String = Nothing
        Dim Head As String = Nothing
        Dim Body As String = Nothing
        Try

            Select Case PlaceKind
                Case enmPlaceKind.UketukeBasyo
                    buf = "SELECT [受付場所コード]AS[Code], [受付場所名]AS[Text]"
                    buf += " FROM 受付場所情報 ORDER BY [受付場所コード] ASC;"
                    Head = "受付場所情報"
                    Body = "受付場所"
                Case enmPlaceKind.Touhyouku
                    buf = "SELECT [投票区コード]AS[Code], [投票所名]AS[Text]"
                    buf += " FROM 投票区情報 ORDER BY [投票区コード] ASC;"
                    Head = "投票区情報"
                    Body = "投票場所"
            End Select
            ' Both queries alias their columns to Code and Text, so the loop below reads either
            ' result the same way.
            datCodeName = AppGlobal.DB.GetDataTable(buf)

            ' With zero rows the upper bound is -1, giving an empty array rather than Nothing, so
            ' the column binds to an empty list.
            ReDim mSourcePlace(datCodeName.Rows.Count - 1)

            If datCodeName.Rows.Count > 0 Then
                For i As Integer = 0 To datCodeName.Rows.Count - 1
                    Dim s0 As String = Me.GetString(datCodeName.Rows(i).Item("Code"))
                    Dim s1 As String = Me.GetString(datCodeName.Rows(i).Item("Text")).Trim()
                    ' The trimmed name is the display text and the code is kept as returned.
                    mSourcePlace(i) = New CodeItemString(s1, s0)
                Next i
            End If

        Catch ex As Exception
            ' The SQL is passed along for the error report; the list is then dropped, so the
            ' column is bound to Nothing and offers no choices.
            Me.ShowErrorBox(AppGlobal.User, Head & "の取得中にエラーが発生しました。", ex, buf)
            mSourcePlace = Nothing
        Finally
            If datCodeName IsNot Nothing Then
                datCodeName.Dispose()
                datCodeName = Nothing
            End If
        End Try

        dcCodeS = DirectCast(DgvEdit.Columns("CodeS"), DataGridViewComboBoxColumn)
        dcCodeS.DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton
        dcCodeS.DataSource = mSourcePlace
        dcCodeS.DisplayMember = "Text"
        dcCodeS.ValueMember = "Code"
        dcCodeS.ValueType = GetType(String)
        dcCodeS.HeaderText = Body

    End Sub

    Private Sub DgvEdit_CellEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DgvEdit.CellEnter
        ' Option Compare Text makes this name check case-insensitive; only DataS gets Hiragana
        ' input, and every other column has the IME disabled.
        Dim colname As String = DgvEdit.Columns(e.ColumnIndex).Name
        If colname = "DataS" Then
            DgvEdit.ImeMode = Windows.Forms.ImeMode.Hiragana
        Else
            DgvEdit.ImeMode = Windows.Forms.ImeMode.Disable
        End If
    End Sub


End Class
