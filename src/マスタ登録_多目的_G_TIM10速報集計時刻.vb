' Maintains a grid of numbered aggregation times, where each row pairs a count (CodeI) with a time
' of day (DataD). Validation runs in two layers: the per-cell override checks the time format of
' DataD cells, and the whole-grid override runs after the base checks and a duplicate-time check.
' The whole-grid check copies each row into an InputValue, sorts the copies by CodeI with
' InputValue acting as its own comparer, and requires consecutive counts with strictly increasing
' times. New tables start with six default rows, and times are displayed as hours and minutes
' only.
Option Strict Off
Option Explicit On

''' <summary>
''' マスタ登録_多目的_G_TIM10速報集計時刻フォーム
''' </summary>
''' <remarks></remarks>
Public Class マスタ登録_多目的_G_TIM10速報集計時刻

    '****************************************************************
    '機　能：入力チェック処理
    '返り値：True:OK  False:NG
    '機　能：入力されたデータの妥当性チェックを行う 
    '    　：コントロール個別のチェックはCheckInputData(int,int,String)
    '    　：のオーバーライドにより行う
    '****************************************************************
    Protected Overrides Function CheckInputData() As Boolean
        Dim blnRet As Boolean
        Dim intRow As Integer
        Dim intTargetIndex As Integer
        Dim currentValue As InputValue
        Dim nextValue As InputValue

        'スーパークラスの入力チェックを行う
        blnRet = MyBase.CheckInputData()

        '時刻の重複チェック
        If blnRet Then
            blnRet = Me.IsInputColumnsNoDuplicate("DataD")
        End If

        '時刻の大小関係をチェックする
        If blnRet Then

            'ソート用コレクションに現在入力されている時刻を設定
            With New ArrayList()
                For intRow = 0 To DgvEdit.RowCount - 1
                    ' Each row's cell text is parsed into a count and a time, and the grid row
                    ' index is kept so that a failing row can be focused later.
                    .Add(New InputValue(AppGlobal.Format.ParseInteger(DirectCast(DgvEdit("CodeI", intRow).Value, String)), AppGlobal.Format.ParseDate(DirectCast(DgvEdit("DataD", intRow).Value, String)), intRow))
                Next intRow

                '入力されている時刻のソート
                .Sort(New InputValue())

                '時刻の大小関係チェック
                For intTargetIndex = 1 To .Count - 1
                    ' After sorting, nextValue holds the earlier element of each adjacent pair and
                    ' currentValue the later one.
                    nextValue = CType(.Item(intTargetIndex - 1), InputValue)
                    currentValue = CType(.Item(intTargetIndex), InputValue)

                    '連番チェック
                    blnRet = (currentValue.CodeI - nextValue.CodeI = 1)
                    ' CodeI values of 1, 2, 4 fail at the pair (2, 4) because 4 - 2 = 2, so gaps
                    ' are rejected as well as unordered numbering.
                    If Not blnRet Then
                        Me.ShowInformationBox(Me, DgvEdit.Columns("CodeI").HeaderText & "は連番で設定してください。")
                    End If

                    ' The time order is checked only for pairs whose counts are already
                    ' consecutive, so each failing pair produces at most one message.
                    If blnRet Then

                        '時刻の大小関係をチェック
                        blnRet = DateTime.Compare(nextValue.DataD, currentValue.DataD) < 0
                        ' The comparison is strict, so an equal time fails; for example, 11:00
                        ' after 09:00 passes, but 09:00 after 11:00 fails.
                        If Not blnRet Then
                            Me.ShowInformationBox(Me, DgvEdit.Columns("DataD").HeaderText & _
                                              "は" & DgvEdit.Columns("CodeI").HeaderText & "と同じ順番で設定してください。")
                        End If
                    End If

                    If Not blnRet Then
                        ' Focus moves to the later row of the failing pair, and the loop stops at
                        ' the first error.
                        DgvEdit.CurrentCell = DgvEdit.Item("CodeI", currentValue.RowIndex)
                        Exit For
                    End If
                Next intTargetIndex

                .Clear()
            End With
        End If

        ' With zero or one row the loop body never runs, so the result of the base and duplicate
        ' checks is returned unchanged.
        Return blnRet
    End Function

    Protected Overrides Function CheckInputData( _
                        ByRef intRow As Integer, _
                        ByRef intCol As Integer, _
                        ByRef strValue As String) As Boolean

        Dim blnRet As Boolean = True

        'コントロールの列ごとにチェックを行う
        With DgvEdit.Columns(intCol)
            ' Select Case True takes the first column name that matches; any other column passes
            ' with the initial True.
            Select Case True
                Case .Name.Equals("DataD")

                    '値の書式チェック
                    blnRet = Me.IsInputValueTime(intRow, intCol, strValue)
            End Select
        End With

        Return blnRet

    End Function

    Protected Overloads Overrides Function GetViewDateText(ByRef objValue As Object) As String
        ' DBNull cells show as blank; any other value must be a DateTime, and its date part is not
        ' shown.
        If IsDBNull(objValue) Then
            Return String.Empty
        End If

        Return DirectCast(objValue, DateTime).ToString("HH:mm", AppGlobal.Format.FormatGG)
    End Function

    Protected Overrides Sub InitializeSetting()
        'フォーム初期設定
        '行追加ボタン 使用可
        Me.ADD_ROW_VOTED_ENABLED = True
        '行削除ボタン　使用可
        Me.DELETE_ROW_VOTED_ENABLED = True
        '全件削除する場合も保存 可
        Me.ALL_ROW_DELETE_SAVE = True
    End Sub

    Protected Overrides Sub SetTableDefault(ByRef datTable As DataTable)

        Dim intCount As Integer
        Dim drw As DataRow

        For intCount = 1 To 6
            drw = datTable.NewRow()

            ' Defaults are applied first, so the CodeI and DataD values assigned below take
            ' precedence over them.
            Me.SetAddRowDefault(drw)

            drw("CodeI") = intCount
            ' Hours start at 9 and step by 2, so counts 1 to 6 get 09:00, 11:00, 13:00, 15:00,
            ' 17:00 and 19:00 on the DateTime.MinValue date.
            drw("DataD") = DateTime.MinValue.AddHours(9 + (intCount - 1) * 2)

            datTable.Rows.Add(drw)
        Next

    End Sub

    ''' <summary>
    ''' 時刻入力値の比較を行う為のクラス
    ''' </summary>
    ''' <remarks></remarks>
    Private Class InputValue
        Implements System.Collections.IComparer

        ''' <summary>
        ''' 回数(CodeI)
        ''' </summary>
        ''' <remarks></remarks>
        Public CodeI As Integer

        ''' <summary>
        ''' 集計時刻(DataD)
        ''' </summary>
        ''' <remarks></remarks>
        Public DataD As DateTime

        ''' <summary>
        ''' 入力行
        ''' </summary>
        ''' <remarks></remarks>
        Public RowIndex As Integer

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            ' In this form, the parameterless instance is only passed to Sort as the comparer.
            CodeI = Integer.MinValue
            DataD = DateTime.MinValue
            RowIndex = Integer.MinValue
        End Sub

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="intCode">回数(CodeI)</param>
        ''' <param name="datData">集計時刻(DataD)</param>
        ''' <param name="intRowIndex">入力行</param>
        ''' <remarks></remarks>
        Public Sub New(ByRef intCode As Integer, ByRef datData As DateTime, ByRef intRowIndex As Integer)
            CodeI = intCode
            DataD = datData
            RowIndex = intRowIndex
        End Sub

        ''' <summary>
        '''　オブジェクトの比較を行う
        ''' </summary>
        ''' <param name="x">比較元InputValue</param>
        ''' <param name="y">比較先InputValue</param>
        ''' <returns>
        ''' 　　0の場合、オブジェクト同士が等値であることを示す
        ''' 　　マイナスの場合、比較元が比較先より小さい事を示す
        ''' 　　プラスの場合、比較元が比較先より大きい事を示す
        ''' </returns>
        ''' <remarks></remarks>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare

            If TypeOf x Is InputValue And _
                 TypeOf y Is InputValue Then

                Dim sourceValue As InputValue
                Dim targetValue As InputValue

                sourceValue = CType(x, InputValue)
                targetValue = CType(y, InputValue)

                ' The subtraction orders items by ascending CodeI: for example, 2 against 5 gives
                ' -3, so 2 sorts first.
                Return (sourceValue.CodeI - targetValue.CodeI)

            Else

                ' デフォルトのコンパレータを使用します。
                With New System.Collections.CaseInsensitiveComparer()

                    ' The arguments are passed as (y, x), so a pair that is not InputValue
                    ' compares case-insensitively in reverse order.
                    Return .Compare(y, x)

                End With

            End If

        End Function
    End Class
End Class
