''' <summary>
''' 署名簿検索・登録(メニュー800)。名簿にない者は署名簿_補正登録で登録し、その者を表示します。
''' </summary>
Public Class 署名簿_検索登録
    Inherits 署名簿_Basis

    Public Sub New()
        MyBase.New()
        InitializeComponent()

        TextF02 = "住民外\n登録"
        TextF06 = "受付数"
    End Sub

    ''' <summary>
    ''' F2: 検索で見つからない者を、入力中のカナ氏名・生年月日で登録し、登録した者を表示します。
    ''' </summary>
    Protected Overrides Sub OnFunction02Click(ByVal sender As Object, ByVal e As EventArgs)
        FunctionButtons.IsCtrlDown = False
        ' While a voter is shown, F2 does nothing but return focus to the search fields.
        If State = FormAcceptStateKind.DATA Then
            SetDefaultSearchFocus()
            Return
        End If
        Dim strKanaName As String = TxtNameKana.Text
        Dim strBirthDay As String = TxtBirthday.Text
        Dim strPersonal As String
        ' The dialog is seeded with the kana name and birth date from the search fields. It is
        ' disposed once its result has been read.
        Using frmEntry As New 署名簿_補正登録(strKanaName, strBirthDay)
            frmEntry.ShowDialog(Me)
            strPersonal = frmEntry.ResultPersonal
        End Using
        ' ResultPersonal stays Nothing unless a person was registered.
        Dim lngPersonal As Long
        ' A missing or non-numeric result skips the search. The condition is built from the parsed
        ' number, so only digits reach the SQL text. When the search succeeds, focus is left as
        ' the search set it.
        If Long.TryParse(strPersonal, lngPersonal) AndAlso
           searchVoter("d.[個人番号]=" & lngPersonal.ToString, String.Empty, True, True, True, Integer.MinValue, False, False, False) Then
            Return
        End If
        SetDefaultSearchFocus()
    End Sub

    ''' <summary>F6: この受付場所の本日の受付数(照合状態別)</summary>
    Protected Overrides Sub OnFunction06Click(ByVal sender As Object, ByVal e As EventArgs)
        FunctionButtons.IsCtrlDown = False
        ' Shows the counts, then returns focus to the search fields.
        ShowBallotDeliveryCount()
        SetDefaultSearchFocus()
    End Sub

End Class
