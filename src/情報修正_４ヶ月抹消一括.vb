' Constructor presets the reason code to process, a four-month threshold, and a visible, unchecked
' omit checkbox carrying code "32".
Option Compare Text

Public Class 情報修正_４ヶ月抹消一括

#Region "Constructor"
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        mstr処理対象異動事由コード = "33"
        mint抹消基準月数 = 4

        '抹消者のうち、非該当者はトラッキングしない
        OmitCheckBox.Tag = "32"
        OmitCheckBox.Checked = False
        OmitCheckBox.Visible = True
    End Sub
#End Region


End Class
