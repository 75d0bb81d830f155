''' <summary>
''' Holds only Friend fields: a person's names, number and birth date for display, and the person
''' number, list kind code and date used as keys.
''' </summary>
Public Class 投票履歴一覧
    Friend _漢字氏名 As String '左上の本人の漢字氏名
    Friend _カナ氏名 As String '一番左の本人のカナ氏名
    Friend _個人番号 As Long '一番左の本人の個人番号
    Friend _生年月日 As String '一番左の本人の生年月日
    Friend _カナ氏名項目名 As String '一番左の氏名の項目名（カナ等）

    Friend KeyPersonNumber As Long        '選挙人台帳画面においてキー変更された時点での個人
    Friend KeyListKindCode As String      '                       の一覧種別コードと執行日付
    Friend KeyExecuteDay As Date


End Class
