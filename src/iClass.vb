''' <summary>
''' 画面共通の補助処理
''' </summary>
Public Module iClass

    ''' <summary>
    ''' 文字列がすべて半角文字(ASCII・半角カナ)か
    ''' </summary>
    ''' <param name="strValue">対象文字列</param>
    ''' <returns>すべて半角ならTrue(空文字もTrue)</returns>
    Public Function Check半角(ByVal strValue As String) As Boolean
        ' Nothing is treated like an empty string: both return True, the empty one because the
        ' loop never runs.
        If strValue Is Nothing Then Return True
        ' The one-byte characters of Shift_JIS: ASCII and the half-width katakana block.
        For Each chrValue As Char In strValue
            ' One character outside both ranges ends the check with False, e.g. a full-width Ａ
            ' (&HFF21) is below &HFF61.
            If Not (AscW(chrValue) <= &H7F OrElse (AscW(chrValue) >= &HFF61 AndAlso AscW(chrValue) <= &HFF9F)) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' 列番号(1=A)からExcelの列名を返す (例: 4→D, 27→AA)
    ''' </summary>
    Public Function Xls_Yoko(ByVal intCol As Integer) As String
        Dim strName As String = ""
        ' Zero or a negative column gives an empty string.
        Do While intCol > 0
            ' Subtracting 1 makes the letters 0-based with no zero digit. Example: 27 gives (26
            ' Mod 26)=0 → "A", then intCol becomes 26\26=1, adding another "A" in front: "AA".
            strName = ChrW(AscW("A"c) + (intCol - 1) Mod 26) & strName
            intCol = (intCol - 1) \ 26
        Loop
        Return strName
    End Function

    ''' <summary>
    ''' 文字列中の改行記号「↓」を改行(CR+LF)に置き換える
    ''' </summary>
    Public Function SET13_10_add(ByVal strValue As String) As String
        If strValue Is Nothing Then Return ""
        ' Every "↓" is replaced, not only the first.
        Return strValue.Replace("↓", vbCrLf)
    End Function

    ''' <summary>
    ''' 名簿番号(投票区-簿冊-頁-行)を編集する。空の部分は飛ばす
    ''' </summary>
    Public Function Conv名簿番号(ByVal str投票区 As String, ByVal str簿冊 As String, ByVal str頁 As String, ByVal str行 As String) As String
        ' Parts equal to "" are dropped before joining, so ("01","","5","3") gives "01-5-3" with
        ' no doubled hyphen.
        Return String.Join("-", (From strPart As String In {str投票区, str簿冊, str頁, str行} Where strPart <> "").ToArray())
    End Function

    ''' <summary>
    ''' 端末名から、その端末の設定の受付場所(窓口)コードを返す
    ''' </summary>
    Public Function ConvPC_Mado(ByVal strComputerName As String) As String
        ' The current terminal's code comes from its loaded settings; any other terminal name is
        ' read from the database.
        If strComputerName = AppGlobal.Terminal.ComputerName Then Return AppGlobal.Terminal.AcceptPlaceCode
        Dim setting As New TerminalSetting()
        setting.GetSetting(AppGlobal.DB, strComputerName)
        Return setting.AcceptPlaceCode
    End Function

    ''' <summary>
    ''' 受付場所(窓口)が受け付ける開票区(開票区コード, 開票区名)を返す
    ''' </summary>
    Public Function ConvMado_Kai(ByVal str受付場所コード As String) As DataTable
        Using cmd As System.Data.Common.DbCommand = AppGlobal.DB.GetConnection().CreateCommand()
            ' The place code is bound through Database.AddParameter, and its returned text goes
            ' into the SQL instead of the raw value.
            cmd.CommandText = "SELECT k.開票区コード, k.開票区名 FROM 受付可能開票区情報 AS u INNER JOIN 開票区情報 AS k ON u.開票区コード = k.開票区コード" &
                              " WHERE u.受付場所コード = " & Database.AddParameter(cmd, str受付場所コード) & " ORDER BY k.開票区コード;"
            Return AppGlobal.DB.GetDataTable(cmd)
        End Using
    End Function

    ''' <summary>
    ''' 開票区コードから、その開票区の投票区コードの一覧(SQLのIN句用 "'01','02'")を返す。"00"(全て)と未選択は空文字
    ''' </summary>
    Public Function ConvKai_Tok(ByVal str開票区コード As String) As String
        ' "00" and missing input give an empty string, unlike the "''" returned when the district
        ' has no polling districts.
        If String.IsNullOrEmpty(str開票区コード) OrElse str開票区コード = "00" Then Return ""
        Using cmd As System.Data.Common.DbCommand = AppGlobal.DB.GetConnection().CreateCommand()
            cmd.CommandText = "SELECT 投票区コード FROM 投票区情報 WHERE 開票区コード = " & Database.AddParameter(cmd, str開票区コード) & " ORDER BY 投票区コード;"
            ' Each code is quoted with inner quotes doubled, so codes 01 and 02 give "'01','02'".
            Dim codes As String() = (From row As DataRow In AppGlobal.DB.GetDataTable(cmd).Rows Select "'" & Convert.ToString(row("投票区コード")).Replace("'", "''") & "'").ToArray()
            ' A district without polling districts matches nothing rather than everything.
            Return If(codes.Length > 0, String.Join(",", codes), "''")
        End Using
    End Function

End Module
