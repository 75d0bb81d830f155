Option Compare Text

''' <summary>
''' Official seal (公印) images stamped on the printed voter lists: one image file per ward (行政区)
''' for each of the System.OfficialSealTypeCount seals. They are kept in 汎用マスタ under ID USR10,
''' beside the municipality rows (USR00): CodeS the ward code, CodeI the seal number from 1, DataS
''' the image path. Unlike the other district dialogs it saves to the database itself, because the
''' seals are not part of the district data that マスタ登録_管轄区 saves.
''' </summary>
Public Class マスタ登録_公印設定

    Private Const SEAL_ID As String = "USR10"

    ''' <summary>行政区コード; empty shows every ward.</summary>
    Public 行政区Filter As String = String.Empty

    Private mSealCount As Integer = 1

    Protected Overrides Sub OnLoad(e As System.EventArgs)
        ' The callers set the button colours after New, when the buttons have already been
        ' coloured, so they are applied again here.
        For Each btn As ControlBasisButton In Me.Controls.OfType(Of ControlBasisButton)()
            btn.BackColor = BUTTON_BACK_COLOR
            btn.ForeColor = BUTTON_FORE_COLOR
            btn.BackFocus = BUTTON_FORCUS_BACK_COLOR
            btn.ForeFocusColor = If(btn.FocusFont IsNot Nothing AndAlso btn.FocusFont.Bold, BUTTON_FORCUS_FORE_COLOR_BOLD, BUTTON_FORCUS_FORE_COLOR)
        Next
        MyBase.OnLoad(e)
    End Sub

    Protected Overrides Sub OnShown(e As System.EventArgs)
        MyBase.OnShown(e)
        ' The base fills its grid only for マスタ登録_管轄区 as owner, so the seals are read here.
        If Me.showSeal() Then
            Me.DgvSeal.Enabled = True
            Me.DgvSeal.ScrollBars = ScrollBars.Both
            Me.DgvSeal.IsEdit = False
            Me.BtnDecision.Enabled = (Not AppGlobal.User.IsLevelReader(False))
            Me.State = FormState.Shown
        End If
    End Sub

    Protected Overrides Sub OnFormClosed(e As System.Windows.Forms.FormClosedEventArgs)
        Call Me.showImage(Nothing)
        MyBase.OnFormClosed(e)
    End Sub

    Private Sub DgvSeal_Editing(sender As Object, e As EventArgs) Handles DgvSeal.Editing
        If Me.State = FormState.Shown Then
            Me.State = FormState.Editing
        End If
    End Sub

    ''' <summary>行政区と登録済みの公印を表示する</summary>
    Private Function showSeal() As Boolean

        Dim sql As String = "SELECT [行政区コード],[行政区名] FROM [行政区情報] ORDER BY [行政区コード];"
        Dim datWard As DataTable = Nothing
        Dim datSeal As DataTable = Nothing
        Try
            datWard = AppGlobal.DB.GetDataTable(sql)
            sql = "SELECT [CodeS],[CodeI],[DataS] FROM [汎用マスタ] WHERE [ID]='" & SEAL_ID & "';"
            datSeal = AppGlobal.DB.GetDataTable(sql)
        Catch ex As Exception
            Call Me.ShowErrorBox(AppGlobal.User, "公印情報の取得中にエラーが発生しました。", ex, sql)
            Return False
        End Try

        ' One path column per seal; ColSeal0 from the designer is the pattern for the others.
        mSealCount = Math.Max(1, CInt(AppGlobal.System.OfficialSealTypeCount))
        For intSeal As Integer = 1 To mSealCount - 1
            Dim col As DataGridViewColumn = DirectCast(Me.ColSeal0.Clone(), DataGridViewColumn)
            col.Name = "ColSeal" & intSeal.ToString
            col.HeaderText = "公印" & (intSeal + 1).ToString
            Me.DgvSeal.Columns.Add(col)
        Next
        If mSealCount > 1 Then Me.ColSeal0.HeaderText = "公印1"

        For Each rowWard As DataRow In datWard.Rows
            Dim strCode As String = Me.GetString(rowWard("行政区コード"))
            If String.IsNullOrEmpty(行政区Filter) OrElse strCode = 行政区Filter Then
                With Me.DgvSeal.Rows(Me.DgvSeal.Rows.Add())
                    ' The code is kept in Tag too, since the grid's menu can clear any cell.
                    .Tag = strCode
                    .Cells("ColCode").Value = strCode
                    .Cells("ColName").Value = Me.GetString(rowWard("行政区名"))
                    For Each rowSeal As DataRow In datSeal.Rows
                        Dim intSeal As Integer = Me.GetInteger(rowSeal("CodeI"))
                        If Me.GetString(rowSeal("CodeS")) = strCode AndAlso intSeal >= 1 AndAlso intSeal <= mSealCount Then
                            .Cells("ColSeal" & (intSeal - 1).ToString).Value = Me.GetString(rowSeal("DataS"))
                        End If
                    Next
                End With
            End If
        Next
        datWard.Dispose()
        datSeal.Dispose()

        If Me.DgvSeal.RowCount < 1 Then
            Call Me.ShowInformationBox(Me, "公印を設定できる行政区がありません。↓行政区を登録してから設定してください。")
            Return False
        End If
        Return True

    End Function

    ''' <summary>表示中の行政区の公印を保存する</summary>
    Protected Overrides Function DecisionData() As Boolean

        Me.DgvSeal.EndEdit()
        For Each row As DataGridViewRow In Me.DgvSeal.Rows
            For intSeal As Integer = 0 To mSealCount - 1
                Dim cell As DataGridViewCell = row.Cells("ColSeal" & intSeal.ToString)
                ' DataS holds 255 characters; a pasted or chosen path may be longer.
                If Me.GetString(cell.Value).Trim.Length > 255 Then
                    Call Me.InputError(row.Index, cell.ColumnIndex, "#には255文字を超えるパスを設定できません。")
                    Return False
                End If
            Next
        Next

        Dim ret As Boolean = True
        Dim trans As System.Data.Common.DbTransaction() = Nothing
        Dim cmds As System.Data.Common.DbCommand() = Nothing
        Try
            AppGlobal.DB.OpenConnection(False)
            trans = AppGlobal.DB.GetDataTransaction(IsolationLevel.Serializable)
            cmds = AppGlobal.DB.GetDataCommand()
            For i As Integer = 0 To trans.Length - 1
                cmds(i).Transaction = trans(i)
                ret = Me.saveSeal(cmds(i))
                If Not ret Then Exit For
            Next
        Catch ex As Exception
            Call Me.ShowErrorBox(AppGlobal.User, "公印情報の登録中にエラーが発生しました。", ex)
            ret = False
        End Try

        Try
            If trans IsNot Nothing Then
                For i As Integer = 0 To trans.Length - 1
                    If ret Then
                        trans(i).Commit()
                    Else
                        trans(i).Rollback()
                    End If
                Next
            End If
        Catch ex As Exception
            Call Me.ShowErrorBox(AppGlobal.User, "更新処理中にエラーが発生しました。", ex)
            ret = False
        End Try

        If AppGlobal.DB.IsOpened Then
            AppGlobal.DB.CloseConnection(False)
        End If
        If cmds IsNot Nothing Then
            For Each cmd As System.Data.Common.DbCommand In cmds
                cmd.Dispose()
            Next
        End If
        If trans IsNot Nothing Then
            For Each tran As System.Data.Common.DbTransaction In trans
                tran.Dispose()
            Next
        End If

        If ret Then
            Call Me.ShowInformationBox(Me, "公印を登録しました。")
        End If
        Return ret

    End Function

    ''' <summary>1つのデータベースへ、行政区・公印ごとに削除してから登録する</summary>
    Private Function saveSeal(ByVal cmd As System.Data.Common.DbCommand) As Boolean

        Dim sql As String
        For Each row As DataGridViewRow In Me.DgvSeal.Rows
            For intSeal As Integer = 1 To mSealCount
                Dim strPath As String = Me.GetString(row.Cells("ColSeal" & (intSeal - 1).ToString).Value).Trim

                cmd.Parameters.Clear()
                sql = "DELETE FROM [汎用マスタ] WHERE [ID]='" & SEAL_ID & "'"
                sql &= " AND [CodeS]=" & addParameter(cmd, "CodeS", CStr(row.Tag))
                sql &= " AND [CodeI]=" & addParameter(cmd, "CodeI", CByte(intSeal)) & ";"
                AppGlobal.DB.ExecuteCommandSql(cmd, sql)

                If strPath.Length > 0 Then
                    cmd.Parameters.Clear()
                    sql = "INSERT INTO [汎用マスタ]([ID],[CodeI],[CodeS],[DataS],[UpdateTime],[UpdateUser])"
                    sql &= " VALUES('" & SEAL_ID & "'," & addParameter(cmd, "CodeI", CByte(intSeal))
                    sql &= "," & addParameter(cmd, "CodeS", CStr(row.Tag))
                    sql &= "," & addParameter(cmd, "DataS", strPath)
                    sql &= "," & AppGlobal.DB.GetServerNowSql()
                    sql &= "," & addParameter(cmd, "UpdateUser", AppGlobal.User.UserID) & ");"
                    If AppGlobal.DB.ExecuteCommandSql(cmd, sql) <> 1 Then
                        Call Me.ShowErrorBox(AppGlobal.User, "公印情報を登録できませんでした。", Nothing, cmd)
                        Return False
                    End If
                End If
            Next
        Next
        Return True

    End Function

    ''' <summary>
    ''' Adds a parameter in the order of the SQL text and returns its marker: Jet takes parameters
    ''' by position as "?", SQL Server by name.
    ''' </summary>
    Private Shared Function addParameter(ByVal cmd As System.Data.Common.DbCommand, ByVal strName As String, ByVal objValue As Object) As String
        Dim param As System.Data.Common.DbParameter = cmd.CreateParameter()
        param.ParameterName = "@" & strName
        param.Value = objValue
        cmd.Parameters.Add(param)
        Return If(TypeOf cmd Is SqlClient.SqlCommand, param.ParameterName, "?")
    End Function

    Private Sub DgvSeal_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DgvSeal.CellDoubleClick

        If e.RowIndex < 0 OrElse e.ColumnIndex < Me.ColSeal0.Index Then Return
        Dim cell As DataGridViewCell = Me.DgvSeal.Rows(e.RowIndex).Cells(e.ColumnIndex)
        Me.DgvSeal.EndEdit()
        Me.OfdSeal.FileName = Me.GetString(cell.Value)
        If Me.OfdSeal.ShowDialog(Me) <> DialogResult.OK Then Return
        cell.Value = Me.OfdSeal.FileName
        Me.DgvSeal.IsEdit = True

    End Sub

    Private Sub DgvSeal_CurrentCellChanged(sender As Object, e As EventArgs) Handles DgvSeal.CurrentCellChanged, DgvSeal.CellValueChanged
        Call Me.showImage(Me.DgvSeal.CurrentCell)
    End Sub

    ''' <summary>選択中の公印の画像を表示する</summary>
    Private Sub showImage(ByVal cell As DataGridViewCell)

        If Me.PicSeal.Image IsNot Nothing Then
            Me.PicSeal.Image.Dispose()
            Me.PicSeal.Image = Nothing
        End If
        If cell Is Nothing OrElse cell.ColumnIndex < Me.ColSeal0.Index Then Return
        Dim strPath As String = Me.GetString(cell.Value).Trim
        If Not IO.File.Exists(strPath) Then Return
        Try
            ' A copy is shown, so the file is not held open while the dialog is up.
            Using img As Image = Image.FromFile(strPath)
                Me.PicSeal.Image = New Bitmap(img)
            End Using
        Catch ex As Exception
            ' Not an image file: nothing is shown.
        End Try

    End Sub

End Class
