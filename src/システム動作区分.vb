' Form that shows which election kind the system runs as and lets the user switch it. On load the
' stored AppGlobal.System.SystemData value is turned into a label caption. On save, after
' confirmation, the combo box caption is mapped back to the enum, saved through AppGlobal.DB,
' election data is reloaded and the label is refreshed. Both Select blocks rely on the same five
' captions, and Option Compare Text makes those string matches ignore case.
Option Compare Text

Public Class システム動作区分

    Private Sub Form_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        InitializeErrorBox(Me, AppGlobal.System)
        ' A value matching none of the five kinds leaves the label's existing text.
        Select Case AppGlobal.System.SystemData
            Case SystemDataKind.一般
                Me.LblNow.Text = "一般選挙・国民投票"
            Case SystemDataKind.農業委員会
                Me.LblNow.Text = "農業委員会選挙"
            Case SystemDataKind.海区
                Me.LblNow.Text = "海区選挙"
            Case SystemDataKind.財産区
                Me.LblNow.Text = "財産区選挙"
            Case SystemDataKind.土地改良区
                Me.LblNow.Text = "土地改良区選挙"
        End Select

    End Sub

    Private Sub CmdSave_Click(sender As Object, e As EventArgs) Handles CmdSave.Click
        ' Nothing is changed or saved unless the user confirms.
        If Me.ShowQuestionBox(Me, "変更してよろしいですか", False) Then
            Try
                AppGlobal.DB.OpenConnection(False)

                ' Empty or unrecognized combo text leaves SystemData unchanged, but it is still
                ' saved below.
                Select Case CmbChange.Text
                    Case "一般選挙・国民投票"
                        AppGlobal.System.SystemData = SystemDataKind.一般
                    Case "農業委員会選挙"
                        AppGlobal.System.SystemData = SystemDataKind.農業委員会
                    Case "海区選挙"
                        AppGlobal.System.SystemData = SystemDataKind.海区
                    Case "財産区選挙"
                        AppGlobal.System.SystemData = SystemDataKind.財産区
                    Case "土地改良区選挙"
                        AppGlobal.System.SystemData = SystemDataKind.土地改良区
                End Select

                AppGlobal.System.SaveSystemData(AppGlobal.DB)
                ' With empty combo text, the current label caption is passed back, so the label
                ' keeps its text.
                loadElectionData(If(String.IsNullOrEmpty(CmbChange.Text), Me.LblNow.Text, CmbChange.Text))
                Me.ShowErrorBox(AppGlobal.User, "システム動作区分の変更完了しました。")
            Catch mex As MessageDialogErrorException
                Me.ShowErrorBox(AppGlobal.User, "システム動作区分の変更中にエラーが発生しました。")
            Catch ex As Exception
                Me.ShowErrorBox(AppGlobal.User, "変更中にエラーが発生しました。")
            End Try
        End If
    End Sub

    Private Sub CmdClose_Click(sender As Object, e As EventArgs) Handles CmdClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Reloads election data for the newly saved kind, then sets the label caption to nSys.
    ''' </summary>
    Private Sub loadElectionData(ByRef nSys As String)
        Dim isOK As Boolean = True
        If isOK Then
            Try
                AppGlobal.Election.GetData(AppGlobal.DB)
            Catch ex As Exception
                Me.ShowErrorBox(AppGlobal.User, "選挙情報の再取得中にエラーが発生しました。↓" & My.Resources.Title & "を一旦終了してください。")
                isOK = False
            End Try
        End If

        ' The label is updated even when the reload above failed.
        Me.LblNow.Text = nSys
    End Sub
End Class
