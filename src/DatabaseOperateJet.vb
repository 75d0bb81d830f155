Option Compare Text

''' <summary>Jet(MDB)ファイルの保存に関する共通処理</summary>
Public Class DatabaseOperateJet

    ''' <summary>
    ''' 保存時のデータベースファイルの拡張子を取得します。
    ''' </summary>
    ''' <param name="withDot">先頭に"."を付ける場合True</param>
    ''' <returns>
    ''' The extension follows the system setting UsePasswordZip: "zip" for a password zip, "tlc"
    ''' (Encryption.FILE_EXT) for an encrypted file and "mdb" when the file is kept as it is.
    ''' </returns>
    Public Shared Function SavingExt(ByVal withDot As Boolean) As String
        Dim strExt As String = "mdb"
        If AppGlobal.System IsNot Nothing Then
            Select Case AppGlobal.System.UsePasswordZip
                Case UsePasswordZipKind.PasswordZip
                    strExt = "zip"
                Case UsePasswordZipKind.Encryption
                    strExt = Encryption.FILE_EXT
            End Select
        End If

        If withDot Then Return "." & strExt
        Return strExt
    End Function

End Class
