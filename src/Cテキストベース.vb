' Reads and writes line-oriented text files in several encodings. The abstract base holds the
' encoding, field widths and an optional row cache, and splits a record into trimmed fields either
' by characters (Divide) or by bytes (DivideByte). Each reader opens a file, then returns one
' record per Read until blnEOF turns True, storing the row when Is行別データ保存 is set so that GetData
' can split it again by index; Close releases the file. 項目別文字数, 一行文字数, 読込開始行番号 and DoDivide must
' be set before Open. Cテキスト作成 appends CSV-quoted lines instead.
Imports System.Text

Public MustInherit Class Cテキストベース

    Protected mstrエラー内容 As String
    Protected mEx As Exception
    Protected mEncoding As Encoding
    ''' <summary>
    ''' One entry per field: characters for Divide, bytes for DivideByte, and for the CSV reader
    ''' only the number of entries matters, since it pads short rows to that many fields.
    ''' </summary>
    Friend 項目別文字数() As Integer        '項目別文字数をセットする

    ''' <summary>
    ''' Length of one record in characters for the newline-free text reader and in bytes for the
    ''' byte reader; it is also the seek unit when 読込開始行番号 is 2 or more.
    ''' </summary>
    Friend 一行文字数 As Integer

    ''' <summary>
    ''' When True, each Read appends the record text to 行別データ, so index n is the nth row read (from
    ''' zero), shifted by any slots pre-allocated for skipped rows.
    ''' </summary>
    Friend Is行別データ保存 As Boolean = False
    Friend 行別データ() As String = New String() {}
    Friend ファイルサイズ As Long

    ''' <summary>
    ''' One-based; only the two newline-free readers honour it, by seeking past earlier records on
    ''' the first Read.
    ''' </summary>
    Friend 読込開始行番号 As Long = 1       '読込開始行番号
    Friend Isランダム読込済 As Boolean = False
    ''' <summary>
    ''' When False, the line readers and the newline-free text reader return the whole record as one
    ''' element and do not store it; the byte reader always splits.
    ''' </summary>
    Friend DoDivide As Boolean = True       '1行データを項目別に変換するか否か

    Friend MustOverride Function Open(ByVal strFileName As String, Optional ByVal enmEncoding As EncodingEnum = EncodingEnum.ShiftJis) As Boolean

    Friend MustOverride Function Read(ByRef str項目別データ() As String, ByRef blnEOF As Boolean) As Boolean
    Friend MustOverride Sub Close()

    ''' <summary>
    ''' Bytes per record, 0 until set: the first line plus the newline size for the line readers,
    ''' the first record for the newline-free text reader, and 一行文字数 for the byte reader.
    ''' </summary>
    Protected mlng行サイズ As Long
    Protected mlng改行サイズ As Long

    ''' <summary>
    ''' Needs mEncoding, which the reader classes set in Open, so call it only after Open.
    ''' </summary>
    Friend Function バイト数取得(ByVal str文字列 As String) As Integer
        Return mEncoding.GetByteCount(str文字列)
    End Function

    Friend ReadOnly Property 行サイズ() As Long
        Get
            行サイズ = mlng行サイズ
        End Get
    End Property
    Friend ReadOnly Property エラー内容() As String
        Get
            エラー内容 = mstrエラー内容
        End Get
    End Property
    Friend ReadOnly Property ex() As Exception
        Get
            ex = mEx
        End Get
    End Property

    ''' <summary>
    ''' Re-splits a row stored by an earlier Read with the fixed-width character split; Is行別データ保存
    ''' must have been True while reading, and the byte and CSV readers replace this with their own
    ''' split.
    ''' </summary>
    Friend Overridable Sub GetData(ByVal int行Index As Integer, ByRef str項目別データ() As String)
        Call Divide(行別データ(int行Index), str項目別データ)
    End Sub

    ''' <summary>
    ''' Cuts fixed character widths in order and trims each piece. With widths {3,4}: ABCDEFG gives
    ''' ABC and DEFG; ABCDE gives ABC and DE, because the second field takes what is left; AB gives
    ''' AB and an empty string, because the second start (3) is past the end. The result always has
    ''' one element per width.
    ''' </summary>
    Protected Sub Divide(ByRef str行データ As String, ByRef str項目別データ() As String)
        Dim intFrom As Integer = 0         'データの切り出し開始位置
        Dim i項目数 As Integer             '項目数

        ReDim str項目別データ(項目別文字数.GetUpperBound(0))

        For i項目数 = 0 To 項目別文字数.GetUpperBound(0)
            If str行データ.Length >= intFrom + 項目別文字数(i項目数) Then
                str項目別データ(i項目数) = str行データ.Substring(intFrom, 項目別文字数(i項目数)).Trim
            ElseIf str行データ.Length >= intFrom Then
                str項目別データ(i項目数) = str行データ.Substring(intFrom).Trim
            Else
                str項目別データ(i項目数) = ""
            End If
            intFrom += 項目別文字数(i項目数)
        Next
    End Sub

    'アンマネージドバッファー版
    Protected Sub DivideByte(ByRef byt１行データ() As Byte, ByRef str項目別データ() As String)
        ' Same idea as Divide, but the widths are bytes and each slice is decoded with mEncoding.
        ' For widths {2,3} and a 4-byte record, the second slice shrinks from 3 to 2 bytes; a
        ' field starting at or past the end gets an intLen of zero or less and becomes empty.
        Dim i As Integer = 0
        Dim intLen As Integer = 0

        ReDim str項目別データ(項目別文字数.GetUpperBound(0))

        For i項目数 As Integer = 0 To 項目別文字数.GetUpperBound(0)
            intLen = 項目別文字数(i項目数)
            If byt１行データ.Length < i + intLen Then               '残りのバイト数が項目のバイト数未満の場合
                intLen = byt１行データ.Length - i
            End If

            If intLen > 0 Then
                str項目別データ(i項目数) = mEncoding.GetString(byt１行データ, i, intLen).Trim
            Else
                str項目別データ(i項目数) = ""
            End If

            ' Advances by the full width, not the shortened intLen, so every later field falls
            ' past the end and becomes empty.
            i += 項目別文字数(i項目数)
        Next
    End Sub

    Protected Sub 行別データ保存(ByRef str行データ As String)
        If Is行別データ保存 Then
            ' GetLength(0) is the current length, so using it as the new upper bound adds exactly
            ' one slot at the end, which the next line fills.
            ReDim Preserve 行別データ(行別データ.GetLength(0))
            行別データ(行別データ.GetLength(0) - 1) = str行データ
        End If
    End Sub
    Protected Sub 空読み行データ確保(ByVal lng行数 As Long)
        If Is行別データ保存 Then
            ' Replaces the array with lng行数 empty slots so that, after a skip to row k, the first
            ' stored row sits at index k-1; for example, start row 3 gives slots 0 and 1, and the
            ' first record read goes to index 2.
            ReDim 行別データ(lng行数 - 1)   '空読み行の要素を事前に確保
        End If
    End Sub

    ''' <summary>
    ''' Also sets mlng改行サイズ to the bytes of a CR LF pair in the chosen encoding: 2 for Shift-JIS and
    ''' UTF-8, 4 for the UTF-16 variants. The WithoutBOM variants differ only in emitting no byte
    ''' order mark when writing. An unknown value returns Nothing and leaves the size as it was.
    ''' </summary>
    Friend Function GetEncoding(ByVal enmEncoding As EncodingEnum) As Encoding
        Select Case enmEncoding
            Case EncodingEnum.ShiftJis                      'Shift-JIS
                mlng改行サイズ = 2
                Return System.Text.Encoding.GetEncoding("shift_jis")
            Case EncodingEnum.Unicode                       'Unicode
                mlng改行サイズ = 4
                Return System.Text.Encoding.Unicode
            Case EncodingEnum.UnicodeBigEndian              'Unicode BigEndian
                mlng改行サイズ = 4
                Return System.Text.Encoding.BigEndianUnicode
            Case EncodingEnum.UTF8                          'UTF-8
                mlng改行サイズ = 2
                Return System.Text.Encoding.UTF8
            Case EncodingEnum.Unicode_WithoutBOM            'Unicode_WithoutBOM
                mlng改行サイズ = 4
                Return New System.Text.UnicodeEncoding(False, False)
            Case EncodingEnum.UnicodeBigEndian_WithoutBOM   'Unicode BigEndian_WithoutBOM
                mlng改行サイズ = 4
                Return New System.Text.UnicodeEncoding(True, False)
            Case EncodingEnum.UTF8_WithoutBOM               'UTF-8_WithoutBOM
                mlng改行サイズ = 2
                Return New System.Text.UTF8Encoding(False)
            Case Else
                Return Nothing
        End Select
    End Function

    Friend Enum EncodingEnum
        ShiftJis
        Unicode
        UnicodeBigEndian
        UTF8
        Unicode_WithoutBOM
        UnicodeBigEndian_WithoutBOM
        UTF8_WithoutBOM
    End Enum


End Class

Public Class Cテキスト作成
    Inherits Cテキストベース

    Private mswテキストファイル As System.IO.StreamWriter

    Friend Overrides Function Open(ByVal strFileName As String, Optional ByVal enmEncoding As EncodingEnum = EncodingEnum.ShiftJis) As Boolean
        Dim blnWriteRet As Boolean = True
        Try
            ' The second argument True appends to an existing file instead of overwriting it.
            mswテキストファイル = New IO.StreamWriter(strFileName, True, GetEncoding(enmEncoding))
        Catch ex As Exception
            blnWriteRet = False
            mstrエラー内容 = ex.Message
        End Try

        Return blnWriteRet
    End Function

    Friend Overrides Function Read(ByRef str項目別データ() As String, ByRef blnEOF As Boolean) As Boolean

    End Function

    Friend Overrides Sub Close()
        If Not mswテキストファイル Is Nothing Then
            mswテキストファイル.Close()
            mswテキストファイル = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Quotes each field, joins them with commas, then writes through テキスト１行出力, so a False result
    ''' and its message always come from the write.
    ''' </summary>
    Friend Function テキスト１行出力ＣＳＶ形式(ByRef str文字列配列() As String, Optional ByVal bln改行付加 As Boolean = True) As Boolean

        Dim bln書き込み結果 As Boolean = True
        Dim strCSV1行 As String = ""

        strCSV1行 = テキスト１行ＣＳＶ形式編集(str文字列配列)

        bln書き込み結果 = テキスト１行出力(strCSV1行, bln改行付加)

        Return bln書き込み結果
    End Function

    Friend Function テキスト１行ＣＳＶ形式編集(ByRef str文字列配列() As String) As String
        Dim blnWriteRet As Boolean = True
        Dim i As Integer
        Dim sb As New System.Text.StringBuilder()

        '文字列を作る
        For i = 0 To str文字列配列.GetUpperBound(0)
            ' Commas go only between fields, so fields a and b,c give a,"b,c", and an empty array
            ' (upper bound -1) gives an empty string.
            sb.Append(文字列置き換え(str文字列配列(i)))
            'カンマを追加
            '最後以外はカンマを付加する
            If i < str文字列配列.GetUpperBound(0) Then
                sb.Append(",")
            End If
        Next

        Return ((sb.ToString))
    End Function
    Private Function 文字列置き換え(ByVal str文字列 As String) As String

        ' Quotes are doubled first, then the field is wrapped if it holds a quote or a comma: a"b
        ' becomes "a""b", x,y becomes "x,y", and plain text stays bare. A Nothing field raises an
        ' exception that the CSV methods do not catch.
        Dim str編集文字列 As String = str文字列.Replace("""", """""")
        If str編集文字列.IndexOf("""") >= 0 OrElse str編集文字列.IndexOf(",") >= 0 Then
            str編集文字列 = """" + str編集文字列 + """"
        End If

        Return (str編集文字列)
    End Function
    Friend Function テキスト１行出力(ByVal str文字列 As String, Optional ByVal bln改行付加 As Boolean = True) As Boolean

        Dim blnWriteRet As Boolean = True

        Try
            If bln改行付加 Then
                ' CR LF is added whatever the encoding; write failures are caught and reported
                ' through the return value, mstrエラー内容 and mEx.
                str文字列 = str文字列 & vbCrLf
            End If

            ' StreamWriter buffers its output, so the text is only sure to be in the file after
            ' Close.
            mswテキストファイル.Write(str文字列)

        Catch ex As Exception
            blnWriteRet = False
            mstrエラー内容 = ex.Message
            mEx = ex
        End Try

        Return blnWriteRet
    End Function

End Class

Public Class Cテキスト固定長改行あり2
    Inherits Cテキストベース

    Private mobjReader As System.IO.StreamReader '読込ファイルのＳｔｒｅａｍ

    Friend Overrides Function Open(ByVal strFileName As String, Optional ByVal enmEncoding As EncodingEnum = EncodingEnum.ShiftJis) As Boolean
        Dim blnOpenRet As Boolean = True

        Try
            ' mEncoding keeps its own copy for byte counts, and the GetEncoding call also sets the
            ' newline size used for 行サイズ.
            mEncoding = GetEncoding(enmEncoding)
            ' This StreamReader constructor honours a byte order mark in the file, which then
            ' overrides the given encoding.
            mobjReader = New System.IO.StreamReader(strFileName, GetEncoding(enmEncoding))
            ファイルサイズ = mobjReader.BaseStream.Length
        Catch ex As Exception
            blnOpenRet = False
            mstrエラー内容 = ex.Message
            mEx = ex
        End Try

        Return blnOpenRet
    End Function

    Friend Overrides Function Read(ByRef str項目別データ() As String, ByRef blnEOF As Boolean) As Boolean
        Dim blnReadRet As Boolean = True    '読込結果
        Dim str読込データ As String = ""    '読込データ
        Dim ex As Exception
        Try
            With mobjReader                     '複数回参照する場合、WithでReaderを指定
                ' Peek returns -1 at the end of the stream, so EOF is reported before any read and
                ' the fields array is left untouched.
                If .Peek < 0 Then              'ストリームの最後の場合
                    blnEOF = True
                Else
                    Try
                        str読込データ = .ReadLine()
                        ' The Peek test limits this to the last line; a one-character control line
                        ' elsewhere is returned as a normal record.
                        If .Peek < 0 And str読込データ.Length = 1 AndAlso Microsoft.VisualBasic.AscW(str読込データ) < 32 Then
                            'ファイルの最終行が制御文字１個だけだった場合、EOFとする
                            blnEOF = True
                            Exit Try
                        End If
                        If mlng行サイズ = 0 Then
                            ' Taken once from the first record: a Shift-JIS line of 80 bytes plus
                            ' 2 for CR LF gives 82. Later lines of other lengths do not change it.
                            mlng行サイズ = mEncoding.GetByteCount(str読込データ) + mlng改行サイズ
                        End If
                        If Not DoDivide Then
                            ReDim str項目別データ(0)
                            str項目別データ(0) = str読込データ
                        Else
                            行別データ保存(str読込データ)
                            ' The row is stored before splitting, and Divide here is the base
                            ' fixed-width split by 項目別文字数.
                            Divide(str読込データ, str項目別データ)
                        End If
                    Catch ex
                        ' The inner handler catches read and split errors, and the outer one
                        ' anything thrown by Peek; both report through the result, mstrエラー内容 and
                        ' mEx.
                        blnReadRet = False
                        mstrエラー内容 = ex.Message
                        mEx = ex
                        Exit Try
                    End Try
                End If
            End With
        Catch ex
            blnReadRet = False
            mstrエラー内容 = ex.Message
            mEx = ex
        End Try

        Return blnReadRet
    End Function

    Friend Overrides Sub Close()
        ' Returns at once when nothing is open, so Close may be called twice or after a failed
        ' Open.
        If mobjReader Is Nothing Then Exit Sub
        With mobjReader
            .Close()
        End With
        mobjReader = Nothing
    End Sub
End Class

Public Class Cテキスト固定長改行なし
    Inherits Cテキストベース

    Dim mobjStream As System.IO.FileStream = Nothing
    Dim mobjReader As System.IO.BinaryReader
    Friend Overrides Function Open(ByVal strFileName As String, Optional ByVal enmEncoding As EncodingEnum = EncodingEnum.ShiftJis) As Boolean
        Dim blnReadRet As Boolean = True

        Try
            mEncoding = GetEncoding(enmEncoding)
            ' The file is opened for reading only and may stay open in other processes.
            mobjStream = New IO.FileStream(strFileName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
            ファイルサイズ = mobjStream.Length
            ' BinaryReader decodes with the chosen encoding, so ReadChars counts characters while
            ' Position counts bytes.
            mobjReader = New IO.BinaryReader(mobjStream, GetEncoding(enmEncoding))
        Catch ex As Exception
            blnReadRet = False
            mstrエラー内容 = ex.Message
            mEx = ex
        End Try

        Return blnReadRet
    End Function

    Friend Overrides Function Read(ByRef str項目別データ() As String, ByRef blnEOF As Boolean) As Boolean
        Dim blnReadRet As Boolean = True    '読込結果
        Dim str読込データ As String = ""    '読込データ
        Dim strDummy As String
        With mobjReader
            Try
                If .BaseStream.Position < .BaseStream.Length Then
                    If .BaseStream.Position = 0 Then
                        ' Checked only at position 0: a leading U+FEFF is read and dropped, so
                        ' records are read from just after its bytes.
                        If .PeekChar = &HFEFF Then
                            strDummy = .ReadChar            'BOMつきUnicode対策
                        End If
                        If 読込開始行番号 >= 2 Then
                            Select Case mEncoding.CodePage                  'ユニコード系エンコードの場合
                                ' Seeking happens only for the two UTF-16 code pages (the
                                ' WithoutBOM variants share them), where each character is 2
                                ' bytes: 一行文字数 50 and start row 3 move 50*2*2 = 200 bytes ahead.
                                ' For other encodings the start row is not applied and reading
                                ' begins at the first record.
                                Case System.Text.Encoding.Unicode.CodePage, System.Text.Encoding.BigEndianUnicode.CodePage
                                    '開始行Index*行文字数の位置へシーク
                                    .BaseStream.Position += 一行文字数 * 2 * (読込開始行番号 - 1)
                                    空読み行データ確保(読込開始行番号 - 1)
                                    Isランダム読込済 = True
                            End Select
                        End If
                    End If
                    If .BaseStream.Position >= .BaseStream.Length Then
                        blnEOF = True
                    Else
                        ' ReadChars returns fewer characters than asked near the end, so the last
                        ' record may be short; Divide then leaves the missing fields empty.
                        str読込データ = New String(.ReadChars(一行文字数)) '項目ごとのバイト長分の文字を取得しstring型項目に追加
                        '改行なしデータの最終行が制御文字のみの場合EOFとする
                        If .BaseStream.Position = .BaseStream.Length _
                        AndAlso str読込データ.Length = 1 _
                            AndAlso AscW(str読込データ) < 32 Then
                            blnEOF = True
                        Else
                            If mlng行サイズ = 0 Then
                                ' Byte count of the first record only, with no newline size
                                ' because records have no separator.
                                mlng行サイズ = mEncoding.GetByteCount(str読込データ)
                            End If
                            If Not DoDivide Then
                                ReDim str項目別データ(0)
                                str項目別データ(0) = str読込データ
                            Else
                                行別データ保存(str読込データ)
                                Divide(str読込データ, str項目別データ)
                            End If
                        End If
                    End If
                Else
                    blnEOF = True
                End If
            Catch ex As Exception
                blnReadRet = False
                mstrエラー内容 = ex.Message
                mEx = ex
            End Try

            Return blnReadRet
        End With
    End Function

    Friend Overrides Sub Close()
        ' Closes both the reader and the stream and clears them, so a second Close does nothing.
        If Not mobjReader Is Nothing Then
            mobjReader.Close()
        End If
        If Not mobjStream Is Nothing Then
            mobjStream.Close()
        End If
        mobjReader = Nothing
        mobjStream = Nothing
    End Sub
End Class

Public Class Cテキスト固定長改行なしByte
    Inherits Cテキストベース

    Dim mobjStream As System.IO.FileStream = Nothing
    Dim mobjReader As System.IO.BinaryReader    'reader

    Friend Overrides Function Open(ByVal strFileName As String, Optional ByVal enmEncoding As EncodingEnum = EncodingEnum.ShiftJis) As Boolean
        Dim blnReadRet As Boolean = True

        Try
            mEncoding = GetEncoding(enmEncoding)
            mobjStream = New System.IO.FileStream(strFileName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
            ファイルサイズ = mobjStream.Length
            mobjReader = New System.IO.BinaryReader(mobjStream, mEncoding)
            ' Open copies 一行文字数 here, so it must already hold the record length in bytes; a later
            ' change does not update 行サイズ.
            mlng行サイズ = 一行文字数
        Catch ex As Exception
            blnReadRet = False
            mstrエラー内容 = ex.Message
            mEx = ex
        End Try

        Return blnReadRet
    End Function

    Friend Overrides Function Read(ByRef str項目別データ() As String, ByRef blnEOF As Boolean) As Boolean
        Dim blnReadRet As Boolean = True       '読込結果
        Dim byt１行データ() As Byte
        Dim strDummy As String
        With mobjReader
            Try
                If .BaseStream.Position < .BaseStream.Length Then
                    If .BaseStream.Position = 0 Then
                        ' Decodes one character at position 0, and only a decoded U+FEFF is
                        ' consumed; the seek below then counts from after it.
                        If .PeekChar = &HFEFF Then
                            strDummy = .ReadChar            'BOMつきUnicode対策
                        End If
                        If 読込開始行番号 >= 2 Then
                            ' The seek is in bytes for every encoding: 一行文字数 100 and start row 4
                            ' skip 300 bytes.
                            .BaseStream.Position += 一行文字数 * (読込開始行番号 - 1) 'シーク
                            空読み行データ確保(読込開始行番号 - 1)
                            Isランダム読込済 = True
                        End If
                    End If
                    If .BaseStream.Position >= .BaseStream.Length Then
                        blnEOF = True
                    Else
                        ' ReadBytes returns fewer bytes than asked at the end of the file instead
                        ' of failing, so the last record may be short.
                        byt１行データ = .ReadBytes(一行文字数)             '項目ごとのバイト長分のデータを取得

                        '最終行が制御文字のみの場合EOFとする
                        If .BaseStream.Position = .BaseStream.Length Then
                            ' Runs only on the final read. A lone tab arrives as 09 00 in
                            ' little-endian UTF-16 and as 00 09 in big-endian, and a single
                            ' leftover byte below 32 counts as EOF in every encoding.
                            Select Case mEncoding.CodePage
                                Case System.Text.Encoding.Unicode.CodePage
                                    'Unicode系(２バイト固定)の場合
                                    'データ長とも半角１文字分だった場合
                                    If byt１行データ.Length = 2 _
                                        AndAlso byt１行データ(0) < 32 _
                                            AndAlso byt１行データ(1) = 0 Then
                                        blnEOF = True
                                        'データ長が１バイトだけで制御文字だった場合
                                    ElseIf byt１行データ.Length = 1 Then 'そもそも１バイトしかない場合はMBCSだろJIS X0201だろUTF-8だろと問答無用
                                        If byt１行データ(0) < 32 Then
                                            blnEOF = True
                                        End If
                                    End If
                                Case System.Text.Encoding.BigEndianUnicode.CodePage
                                    'Unicode系(２バイト固定)の場合
                                    'データ長とも半角１文字分だった場合
                                    If byt１行データ.Length = 2 _
                                        AndAlso byt１行データ(0) = 0 _
                                            AndAlso byt１行データ(1) < 32 Then
                                        blnEOF = True
                                        'データ長が１バイトだけで制御文字だった場合
                                    ElseIf byt１行データ.Length = 1 Then 'そもそも１バイトしかない場合はMBCSだろJIS X0201だろUTF-8だろと問答無用
                                        If byt１行データ(0) < 32 Then
                                            blnEOF = True
                                        End If
                                    End If
                                Case Else
                                    'その他の場合
                                    'データ長が１文字分だけで制御文字だった場合
                                    If byt１行データ.Length = 1 AndAlso byt１行データ(0) < 32 Then
                                        blnEOF = True
                                    End If
                            End Select
                        End If
                        ' The row kept here is the decoded record, which GetData encodes again
                        ' and cuts by bytes.
                        If Not blnEOF Then
                            行別データ保存(mEncoding.GetString(byt１行データ))
                            ' blnEOF is only ever set to True here, so a caller that passes True
                            ' gets no record stored or split; storing depends on Is行別データ保存 alone,
                            ' not on DoDivide.
                            DivideByte(byt１行データ, str項目別データ)
                        End If
                    End If
                Else            'ストリームの最後の場合
                    blnEOF = True
                End If
            Catch ex As ArgumentOutOfRangeException
                ' Reported with a fixed message saying the requested number of characters could
                ' not be read, and mEx keeps its earlier value; a negative 一行文字数 passed to
                ' ReadBytes raises this exception.
                blnReadRet = False
                mstrエラー内容 = "指定された文字数分のデータが読み込めませんでした。" & vbCrLf
            Catch ex As Exception
                blnReadRet = False
                mstrエラー内容 = ex.Message
                mEx = ex
            End Try
            Return blnReadRet
        End With
    End Function

    Friend Overrides Sub GetData(ByVal int行Index As Integer, ByRef str項目別データ() As String)
        ' int行Index must fall inside 行別データ; slots pre-allocated for skipped rows hold Nothing,
        ' which GetBytes rejects.
        Dim byt１行データ() As Byte = mEncoding.GetBytes(行別データ(int行Index))
        Call DivideByte(byt１行データ, str項目別データ)
    End Sub

    Friend Overrides Sub Close()
        If Not mobjReader Is Nothing Then
            mobjReader.Close()
        End If
        If Not mobjStream Is Nothing Then
            mobjStream.Close()
        End If
    End Sub
End Class


Public Class CテキストＣＳＶ2
    Inherits Cテキストベース

    Private mobjReader As System.IO.StreamReader '読込ファイルのStream

    Friend Overrides Function Open(ByVal strFileName As String, Optional ByVal enmEncoding As EncodingEnum = EncodingEnum.ShiftJis) As Boolean
        Dim blnOpenRet As Boolean = True
        Dim strDummy As String = ""
        Dim int空行数 As Integer = 0
        Try
            mEncoding = GetEncoding(enmEncoding)
            mobjReader = New System.IO.StreamReader(strFileName, GetEncoding(enmEncoding))
            ファイルサイズ = mobjReader.BaseStream.Length
        Catch ex As Exception
            blnOpenRet = False
            mstrエラー内容 = ex.Message
            mEx = ex
        End Try

        Return blnOpenRet
    End Function

    Friend Overrides Function Read(ByRef str項目別データ() As String, ByRef blnEOF As Boolean) As Boolean
        Dim blnReadRet As Boolean = True    '読込結果
        Dim str読込データ As String = ""    '読込データ
        Dim ex As Exception
        Try
            With mobjReader                     '複数回参照する場合、WithでReaderを指定
                ' As in the fixed-length line reader, EOF is reported from Peek before any read.
                If .Peek < 0 Then              'ストリームの最後の場合
                    blnEOF = True
                Else
                    Try
                        str読込データ = .ReadLine()
                        If .Peek < 0 And str読込データ.Length = 1 AndAlso Microsoft.VisualBasic.AscW(str読込データ) < 32 Then
                            'ファイルの最終行が制御文字１個だけだった場合、EOFとする
                            blnEOF = True
                            Exit Try
                        End If
                        If mlng行サイズ = 0 Then
                            ' As in the fixed-length line reader, 行サイズ is the byte count of the
                            ' first line plus the CR LF size.
                            mlng行サイズ = mEncoding.GetByteCount(str読込データ) + mlng改行サイズ
                        End If
                        If Not DoDivide Then
                            ReDim str項目別データ(0)
                            str項目別データ(0) = str読込データ
                        Else
                            ' Divide here is this class's comma split, which hides the base
                            ' fixed-width one; the row is stored after splitting.
                            Divide(str読込データ, str項目別データ)
                            行別データ保存(str読込データ)
                        End If
                    Catch ex
                        blnReadRet = False
                        mstrエラー内容 = ex.Message
                        mEx = ex
                        Exit Try
                    End Try
                End If
            End With
        Catch ex
            blnReadRet = False
            mstrエラー内容 = ex.Message
            mEx = ex
        End Try

        Return blnReadRet
    End Function

    Friend Overrides Sub GetData(ByVal int行Index As Integer, ByRef str項目別データ() As String)
        ' Overridden so that stored rows also go through the comma split; the base GetData is
        ' bound to the base fixed-width Divide.
        Call Divide(行別データ(int行Index), str項目別データ)
    End Sub

    Private Sub Divide(ByRef str行データ As String, ByRef str項目別データ() As String)
        Dim i項目数 As Integer    '項目数
        Dim int項目数 As Integer
        str項目別データ = str行データ.Split(",")
        int項目数 = str項目別データ.Length
        For i項目数 = 0 To int項目数 - 1
            str項目別データ(i項目数) = str項目別データ(i項目数).Trim
            Dim str As String = str項目別データ(i項目数)
            ' Length 2 is the smallest that can hold both quotes, so a lone quote character is
            ' left as it is.
            If str.Length >= 2 AndAlso str.StartsWith("""") AndAlso str.EndsWith("""") Then
                '先頭と最後が"の場合、それぞれ取り除く
                str項目別データ(i項目数) = str.Substring(1, str.Length - 2)
            End If
        Next
        If int項目数 < 項目別文字数.Length Then
            ReDim Preserve str項目別データ(項目別文字数.Length - 1)
            For i項目数 = int項目数 To 項目別文字数.Length - 1
                str項目別データ(i項目数) = ""
            Next
        End If
    End Sub
    Friend Overrides Sub Close()
        ' Returns at once when nothing is open, so a repeated Close does nothing.
        If mobjReader Is Nothing Then Exit Sub
        With mobjReader
            .Close()
        End With
        mobjReader = Nothing
    End Sub
End Class
