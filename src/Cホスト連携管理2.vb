Option Compare Text

''' <summary>
''' Reads and writes the ホスト連携情報 rows of one c_id (set by the subclass) for the classes built on
''' C管理ベース2. Writes run on the caller's command, so they join its transaction on every database.
''' </summary>
Public Class Cホスト連携管理2
    Inherits C管理ベース2

    Protected ホスト連携情報データID As String = ""
    Protected ホスト連携情報c_key桁数 As Integer

    Protected Structure stホスト連携情報
        Dim c_key As String
        Dim c_skey As String
        Dim c_data As String
        Dim c_wk As String
        Dim c_swk As String
        Dim c_ad As String
        Dim c_seki As String
        Dim c_scd As String
        Dim c_ad1 As String
    End Structure

    Private Const 列一覧 As String = "c_key,c_skey,c_data,c_wk,c_swk,c_ad,c_seki,c_scd,c_ad1"

    ''' <summary>
    ''' strWhere is SQL text ANDed to the c_id condition. Rows come back by c_key descending, so the
    ''' rows of one key are adjacent and the newest key comes first.
    ''' </summary>
    Protected Function ホスト連携情報データ検索(ByVal c_id As String, ByRef objホスト連携情報() As stホスト連携情報, Optional ByVal strWhere As String = "") As Boolean
        Dim objTable As DataTable = Nothing

        objホスト連携情報 = New stホスト連携情報() {}
        Try
            Using objCommand As Common.DbCommand = AppGlobal.DB.GetConnection().CreateCommand()
                objCommand.CommandText = "SELECT " & 列一覧 & " FROM ホスト連携情報 WHERE c_id = @c_id" _
                    & If(strWhere = "", "", " AND (" & strWhere & ")") & " ORDER BY c_key DESC,c_skey"
                パラメータ追加(objCommand, "@c_id", c_id)
                実行SQL = objCommand.CommandText
                objTable = AppGlobal.DB.GetDataTable(objCommand)
            End Using
            実行SQL = ""
            ReDim objホスト連携情報(objTable.Rows.Count - 1)
            For i As Integer = 0 To objTable.Rows.Count - 1
                With objTable.Rows(i)
                    objホスト連携情報(i).c_key = NullToSpace(.Item("c_key")).ToString
                    objホスト連携情報(i).c_skey = NullToSpace(.Item("c_skey")).ToString
                    objホスト連携情報(i).c_data = NullToSpace(.Item("c_data")).ToString
                    objホスト連携情報(i).c_wk = NullToSpace(.Item("c_wk")).ToString
                    objホスト連携情報(i).c_swk = NullToSpace(.Item("c_swk")).ToString
                    objホスト連携情報(i).c_ad = NullToSpace(.Item("c_ad")).ToString
                    objホスト連携情報(i).c_seki = NullToSpace(.Item("c_seki")).ToString
                    objホスト連携情報(i).c_scd = NullToSpace(.Item("c_scd")).ToString
                    objホスト連携情報(i).c_ad1 = NullToSpace(.Item("c_ad1")).ToString
                End With
            Next
            Return True
        Catch ex As Exception
            発生例外 = ex
            mstrエラー内容 = "ホスト連携情報の取得でエラーが発生しました。"
            Return False
        Finally
            If objTable IsNot Nothing Then objTable.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Inserts every element under c_id; int処理件数 receives the number of rows inserted.
    ''' </summary>
    Protected Function ホスト連携情報データ登録(ByRef objCommand As Common.DbCommand, ByVal c_id As String, ByRef objホスト連携情報() As stホスト連携情報, ByRef int処理件数 As Integer) As Boolean
        int処理件数 = 0
        Try
            For Each objData As stホスト連携情報 In objホスト連携情報
                objCommand.Parameters.Clear()
                パラメータ追加(objCommand, "@c_id", c_id)
                For Each strValue As String In New String() {objData.c_key, objData.c_skey, objData.c_data, objData.c_wk, objData.c_swk, objData.c_ad, objData.c_seki, objData.c_scd, objData.c_ad1}
                    パラメータ追加(objCommand, "@p" & objCommand.Parameters.Count, strValue)
                Next
                int処理件数 += SQL実行EX(objCommand, "INSERT INTO ホスト連携情報 (c_id," & 列一覧 & ") VALUES (@c_id,@p1,@p2,@p3,@p4,@p5,@p6,@p7,@p8,@p9)", 30)
            Next
            Return True
        Catch ex As Exception
            発生例外 = ex
            mstrエラー内容 = "ホスト連携情報の登録でエラーが発生しました。"
            Return False
        Finally
            objCommand.Parameters.Clear()
        End Try
    End Function

    ''' <summary>
    ''' Deletes the rows of one c_key under c_id.
    ''' </summary>
    Protected Function ホスト連携情報データ削除(ByRef objCommand As Common.DbCommand, ByVal c_id As String, ByVal c_key As String) As Boolean
        Try
            パラメータ追加(objCommand, "@c_id", c_id)
            パラメータ追加(objCommand, "@c_key", c_key)
            SQL実行EX(objCommand, "DELETE FROM ホスト連携情報 WHERE c_id = @c_id AND c_key = @c_key", 30)
            Return True
        Catch ex As Exception
            発生例外 = ex
            mstrエラー内容 = "ホスト連携情報の削除でエラーが発生しました。"
            Return False
        Finally
            objCommand.Parameters.Clear()
        End Try
    End Function

    ''' <summary>
    ''' Gives the next c_key (highest + 1) zero-padded to int桁数; MAX compares the keys as text, so
    ''' all keys of a c_id must have that width. A c_id with no rows gives 1.
    ''' </summary>
    Protected Function ホスト連携情報c_key最大値取得(ByVal c_id As String, ByRef str最大c_key As String, ByVal int桁数 As Integer, ByRef objCommand As Common.DbCommand) As Boolean
        Dim objValue As Object = Nothing
        Try
            パラメータ追加(objCommand, "@c_id", c_id)
            データ抽出ScalarEX(objCommand, "SELECT MAX(c_key) FROM ホスト連携情報 WHERE c_id = @c_id", objValue)
            str最大c_key = (If(IsDBNull(objValue) OrElse objValue Is Nothing, 0L, CLng(objValue)) + 1).ToString.PadLeft(int桁数, "0"c)
            Return True
        Catch ex As Exception
            発生例外 = ex
            mstrエラー内容 = "ホスト連携情報の最大キーの取得でエラーが発生しました。"
            Return False
        Finally
            objCommand.Parameters.Clear()
        End Try
    End Function

    ''' <summary>
    ''' Parameters are bound by position on Jet and by name on SQL Server, so they are added in
    ''' the order they appear in the SQL. Nothing is stored as NULL.
    ''' </summary>
    Private Shared Sub パラメータ追加(ByVal objCommand As Common.DbCommand, ByVal strName As String, ByVal strValue As String)
        Dim objParameter As Common.DbParameter = objCommand.CreateParameter()
        objParameter.ParameterName = strName
        objParameter.DbType = DbType.String
        objParameter.Value = If(strValue Is Nothing, CObj(DBNull.Value), strValue)
        objCommand.Parameters.Add(objParameter)
    End Sub

End Class
