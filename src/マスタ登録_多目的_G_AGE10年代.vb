' Sets up the ten-year age group master, whose rows pair an integer CodeI with an integer CodeS.
' Single-cell checks limit CodeS to integers and a non-blank DataI to values of at least 1. The
' whole-grid check runs the base check, then requires each code to be unique. It then sorts rows
' by CodeI with the nested comparer and requires CodeI to step by exactly one while CodeS rises
' strictly.
Option Compare Text

Partial Public Class マスタ登録_多目的_G_AGE10年代

    ''' <summary>
    ''' 入力値のエラーチェックを行う
    ''' </summary>
    ''' <returns>True:エラー無し、False:エラー有り</returns>
    ''' <remarks></remarks>
    Protected Overrides Function CheckInputData() As Boolean

        Dim blnRet As Boolean

        ' Each later check runs only while blnRet stays True, so the first failure ends the chain
        ' and only its message is shown.
        blnRet = MyBase.CheckInputData()

        '重複データの確認
        If (blnRet = True) Then
            blnRet = Me.IsInputColumnsNoDuplicate("CodeI")
        End If
        If (blnRet = True) Then
            blnRet = Me.IsInputColumnsNoDuplicate("CodeS")
        End If

        '順番の確認
        If (blnRet = True) Then

            Dim intASCD_S As New ArrayList()
            Dim intRow As Integer
            Dim intPreBaseCD_S() As Integer
            Dim intBaseCD_S() As Integer

            ' Each entry holds {CodeI, CodeS, grid row index}. The index survives sorting, so a
            ' failure can move focus back to the right row.
            For intRow = 0 To Me.DgvEdit.RowCount - 1

                'コードをソートするための比較用配列に格納
                intASCD_S.Add(New Integer() {Format.ParseInteger(DirectCast(Me.DgvEdit("CodeI", intRow).Value, String)), Format.ParseInteger(DirectCast(Me.DgvEdit("CodeS", intRow).Value, String)), intRow})

            Next

            ' Sorting uses CodeI alone, so the order of CodeS is tested afterwards rather than
            ' imposed.
            intASCD_S.Sort(New CodeComparer)

            'コード順確認
            For intRow = 1 To intASCD_S.Count - 1

                intPreBaseCD_S = intASCD_S(intRow - 1)
                intBaseCD_S = intASCD_S(intRow)

                '連番確認
                blnRet = ((intBaseCD_S(0) - intPreBaseCD_S(0)) = 1)
                ' Adjacent sorted CodeI values must differ by 1: 0,1,2 passes, while 0,2 fails at
                ' the second entry.
                If (blnRet = False) Then
                    Me.ShowInformationBox(Me, DgvEdit.Columns("CodeS").HeaderText & "は連番で設定してください。")
                End If

                '昇順確認
                If (blnRet = True) Then
                    ' CodeS must strictly increase along CodeI order: CodeI 3→23 then 4→24 passes,
                    ' but 3→23 then 4→23 fails.
                    blnRet = (intPreBaseCD_S(1) < intBaseCD_S(1))
                    If (blnRet = False) Then
                        Me.ShowInformationBox(Me, DgvEdit.Columns("CodeS").HeaderText & "は" & DgvEdit.Columns("CodeI").HeaderText & "と同じ順番で設定してください。")
                    End If
                End If

                If (blnRet = False) Then
                    ' Focus moves to the CodeS cell of the later entry of the failing pair. The
                    ' loop then stops, so only one message appears.
                    DgvEdit.CurrentCell = DgvEdit("CodeS", intBaseCD_S(2))
                    Exit For
                End If

            Next

            intASCD_S.Clear()

            intASCD_S = Nothing

        End If

        Return blnRet

    End Function


    ''' <summary>
    ''' 入力値のエラーチェックを行う(1箇所)
    ''' </summary>
    ''' <param name="intRow">チェック対象の編集グリッドの行Index</param>
    ''' <param name="intCol">チェック対象の編集グリッドの列Index</param>
    ''' <param name="strValue">チェック対象の値</param>
    ''' <returns>True:エラー無し、False:エラー有り</returns>
    ''' <remarks></remarks>
    Protected Overrides Function CheckInputData(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean

        Dim blnRet As Boolean
        Dim intVal As Integer

        blnRet = True

        ' Only the CodeS and DataI columns are checked here; any other column passes with blnRet
        ' still True.
        If Me.DgvEdit.Columns(intCol).Name.Equals("CodeS") = True Then
            'コードの検証
            blnRet = Me.IsInputValueInteger(intRow, intCol, strValue, 3, 0, False)
        End If

        ' A blank DataI is accepted. Any other value must parse to 1 or more, so "0" is rejected.
        If (Me.DgvEdit.Columns(intCol).Name.Equals("DataI") = True) _
        AndAlso (strValue <> System.String.Empty) Then

            '値の検証
            intVal = Format.ParseInteger(strValue)
            blnRet = (intVal >= 1)
            If (blnRet = False) Then
                Me.ShowInformationBox(Me, DgvEdit.Columns(intCol).HeaderText & "には1以上の数値を入力してください。")
            End If

        End If

        Return blnRet

    End Function


    ''' <summary>
    ''' 初期処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub InitializeSetting()

        MyBase.ADD_ROW_VOTED_ENABLED = True
        MyBase.DELETE_ROW_VOTED_ENABLED = True

    End Sub

    ''' <summary>
    ''' デフォルト表示データを設定する
    ''' </summary>
    ''' <param name="datTable">対象テーブル</param>
    ''' <remarks></remarks>
    Protected Overrides Sub SetTableDefault(ByRef datTable As DataTable)

        Dim datRow As DataRow
        Dim intNo As Integer

        ' Creates 61 rows with CodeI from 0 to 60 and CodeS from "20" to "80", which already meet
        ' the sequence and ordering rules in CheckInputData.
        For intNo = 0 To 60

            datRow = datTable.NewRow
            Me.SetAddRowDefault(datRow)
            datRow("CodeI") = intNo
            datRow("CodeS") = (20 + intNo).ToString
            datTable.Rows.Add(datRow)

        Next

    End Sub

#Region "内部クラス"

    ''' <summary>
    ''' 整数配列の先頭要素(コード)の差で比較するクラス
    ''' </summary>
    ''' <remarks></remarks>
    Private Class CodeComparer
        Implements System.Collections.IComparer

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
                                                            Implements System.Collections.IComparer.Compare

            Dim objXCode As Integer()
            Dim objYCode As Integer()

            ' Two non-empty integer arrays compare by the difference of their first elements, so a
            ' negative result puts x first.
            If (TypeOf (x) Is Integer() And TypeOf (y) Is Integer()) Then

                objXCode = DirectCast(x, Integer())
                objYCode = DirectCast(y, Integer())

                If (objXCode.Length > 0 And objYCode.Length > 0) Then
                    Return objXCode(0) - objYCode(0)
                End If

            End If

            Dim objComparer As System.Collections.CaseInsensitiveComparer
            objComparer = New CaseInsensitiveComparer()

            ' Any other input falls back to a case-insensitive comparison with the arguments
            ' swapped, y against x.
            Return objComparer.Compare(y, x)

        End Function
    End Class

#End Region

End Class
