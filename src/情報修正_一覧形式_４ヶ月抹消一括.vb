' Sets up the inherited list form with code "33", a 4-month threshold, and a visible, unchecked
' omit checkbox tagged "32".
Option Compare Text

Partial Public Class 情報修正_一覧形式_４ヶ月抹消一括
    Inherits Mirenia.情報修正_一覧形式_一括登録Basis

    Public Sub New()

        ' この呼び出しは、Win フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

        mstr処理対象異動事由コード = "33"
        mint抹消基準月数 = 4

        '抹消除外者チェックボックスの発動
        OmitCheckBox.Tag = "32"
        OmitCheckBox.Checked = False
        OmitCheckBox.Visible = True
    End Sub
End Class
