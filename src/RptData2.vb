''' <summary>
''' 自治体宛名ラベル1件分の印刷データ(Print自治体宛名)
''' </summary>
Public Structure RptData2
    Dim wZip As String      '郵便番号
    Dim wAdd1_1 As String   '住所1
    Dim wAdd1_2 As String   '住所2
    Dim wName As String     '宛名
    Dim wHono As String     '敬称
End Structure
