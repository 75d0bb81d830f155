' Customizes a grid-based master editor for rows of key, content and description.
' InitializeSetting locks the c_key column and turns on item locking. CheckInputData validates
' edited cells, and SetTableDefault seeds six default rows whose c_key values it checks as
' integers.
Option Compare Text
Option Explicit On
Option Strict On

Partial Public Class マスタ登録_多目的_S_04投票事由

    '============================================================================================================================================
    'メソッド
    '============================================================================================================================================
    ''' <summary>
    ''' データグリッドセル単位入力チェック（オーバーライド）
    ''' </summary>
    ''' <param name="intRow">行インデックス</param>
    ''' <param name="intCol">列インデックス</param>
    ''' <param name="strValue">値</param>
    ''' <returns>チェック結果</returns>
    Protected Overrides Function CheckInputData(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean

        Dim blnRet As Boolean = True

        ' String.Equals compares ordinally, so Option Compare Text does not make this column-name
        ' test case-insensitive.
        If (Me.DgvEdit.Columns(intCol).Name.Equals("c_key")) Then
            ' Only the key column is checked, and its result comes from IsInputValueInteger; every
            ' other column returns True unchanged.
            blnRet = Me.IsInputValueInteger(intRow, intCol, strValue, 1)
        End If
        Return blnRet

    End Function

    ''' <summary>
    ''' 初期化設定
    ''' </summary>
    Protected Overrides Sub InitializeSetting()
        ' c_key is the single locked column, the same key column that SetTableDefault fills and
        ' CheckInputData validates.
        Me.LOCK_COLUMN = New String() {"c_key"}

        '20170602 項目ロックを有効にする　事務局要望
        Me.ITEMLOCK_USE = True
    End Sub

    ''' <summary>
    ''' DataTableへのテーブルレイアウト設定（オーバーライド）
    ''' </summary>
    ''' <param name="datTable">DataTable</param>
    ''' <remarks>デフォルト設定</remarks>
    Protected Overrides Sub SetTableDefault(ByRef datTable As System.Data.DataTable)
        Dim datRow As DataRow
        Dim strcd As String
        Dim strkey As String
        Dim strdata As String

        ' Keys run 1 to 6; for example, i = 3 yields c_key "3", c_data "３号事由" and its description
        ' in c_ad.
        For i As Integer = 1 To 6
            datRow = datTable.NewRow()
            SetAddRowDefault(datRow)

            ' The key is stored as the text form of the loop counter.
            strcd = i.ToString
            strkey = String.Empty
            strdata = String.Empty


            Select Case i
                Case 1
                    strkey = "１号事由"
                    strdata = "仕事・冠婚葬祭"
                Case 2
                    strkey = "２号事由"
                    strdata = "旅行・滞在"
                Case 3
                    strkey = "３号事由"
                    strdata = "入院・歩行困難・監獄 等"
                Case 4
                    strkey = "４号事由"
                    strdata = "離島 等"
                Case 5
                    strkey = "５号事由"
                    strdata = "区域外住所に居住している"

                ' The sixth row has no description, so c_ad gets an empty string.
                Case 6
                    strkey = "在宅郵便"
                    strdata = ""

            End Select
            datRow("c_key") = strcd          'キー
            datRow("c_data") = strkey          '内容
            datRow("c_ad") = strdata          '説明
            ' Each row starts from SetAddRowDefault before the three columns are overwritten, so
            ' any other column keeps that default value.
            datTable.Rows.Add(datRow)
        Next i

    End Sub
End Class
