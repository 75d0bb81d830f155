' Customizes a base grid-editing form for a key and data master table. It requires c_key to hold
' an integer, locks c_key, and seeds a new table with five fixed rows.
Option Compare Text
Option Explicit On
Option Strict On

Imports System.Data.OleDb

Imports System.Windows.Forms

Public Class マスタ登録_多目的_S_14修正理由

    Protected Overrides Function CheckInputData(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean
        Dim blnResult As Boolean = True

        ' Only c_key is validated; every other column passes unchanged.
        If DgvEdit.Columns(intCol).Name.Equals("c_key") Then

            '整数
            blnResult = IsInputValueInteger(intRow, intCol, strValue, 1)
            If blnResult = False Then
                Return blnResult
            End If

        End If

        Return blnResult

    End Function

    '初期設定
    Protected Overrides Sub InitializeSetting()

        'テーブル
        LOCK_COLUMN = New String() {"c_key"}
        ITEMLOCK_USE = True

    End Sub


    Protected Overrides Sub SetTableDefault(ByRef datTable As DataTable)
        Dim row As DataRow

        Dim intCnt As Integer = 1

        ' The body runs before the test, so intCnt goes 1 to 5 and adds exactly five rows. For
        ' example, intCnt 3 stores key "3" with data 異動更新.
        Do
            row = datTable.NewRow()
            ' The defaults are applied first, so the c_key and c_data assignments below replace
            ' any values it set.
            SetAddRowDefault(row)
            Dim setStr As String = intCnt.ToString
            ' The empty string is kept only for a count outside 1 to 5, which these loop bounds
            ' never reach.
            Dim dataStr As String = String.Empty
            Select Case intCnt
                Case 1
                    dataStr = "誤記訂正"
                Case 2
                    dataStr = "補正登録"
                Case 3
                    dataStr = "異動更新"
                Case 4
                    dataStr = "属性変更"
                Case 5
                    dataStr = "修正日なし"
            End Select
            row("c_key") = setStr
            row("c_data") = dataStr
            datTable.Rows.Add(row)

            intCnt += 1
        Loop While intCnt <= 5


    End Sub

 
End Class
