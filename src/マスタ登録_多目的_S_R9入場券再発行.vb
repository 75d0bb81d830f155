' Seeds the base master-edit grid with six fixed rows keyed 0 to 5, each paired with a Japanese
' status text, and checks only the c_key column when a row is inserted.
Option Compare Text
Option Strict Off
Option Explicit On

Public Class マスタ登録_多目的_S_R9入場券再発行
    Inherits マスタ登録_多目的_BasisTormedex

    'Row挿入時のチェック
    Protected Overrides Function CheckInputData(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean
        Dim blnRtn As Boolean = True

        ' Any column other than c_key skips the check, so blnRtn stays True and the value is
        ' accepted.
        If DgvEdit.Columns(intCol).Name.Equals("c_key") Then
            blnRtn = IsInputValueInteger(intRow, intCol, strValue, 1)
        End If
        Return blnRtn
    End Function

    ''' <summary>
    ''' The empty override means this screen adds no setup of its own here.
    ''' </summary>
    Protected Overrides Sub InitializeSetting()

    End Sub

    ''' <summary>
    ''' 初期表示時の設定
    ''' </summary>
    ''' <param name="datTable">表示用データ列</param>
    ''' <remarks></remarks>
    Protected Overrides Sub SetTableDefault(ByRef datTable As DataTable)

        ' Keys run 0 to 5, so Case Else is never reached; for example, loop value 3 yields key "3"
        ' with text 本人棄権返送.
        For intLoop As Integer = 0 To 5
            Dim datRow As DataRow = datTable.NewRow()
            ' Row defaults are applied first; any default for c_key or c_data is then replaced by
            ' the values assigned below.
            Call SetAddRowDefault(datRow)

            Dim c_key As String
            Dim c_data As String
            c_key = intLoop.ToString
            Select Case intLoop
                Case 0
                    c_data = "未送付"
                Case 1
                    c_data = "宛先不明"
                Case 2
                    c_data = "未着"
                Case 3
                    c_data = "本人棄権返送"
                Case 4
                    c_data = "転出先住所不明"
                Case 5
                    c_data = "本人紛失"
                Case Else
                    c_data = String.Empty
            End Select

            datRow("c_key") = c_key
            datRow("c_data") = c_data

            ' Data Append
            datTable.Rows.Add(datRow)
        Next intLoop
    End Sub

End Class
