Partial Public Class ホスト連携_データ取込Basis

    ''' <summary>
    ''' Columns of dgv取込項目 (same order as its designer and the private enum col). The date
    ''' format combo cell (形式コード) replaces the cell of the type column (型詳細コード).
    ''' </summary>
    Friend Enum aryColumns
        コード = 0
        項目属性 = 1
        個別属性 = 2
        必須 = 3
        項目名 = 4
        型詳細コード = 5
        形式コード = 5
        開始位置 = 6
        項目長 = 7
        フラグ事項 = 8
        表示順 = 9
        Null不可 = 11
    End Enum

    ''' <summary>
    ''' First letters of 項目属性 that pick the type shown in the grid: numeric (zoned) and
    ''' full-width; anything else is shown as half-width.
    ''' </summary>
    Friend Class 属性文字
        Friend Const ゾーン As String = "n"
        Friend Const 全角 As String = "z"
    End Class

End Class
