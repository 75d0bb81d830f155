''' <summary>取込ファイルの改行コード有無 (取込設定の値)。</summary>
''' <remarks>
''' ホスト連携_データ取込Basis saves the second combo item (改行なし) as "0" and the first (改行あり) as "1",
''' and shows a stored value equal to Exist as the second item, one equal to Non as a third item (which
''' the combo does not have) and anything else as the first. So Exist must be 0 and Non neither 0 nor 1
''' for a saved setting to come back as it was saved.
''' </remarks>
Public Enum EndLineExistKines
    Exist = 0
    Non = 2
End Enum
