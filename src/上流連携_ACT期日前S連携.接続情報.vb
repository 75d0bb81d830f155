Option Compare Text

Partial Public Class 上流連携_ACT期日前S連携
    Inherits 上流連携_Basis
#Region "フォーム変数"
    ''' <summary>
    ''' Reads and builds the linked database's connection settings, which are stored as several
    ''' 汎用マスタ rows sharing one ID and told apart by CodeI 1 to 6. 接続情報取得 maps each row onto a st接続情報
    ''' field by CodeI. 接続情報登録Sql turns the same six fields back into one INSERT per code. Failures
    ''' are reported through the returned stエラー情報 rather than thrown.
    ''' </summary>
    Public WithEvents cmb執行日 As ControlBasisCombobox
#End Region

#Region "DB接続処理(上流連携窓口)"
    ''' <summary>
    ''' 接続情報の取得
    ''' </summary>
    ''' <param name="obj接続情報">取得した接続情報(引数の値を初期化してセットアップ)</param>
    Private Function 接続情報取得(ByRef obj接続情報 As st接続情報) As stエラー情報
        接続情報取得 = New stエラー情報
        ' The structure is always replaced, so no caller values survive; Port starts at -1 and
        ' stays -1 when no CodeI 2 row exists.
        obj接続情報 = New st接続情報
        '共通部分の初期化
        obj接続情報.Port = -1

        Dim strSql As String = ""
        ' Fetches every row stored under the connection-info ID; their order doesn't matter
        ' because CodeI decides the target field.
        strSql = "SELECT * FROM 汎用マスタ WHERE [ID] = " & GetSqlStringValue(汎用マスタID_アクト社期日前Ｓ連携用接続情報)
        Dim dt As DataTable = Nothing

        Try
            dt = AppGlobal.DB.GetDataTable(strSql)
            If dt.Rows.Count > 0 Then
                For i As Integer = 0 To dt.Rows.Count - 1
                    Dim strDataS As String = Me.GetString(dt.Rows(i)("DataS"))
                    Dim intDataI As Integer = Me.GetInteger(dt.Rows(i)("DataI"))
                    Dim intCodeI As Integer = Me.GetInteger(dt.Rows(i)("CodeI"))
                    '取得した値を反映
                    Select Case intCodeI
                        ' CodeI picks the field, and codes outside 1 to 6 are ignored; with
                        ' duplicate codes, the last row read wins.
                        Case 1
                            obj接続情報.SqlServer = strDataS
                        Case 2
                            obj接続情報.Port = intDataI
                        Case 3
                            obj接続情報.SqlCatalog = strDataS
                        Case 4
                            ' Only a DataI of 0 means Windows login; any other value selects SQL
                            ' Server login.
                            obj接続情報.SqlLoginWindows = (intDataI = 0)
                        Case 5
                            obj接続情報.SqlUserID = strDataS
                        Case 6 : obj接続情報.SqlPassword = strDataS
                    End Select
                Next
            End If

        Catch ex As Exception
            接続情報取得.Isエラー = True
            接続情報取得.strメッセージ = "連携ＤＢの接続情報の取得中にエラーが発生しました。"
            接続情報取得.strエラーSql = strSql
            接続情報取得.objException = ex
        Finally
            ' Runs on both success and error, so the table is released even when the query fails.
            If Not dt Is Nothing Then
                dt.Dispose()
                dt = Nothing
            End If
        End Try

    End Function

    ''' <summary>
    ''' 接続情報を登録するSQLの取得
    ''' </summary>
    Private Function 接続情報登録Sql(ByVal obj接続情報 As st接続情報) As List(Of String)
        接続情報登録Sql = New List(Of String)

        ' Builds one row per code, filling either DataI or DataS and leaving the other column
        ' NULL.
        For i As Integer = 1 To 6
            Dim strDataI As String = "NULL"
            Dim strDataS As String = "NULL"
            '設定する値の取得
            Select Case i
                Case 1 : strDataS = Me.GetSqlStringValue(obj接続情報.SqlServer)
                ' Port is written unchanged, so a -1 default is stored as -1.
                Case 2 : strDataI = obj接続情報.Port.ToString
                Case 3 : strDataS = Me.GetSqlStringValue(obj接続情報.SqlCatalog)
                Case 4
                    If obj接続情報.SqlLoginWindows Then
                        ' ToString("d") writes the enum's numeric value, not its name.
                        strDataI = 設定値_ログイン方法.Windows認証.ToString("d")
                    Else
                        strDataI = 設定値_ログイン方法.SQLServer認証.ToString("d")
                    End If
                Case 5 : strDataS = Me.GetSqlStringValue(obj接続情報.SqlUserID)
                Case 6 : strDataS = Me.GetSqlStringValue(obj接続情報.SqlPassword)
            End Select

            Dim strSql As String = ""
            strSql = "INSERT INTO 汎用マスタ([ID],[CodeI],[DataI],[DataS],[UpdateTime],[UpdateUser])"
            strSql &= " VALUES("
            strSql &= GetSqlStringValue(汎用マスタID_アクト社期日前Ｓ連携用接続情報)
            strSql &= "," & i.ToString
            strSql &= "," & strDataI
            strSql &= "," & strDataS
            strSql &= "," & AppGlobal.DB.GetServerNowSql
            strSql &= "," & Me.GetSqlStringValue(AppGlobal.User.UserID)
            strSql &= ")"
            接続情報登録Sql.Add(strSql)
        Next

    End Function
#End Region

End Class
