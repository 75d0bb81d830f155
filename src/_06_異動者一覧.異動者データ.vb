' Declares a private structure, usable only inside this partial report class, that groups one
' person's register, address, voting and change-history fields.
Partial Public Class _06_異動者一覧
    Inherits 帳票_Basis

    '異動者データ構造
    Private Structure 異動者
        Dim 名簿番号 As String
        Dim 個人番号 As String
        Dim 氏名カナ As String
        Dim 氏名漢字 As String
        ''' <summary>
        ''' Kept as Integer, unlike 修正日 and 投票日, which use Date.
        ''' </summary>
        Dim 生年月日 As Integer
        Dim 性別 As String
        Dim 現住所１ As String
        Dim 現住所２ As String
        Dim 選挙人属性名称 As String
        Dim 投票区分 As String
        Dim 最新異動日 As Integer
        Dim 修正日 As Date
        Dim 投票日 As Date
        Dim バーコード As String
        ''' <summary>
        ''' These arrays have no declared size, so they stay Nothing until allocated.
        ''' </summary>
        Dim 異動事由コード() As String
        Dim 異動日() As Integer
        Dim 異動情報() As 異動情報
        'なんか知らんけど追加された情報
        Dim 異動先住所１ As String
        Dim 異動先住所２ As String
        Dim 異動先郵便番号 As String
        Dim 投票区コード As String
        Dim 有効期限 As String
        Dim 署名番号 As String
        Dim 処理ID As String

    End Structure

End Class
