' Supplies the validation and setup steps for a grid-based master registration screen. The
' whole-form check runs the base check first, then rejects duplicate CodeI values, then duplicate
' DataI values, stopping at the first failure. The per-cell check validates only CodeS and DataI
' cells.
Option Compare Text

Public Class マスタ登録_多目的_G_CHR41異動事由土地

#Region "Variables"

#End Region

#Region "Methods"

    ''' <summary>
    ''' 入力チェック
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function CheckInputData() As Boolean

        Dim blnChkFlg As Boolean = MyBase.CheckInputData

        If blnChkFlg = True Then

            ' Runs only when the base check passed, so the first failure decides the result.
            blnChkFlg = Me.IsInputColumnsNoDuplicate("CodeI")
        End If
        If blnChkFlg = True Then

            blnChkFlg = Me.IsInputColumnsNoDuplicate("DataI")
        End If

        Return blnChkFlg
    End Function

    ''' <summary>
    ''' 入力チェック
    ''' </summary>
    ''' <param name="intRow"></param>
    ''' <param name="intCol"></param>
    ''' <param name="strValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function CheckInputData(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean

        ' Cells in any other column pass unchecked.
        Dim blnChkFlg As Boolean = True

        ' String.Equals compares ordinally, so the column name must match exactly in case despite
        ' Option Compare Text.
        If DgvEdit.Columns(intCol).Name.Equals("CodeS") = True Then

            '---------------------------------------------------------------------
            'コード用文字列（数値、半角英大文字の組合せ）チェック
            '---------------------------------------------------------------------
            blnChkFlg = IsInputValueXCode(intRow, intCol, strValue)
        End If

        If DgvEdit.Columns(intCol).Name.Equals("DataI") = True Then

            blnChkFlg = IsInputValueExist(intRow, intCol, strValue)
        End If

        Return blnChkFlg
    End Function
    ''' <summary>
    ''' 初期設定
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub InitializeSetting()

        LOCK_COLUMN = {"CodeI"}
        ITEMLOCK_USE = True

    End Sub

    ''' <summary>
    ''' 初期データ設定
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub SetTableDefault(ByRef datTable As DataTable)

    End Sub


#End Region

End Class
