Option Compare Text

''' <summary>
''' Shows the rows read by a trial import (試食) of ホスト連携_データ取込Basis without registering them:
''' one column per import item, the cells that failed the checks coloured with their reasons as
''' tooltips, and the line as read from the file for the selected row.
''' </summary>
Public Class ホスト連携_試食

    Friend mobjテキスト As Cテキストベース
    Friend 項目名データ() As String
    Friend 項目属性データ() As String
    Friend 処理結果メッセージ As String = ""

    ' Same colours as the import screen: red for errors, yellow for rows that can be forced in.
    Private エラー背景色 As Color = Color.Red
    Private 警告背景色 As Color = Color.Yellow

    ' 行番号 and 状態 come before the item columns.
    Private Const 項目開始列 As Integer = 2

    Friend Sub New()
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Builds the columns from 項目名データ (項目属性データ as the header tooltip); call it before 行データ表示.
    ''' </summary>
    Friend Sub 初期設定()
        txtメッセージ.Text = 処理結果メッセージ
        With dgv試食
            .Rows.Clear()
            .Columns.Clear()
            .Columns.Add("col行番号", "行番号")
            .Columns.Add("col状態", "状態")
            For i As Integer = 0 To 項目名データ.Length - 1
                .Columns.Add("col項目" & i.ToString, 項目名データ(i))
                If 項目属性データ IsNot Nothing AndAlso i < 項目属性データ.Length Then
                    .Columns(項目開始列 + i).ToolTipText = 項目属性データ(i)
                End If
            Next
            ' Freezing 状態 also freezes 行番号, so both stay in view while scrolling sideways.
            .Columns(項目開始列 - 1).Frozen = True
        End With
    End Sub

    Friend Sub 行データ表示(ByVal bln強制登録可 As Boolean, ByVal int読み込み行番号 As Integer, ByVal str論理エラー内容 As String, _
                       ByVal str項目別データ() As String, ByVal str項目別エラー() As Cホスト項目設定管理.st取込エラー)
        Dim blnエラー As Boolean = False
        Dim strエラー As String

        With dgv試食.Rows(dgv試食.Rows.Add())
            .Cells(0).Value = int読み込み行番号
            For i As Integer = 0 To Math.Min(str項目別データ.Length, dgv試食.ColumnCount - 項目開始列) - 1
                .Cells(項目開始列 + i).Value = str項目別データ(i)
                strエラー = ""
                If str項目別エラー IsNot Nothing AndAlso i < str項目別エラー.Length Then
                    strエラー = ホスト連携_データ取込Basis.エラー指定エラーメッセージ(str項目別エラー(i))
                End If
                If strエラー <> "" Then
                    .Cells(項目開始列 + i).Style.BackColor = If(bln強制登録可, 警告背景色, エラー背景色)
                    .Cells(項目開始列 + i).ToolTipText = strエラー
                    blnエラー = True
                End If
            Next
            .Cells(1).Value = If(Not blnエラー, "正常", If(bln強制登録可, "論理エラー(強制登録可)", "論理エラー")) & _
                              If(String.IsNullOrEmpty(str論理エラー内容), "", " " & str論理エラー内容)
        End With
    End Sub

    Private Sub dgv試食_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgv試食.CurrentCellChanged
        txt行データ.Text = ""
        If dgv試食.CurrentRow Is Nothing OrElse mobjテキスト Is Nothing Then Exit Sub
        ' The reader keeps each line at index (line number - 1), skipped leading lines included.
        Dim intIndex As Integer = CInt(dgv試食.CurrentRow.Cells(0).Value) - 1
        If intIndex >= 0 AndAlso intIndex < mobjテキスト.行別データ.Length Then
            txt行データ.Text = mobjテキスト.行別データ(intIndex)
        End If
    End Sub

    Private Sub cmd戻る_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd戻る.Click
        Me.Close()
    End Sub

End Class
