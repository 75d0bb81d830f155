' Base Windows Forms class that derived screens inherit. It titles the window from the system
' kind, closes the form on F12 or Ctrl+W, and disposes the form after it closes. It also offers
' shared helpers for converting database values, building SQL literals and LIKE patterns,
' formatting dates and ages, showing message and error dialogs, writing operation logs, printing
' address labels and checking an external USB interface. The error helpers go through the shared
' MsgErr field, so InitializeErrorBox must create it before any ShowErrorBox or OnlyOutputError
' call. Log text that cannot be written is queued in mLogSave and retried when the form closes.
' Option Compare Text makes string comparisons written with = or <> ignore case.
Option Compare Text

Imports Mirenia.DatabaseAccess
Imports Mirenia.CommonClass
Imports Mirenia.TelegramOperate

Imports System.Drawing.Text



Partial Public Class FormBasis

    ''' <summary>
    ''' 画像ファイルの格納ディレクトリ
    ''' </summary>
    ''' <remarks></remarks>
    Private Const IMAGE_DIRECTORY As String = "Image"

    ''' <summary>
    ''' 画像ファイルパス
    ''' </summary>
    ''' <remarks></remarks>
    Private Const IMAGE_DIRECTORY_SUB As String = ""

    ''' <summary>
    ''' 画像ファイル名称
    ''' </summary>
    ''' <remarks></remarks>
    Private Const IMAGE_FILE_NAME As String = "Mirenia.ico"

    ''' <summary>
    ''' Window class style bit that disables the title bar close button; CreateParams adds it while
    ''' CloseBoxEnabled is False.
    ''' </summary>
    Private Const CS_NOCLOSE As Integer = &H200

    ''' <summary>
    ''' Title used in place of the resource title when the system kind is TRK, as chosen in
    ''' getSystemName.
    ''' </summary>
    Private Const systemName_投票履歴管理 As String = "投票履歴管理システム"

    ''' <summary>
    ''' エラーメッセージダイアログ
    ''' </summary>
    ''' <remarks></remarks>
    Protected MsgErr As MessageDialogError = Nothing


    ''' <summary>
    ''' Escape character that GetSqlOutWild puts before %, [, ] and _ for SQL Server and names in
    ''' the ESCAPE clause; as a Protected field a derived form can change it.
    ''' </summary>
    Protected CHAR_ESCAPE_SQL As Char = ControlChars.Tab

#Region "******  基本プロパティ  ******"

    ''' <summary>
    ''' Caption suffix set through the shadowed Text property; the real window title is the system
    ''' name followed by this text.
    ''' </summary>
    Private mText As String = String.Empty
    ''' <summary>
    ''' While False, CreateParams adds CS_NOCLOSE and OnKeyDown records the close keys but does not
    ''' close.
    ''' </summary>
    Private mCloseBoxEnabled As Boolean = True

    ''' <summary>
    ''' Key that started the current close (F12 or Ctrl+W), or Keys.None; reset on every key press
    ''' and when a close arrives already cancelled.
    ''' </summary>
    Private mCloseTriggerKey As Keys = Keys.None
    ''' <summary>
    ''' Field initializers run before the constructor body, so these capture the frame and title bar
    ''' size of the default form before InitializeComponent; SetWindowSize adds them to a wanted
    ''' client size.
    ''' </summary>
    Private mSizeDeffX As Integer = Me.Width - Me.ClientRectangle.Width
    Private mSizeDeffY As Integer = Me.Height - Me.ClientRectangle.Height

#End Region

#Region "******  中間ログ出力  ******"

    ''' <summary>
    ''' Queue of {file name, text} string pairs that logWriteText failed to write; logSaveText
    ''' creates it on demand and OnFormClosed flushes and drops it.
    ''' </summary>
    Private mLogSave As ArrayList
    ''' <summary>
    ''' Culture for the date in log file names, created in OnLoad and cleared on close; while it is
    ''' Nothing, DateTime.ToString falls back to the current culture.
    ''' </summary>
    Private mLogDateFormat As System.Globalization.CultureInfo

#End Region

#Region "******  システム定数  ******"

    '====================================================================
    '  共通定数
    '====================================================================

    '****************************************
    ' 投票事由コード定数
    '****************************************
    Public Const 投票事由_在宅郵便 As String = "9"
    ''' <summary>
    ''' Postal voting reason codes; GetCodeVoteReasonPost returns both, 9 first.
    ''' </summary>
    Public Const 投票事由_特例郵便 As String = "8"


#End Region

#Region "******  Windows.Formロジック  ******"

    '============================================================
    '  初期化ロジック
    '============================================================

    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        ' Sets the base caption directly, because the shadowed Text setter would also store a
        ' suffix.
        MyBase.Text = Me.getSystemName()
    End Sub

    ''' <summary>
    ''' Starts from the Title resource and replaces it only for SystemKindKind.TRK; any other kind
    ''' keeps the resource title.
    ''' </summary>
    Protected Friend Function getSystemName() As String

        Dim strTitle As String = My.Resources.Title

        Select Case AppGlobal.System.SystemKind

            Case SystemKindKind.TRK

                strTitle = Me.systemName_投票履歴管理

            Case Else

        End Select

        Return strTitle

    End Function


    ''' <summary>
    ''' Takes effect through CreateParams, which Windows Forms reads when the window handle is
    ''' created, so a change after the handle exists leaves the close button as it was until the
    ''' handle is recreated. The keyboard close in OnKeyDown reads the value at each key press.
    ''' </summary>
    Public Property CloseBoxEnabled() As Boolean
        Get
            Return Me.mCloseBoxEnabled
        End Get
        Set(ByVal value As Boolean)

            Me.mCloseBoxEnabled = value

        End Set
    End Property

    ''' <summary>
    ''' Shadows Form.Text, so code that holds the form as a plain Form still gets the full title.
    ''' The getter returns only the suffix, while the window shows the system name, a space and the
    ''' suffix. Example: suffix 一覧 gives "&lt;system name&gt; 一覧"; Nothing or an empty string leaves
    ''' just the system name.
    ''' </summary>
    Public Shadows Property Text() As String
        Get
            Return Me.mText
        End Get
        Set(ByVal value As String)

            Me.mText = value
            MyBase.Text = Me.getSystemName
            If value IsNot Nothing AndAlso value.Length > 0 Then
                MyBase.Text = MyBase.Text & " " & value
            End If

        End Set
    End Property

    ''' <summary>
    ''' Lets derived forms see, while closing, whether F12 or Ctrl+W started the close; Keys.None
    ''' means some other cause.
    ''' </summary>
    Protected ReadOnly Property CloseTriggerKey() As Keys
        Get
            Return Me.mCloseTriggerKey
        End Get
    End Property

    ''' <summary>
    ''' Keeps the base parameters and only ORs in CS_NOCLOSE when the form has a control box but
    ''' closing is disabled.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get

            Dim prmForm As CreateParams = MyBase.CreateParams

            If Me.ControlBox And Not Me.mCloseBoxEnabled Then
                prmForm.ClassStyle = prmForm.ClassStyle Or CS_NOCLOSE
            End If

            Return prmForm
        End Get
    End Property

    ''' <summary>
    ''' Arguments are client sizes, and the frame difference captured at construction is added to
    ''' them. Example with a difference of 16 and 39: 800 by 600 gives an 816 by 639 window, which
    ''' is then centred on its parent.
    ''' </summary>
    Public Sub SetWindowSize(ByRef intWidth As Integer, ByRef intHeight As Integer)
        Me.Width = intWidth + mSizeDeffX
        Me.Height = intHeight + mSizeDeffY
        Me.CenterToParent()
    End Sub



    Protected Overrides Sub OnFormClosing(ByVal e As System.Windows.Forms.FormClosingEventArgs)

        ' e.Cancel is checked before the base raises FormClosing, so only a close that arrives
        ' already cancelled clears the trigger key; a cancel set by FormClosing handlers leaves
        ' it.
        If e.Cancel Then
            Me.mCloseTriggerKey = Keys.None
        End If
        MyBase.OnFormClosing(e)

    End Sub

    Protected Overrides Sub OnFormClosed(ByVal e As System.Windows.Forms.FormClosedEventArgs)

        ' Flushes queued log entries with a second write attempt; entries that fail again are
        ' dropped along with the queue.
        If Me.mLogSave IsNot Nothing Then
            Dim idxLoop As Integer = 0
            Dim lastLoop As Integer = mLogSave.Count - 1
            Dim strLog() As String
            For idxLoop = 0 To lastLoop
                strLog = CType(mLogSave(idxLoop), String())
                logWriteText(strLog(0), strLog(1))
            Next
            mLogSave.Clear()
            Me.mLogSave = Nothing
        End If
        Me.mLogDateFormat = Nothing

        MyBase.OnFormClosed(e)

        ' After closing, the form disposes itself, so a closed instance cannot be shown again;
        ' mInShown marks the one case left to the caller.
        If Not Me.IsDisposed AndAlso Not (mInShown AndAlso Me.Modal) Then
            Me.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Mono raises Shown before its modal loop runs, and the loop then needs the handle: a dialog that
    ''' closes from its Shown handler is left for the caller of ShowDialog to dispose.
    ''' </summary>
    Private mInShown As Boolean = False

    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
        ' The flag covers only the Shown handlers run by the base call, and Finally clears it even
        ' when a handler throws.
        mInShown = True
        Try
            MyBase.OnShown(e)
        Finally
            mInShown = False
        End Try
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)

        MyBase.OnKeyDown(e)

        Me.mCloseTriggerKey = Keys.None
        ' Key value 123 is Keys.F12 and matches F12 with any modifiers; Ctrl+W must be pressed
        ' with no other modifier, because KeyData is compared as a whole.
        If e.KeyValue = 123 Then
            Me.mCloseTriggerKey = Keys.F12
        ElseIf e.KeyData = (Keys.Control Or Keys.W) Then
            Me.mCloseTriggerKey = Keys.Control Or Keys.W
        End If
        ' The trigger key is stored before Close so closing handlers can read it; without a
        ' control box or with closing disabled, the key stays recorded but nothing closes.
        If Me.mCloseTriggerKey <> Keys.None Then
            If Me.ControlBox And Me.mCloseBoxEnabled Then
                Me.Close()
                Return
            End If
        End If

    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)

        MyBase.OnLoad(e)

        Me.Icon = My.Resources.ExeIcon

        Me.mLogSave = Nothing
        ' en-US without user overrides keeps the date text in log file names independent of the
        ' user's regional settings.
        Me.mLogDateFormat = New System.Globalization.CultureInfo("en-US", False)

    End Sub

#Region "******  印刷用の関連関数  ******"

    ''' <summary>
    ''' 個人用書体用意関数(FontFamily像、Font像)
    ''' </summary>
    ''' <param name="familyPersonal">個人用書体</param>
    ''' <param name="targetFont">変換対象の書体</param>
    ''' <returns>個人用の書体</returns>
    ''' <remarks></remarks>
    Protected Function CreateFontForPersonal(ByRef familyPersonal As FontFamily, ByRef targetFont As Font) As Font

        ' Builds a new Font in the given family with the target's size, style and unit, or returns
        ' Nothing when either input is missing; as with any new Font, the caller owns and disposes
        ' it.
        If targetFont Is Nothing OrElse _
            familyPersonal Is Nothing Then

            Return Nothing
        End If

        Return New Font(familyPersonal, targetFont.Size, targetFont.Style, targetFont.Unit)

    End Function

    ''' <summary>
    ''' 個人用書体用意関数(Font像)
    ''' </summary>
    ''' <param name="targetFont">変換対象の書体</param>
    ''' <returns>個人用の書体</returns>
    ''' <remarks></remarks>
    Protected Function CreateFontForPersonal(ByRef targetFont As Font) As Font

        If targetFont Is Nothing Then
            Return Nothing
        End If

        ' The family is looked up from the configured font name; when none is set or installed,
        ' this overload returns Nothing as well.
        Dim familyPersonal As FontFamily = Me.GetFontFamilyForPersonal

        If familyPersonal Is Nothing Then
            Return Nothing
        End If

        Return Me.CreateFontForPersonal(familyPersonal, targetFont)

    End Function

#End Region

#End Region

#Region "******  基本関数  ******"

    ''' <summary>
    ''' Loads a comma separated file into the grid, one grid row per line, placing field i in column
    ''' i + DgvStartColumn. Fields are split on every comma with no quote handling and read in the
    ''' system default encoding. Returns False when the file is locked, a line has more fields than
    ''' DgvColumnCount, or reading fails; rows added before the failure stay in the grid.
    ''' </summary>
    Protected Overridable Function CSVRead(ByRef filePath As String, ByRef DGVName As System.Windows.Forms.DataGridView, ByRef DgvColumnCount As Integer, ByRef DgvStartColumn As Integer) As Boolean

        CSVRead = True

        Dim fs As System.IO.FileStream = Nothing
        Try
            ' Opening exclusively (read only) and closing at once checks that no other process holds the file.
            ' On failure a message is shown and the grid is left untouched.
            fs = IO.File.Open(filePath, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.None)
        Catch ex As Exception
            ShowInformationBox(Me, "ファイルを使用することができません")
            Return False
        End Try
        fs.Close()
        fs.Dispose()


        ' The grid is cleared only after the lock check has passed, so a locked file leaves the
        ' old rows in place.
        DGVName.Rows.Clear()

        ' テキストボックスファイルを開く
        Dim sr As New System.IO.StreamReader(filePath, _
                                            System.Text.Encoding.Default)

        Dim EndCnt As Integer = 0
        ' DGV初期化
        DGVName.Rows.Clear()
        '' データの件数を取得() ''
        Dim R_Count As Integer = 0
        Dim BufStr As String = String.Empty
        Dim Inf_String() As String
        Try
            Do
                ' 一行読み込む
                BufStr = sr.ReadLine()
                ' 読み込みデータがなくなったら抜ける。
                If BufStr Is Nothing Then
                    Exit Do
                End If
                Inf_String = BufStr.Split(","c)
                ' 表示する列数を越えていればエラー
                If Inf_String.Length > DgvColumnCount = True Then
                    ' Example: DgvColumnCount 3 and the line a,b,c,d give 4 fields, so the message
                    ' is shown and the loop stops with False.
                    ShowInformationBox(Me, "表示できる列範囲を超えています。")
                    CSVRead = False
                    Exit Do
                End If

                DGVName.Rows.Add()
                For i = 0 To Inf_String.GetLength(0) - 1

                    ' Fields that are empty or hold only NUL characters leave their cell unset.
                    ' Example with DgvStartColumn 1: x,,y fills columns 1 and 3 and leaves column
                    ' 2 empty.
                    If Not Inf_String(i).Trim(ControlChars.NullChar).Equals("") Then
                        DGVName.Rows(R_Count).Cells(i + DgvStartColumn).Value = Inf_String(i)
                    End If
                Next

                R_Count = R_Count + 1
            Loop

            ' テキストボックスファイルを閉じる
            sr.Close()

        Catch ex As Exception
            ' Relies on MsgErr having been created by InitializeErrorBox.
            ShowErrorBox(AppGlobal.User, "CSVファイルの取込中にエラーが発生しました。", ex)
            CSVRead = False
            sr.Close()
        End Try

        Return CSVRead

    End Function

    ''' <summary>
    ''' Closes and disposes the shared error dialog and clears the field, so the next
    ''' InitializeErrorBox creates a fresh one.
    ''' </summary>
    Protected Sub DisposeErrorBox()

        If MsgErr IsNot Nothing Then
            MsgErr.Close()
            If Not MsgErr.IsDisposed Then
                MsgErr.Dispose()
            End If
            MsgErr = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Age in whole years from integers of the form yyyyMMdd. Month and day sit in the low four
    ''' digits, so the difference divided by 10000 counts completed years. Example: basis 20240315
    ''' and birthday 19900316 give 339999, so 33; a day later 340000 gives 34. Integer.MinValue
    ''' means an unknown birthday or a basis before the birthday.
    ''' </summary>
    Protected Function GetAge(ByRef intBirthday As Integer, ByRef datBasis As DateTime) As Integer

        If intBirthday = Integer.MinValue Then
            Return Integer.MinValue
        End If

        Dim doneAge As Integer = _
         (Format.ParseInteger(Format.ToGG(datBasis, "yyyyMMdd")) - intBirthday)

        If doneAge < 0 Then
            Return Integer.MinValue
        End If

        Return doneAge \ 10000

    End Function

    ''' <summary>
    ''' Same calculation as the integer overload, after formatting both dates as yyyyMMdd through
    ''' Format.ToGG.
    ''' </summary>
    Protected Function GetAge(ByRef datBirthday As DateTime, ByRef datBasis As DateTime) As Integer

        Dim intBirthday As Integer = Format.ParseInteger( _
          Format.ToGG(datBirthday, "yyyyMMdd"))

        Dim doneAge As Integer = _
         (Format.ParseInteger(Format.ToGG(datBasis, "yyyyMMdd")) - intBirthday)

        If doneAge < 0 Then
            Return Integer.MinValue
        End If

        Return doneAge \ 10000

    End Function

    Protected Function GetDateIntJP(ByRef objValue As Object) As String

        Return Me.GetDateIntJP(objValue, "gy年M月d日", EraNameTextKind.NORMAL)

    End Function


    ''' <summary>
    ''' Turns an integer yyyyMMdd date into text through Format.ToJP; DBNull, an unparsable value or
    ''' a negative value gives an empty string.
    ''' </summary>
    Protected Function GetDateIntJP(ByRef objValue As Object, ByRef strFormat As String, ByRef enmKind As EraNameTextKind) As String

        If IsDBNull(objValue) Then
            Return String.Empty
        End If

        Dim intSource As Integer = Me.GetInteger(objValue)

        If intSource = Integer.MinValue Then
            Return String.Empty

        ElseIf intSource < 0 Then
            Return String.Empty
        End If

        Dim strResult As String
        Dim strSource As String = Format.IntDateSprit(intSource)

        strResult = Format.ToJP(strSource, strFormat, enmKind)
        ' When Format.ToJP returns the source text unchanged, the date is built by hand. Each run
        ' of y or g, then of M, then of d in the format is replaced with the year, month and day,
        ' padded to the run's length. Example: gy年M月d日 with 20240305 gives 2024年3月5日. If the
        ' format has none of these letters, the result equals the format and becomes empty.
        If strResult.Equals(strSource) Then

            strResult = strFormat

            Dim intIndexE As Integer
            ' The year run starts at the first g, or at the first y when there is no g, and
            ' extends over any mix of the two letters.
            Dim intIndexS As Integer = strResult.IndexOf("g"c)
            If intIndexS < 0 Then
                intIndexS = strResult.IndexOf("y"c)
            End If

            If intIndexS >= 0 Then

                intIndexE = strResult.Length - 1

                For idxE As Integer = intIndexS + 1 To strResult.Length - 1
                    If Not (strResult.Chars(idxE) = "y"c OrElse strResult.Chars(idxE) = "g"c) Then
                        intIndexE = idxE - 1
                        Exit For
                    End If
                Next
                ' intSource \ 10000 is the year: 20240305 gives 2024.
                strResult = Me.replaceForGetDateIntJP(intSource \ 10000, strResult, intIndexS, intIndexE)
            End If

            intIndexS = strResult.IndexOf("M"c)

            If intIndexS >= 0 Then

                intIndexE = strResult.Length - 1

                For idxE As Integer = intIndexS + 1 To strResult.Length - 1
                    If Not (strResult.Chars(idxE) = "M"c) Then
                        intIndexE = idxE - 1
                        Exit For
                    End If
                Next
                ' In VB, \ binds tighter than Mod, so this is (intSource \ 100) Mod 100: 20240305
                ' gives 3.
                strResult = Me.replaceForGetDateIntJP(intSource \ 100 Mod 100, strResult, intIndexS, intIndexE)
            End If

            intIndexS = strResult.IndexOf("d"c)

            If intIndexS >= 0 Then

                intIndexE = strResult.Length - 1

                For idxE As Integer = intIndexS + 1 To strResult.Length - 1
                    If Not (strResult.Chars(idxE) = "d"c) Then
                        intIndexE = idxE - 1
                        Exit For
                    End If
                Next
                ' intSource Mod 100 is the day: 20240305 gives 5.
                strResult = Me.replaceForGetDateIntJP(intSource Mod 100, strResult, intIndexS, intIndexE)
            End If

            If strResult.Equals(strFormat) Then
                strResult = String.Empty
            End If

        End If

        Return strResult

    End Function

    ''' <summary>
    ''' Replaces format characters intIndexS through intIndexE, inclusive, with intValue left-padded
    ''' with zeros to that width; a wider value is kept whole, not cut. Example: value 3, format MM月
    ''' and indexes 0 and 1 give 03月.
    ''' </summary>
    Private Function replaceForGetDateIntJP(ByRef intValue As Integer, ByRef strFormat As String, ByRef intIndexS As Integer, ByRef intIndexE As Integer) As String

        If intIndexS < 0 Then
            Return strFormat
        End If

        Dim strTarget As String = intValue.ToString()
        Dim intLength As Integer = intIndexE - intIndexS + 1

        If intLength > 0 Then
            strTarget = strTarget.PadLeft(intLength, "0"c)
        End If
        If intIndexS > 0 Then
            strTarget = strFormat.Substring(0, intIndexS) & strTarget
        End If
        If intIndexE < strFormat.Length - 1 Then
            strTarget = strTarget & strFormat.Substring(intIndexE + 1, strFormat.Length - 1 - intIndexE)
        End If

        Return strTarget

    End Function

    ''' <summary>
    ''' Reads an integer yyyyMMdd birthday from a database value; DBNull, an unparsable value or a
    ''' negative value gives Integer.MinValue, and anything else goes to GetAge.
    ''' </summary>
    Protected Function GetDateIntAge(ByRef objBirthday As Object, ByRef datBasis As DateTime) As Integer

        If IsDBNull(objBirthday) Then
            Return Integer.MinValue
        End If

        Dim intBirthday As Integer = Me.GetInteger(objBirthday)

        If intBirthday = Integer.MinValue Then
            Return Integer.MinValue

        ElseIf intBirthday < 0 Then
            Return Integer.MinValue
        End If

        Return Me.GetAge(intBirthday, datBasis)

    End Function

    Protected Function GetDate(ByRef objValue As Object) As DateTime

        Return Me.GetDate(objValue, DateTime.MinValue)

    End Function

    ''' <summary>
    ''' Nothing, DBNull, or a value that CType cannot turn into a DateTime gives datErrorValue; the
    ''' one-argument overload uses DateTime.MinValue.
    ''' </summary>
    Protected Function GetDate(ByRef objValue As Object, ByRef datErrorValue As DateTime) As DateTime

        If objValue IsNot Nothing Then

            If IsDBNull(objValue) = True Then
                Return datErrorValue

            Else
                Try
                    Return CType(objValue, DateTime)

                Catch ex As Exception
                    Return datErrorValue
                End Try
            End If
        End If

        Return datErrorValue

    End Function

    ''' <summary>
    ''' Scans the installed font families for one whose GetName(0) equals the configured FontName.
    ''' String.Equals is used, so case matters despite Option Compare Text. Returns Nothing when
    ''' there are no system settings, no name, no match, or the scan throws.
    ''' </summary>
    Protected Function GetFontFamilyForPersonal() As FontFamily

        Dim familyPersonal As FontFamily = Nothing

        If AppGlobal.System IsNot Nothing Then
            If AppGlobal.System.FontName IsNot Nothing AndAlso AppGlobal.System.FontName.Length > 0 Then
                Try
                    For idxLoop As Integer = 0 To FontFamily.Families.Length - 1
                        If FontFamily.Families(idxLoop).GetName(0).Equals(AppGlobal.System.FontName) Then
                            familyPersonal = FontFamily.Families(idxLoop)
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                    familyPersonal = Nothing
                End Try
            End If
        End If

        Return familyPersonal

    End Function

    Protected Function GetIndex(ByRef rowData As System.Data.DataRow(), ByRef strField As String) As Integer

        Return Me.GetIndex(rowData, strField, True)

    End Function

    ''' <summary>
    ''' Returns the index of the first row whose field is neither DBNull nor, when bolEmptyIsNull is
    ''' set, blank after trimming. When every row is empty, the last row's index is returned rather
    ''' than -1; -1 comes only from Nothing or an empty array. Example: DBNull, "  ", "A" give 2;
    ''' DBNull, "" give 1.
    ''' </summary>
    Protected Function GetIndex(ByRef rowData As System.Data.DataRow(), ByRef strField As String, ByRef bolEmptyIsNull As Boolean) As Integer

        Dim intIndex As Integer = -1
        Dim bolIsNull As Boolean

        If rowData IsNot Nothing Then
            For idxLoop As Integer = 0 To rowData.Length - 1

                bolIsNull = IsDBNull(rowData(idxLoop).Item(strField))

                If Not bolIsNull And bolEmptyIsNull Then
                    If Me.GetString(rowData(idxLoop).Item(strField)).Trim.Length < 1 Then
                        bolIsNull = True
                    End If
                End If

                If Not bolIsNull Then
                    intIndex = idxLoop
                    Exit For
                End If
                intIndex = idxLoop
            Next
        End If

        Return intIndex

    End Function

    ''' <summary>
    ''' Parses the value's text with Format.TryParseInteger, or with Integer.TryParse when Format is
    ''' Nothing; Nothing, DBNull or a failed parse returns intErrorValue.
    ''' </summary>
    Protected Function GetInteger(ByRef objValue As Object, ByRef intErrorValue As Integer) As Integer

        If objValue IsNot Nothing Then

            If IsDBNull(objValue) = True Then
                Return intErrorValue
            Else
                Dim intTarget As Integer = intErrorValue

                If Format Is Nothing Then
                    If Not Integer.TryParse(objValue.ToString, intTarget) Then
                        intTarget = intErrorValue
                    End If
                Else
                    If Not Format.TryParseInteger(objValue.ToString, intTarget) Then
                        intTarget = intErrorValue
                    End If
                End If

                Return intTarget
            End If
        End If

        Return intErrorValue

    End Function

    ''' <summary>
    ''' A focused box first runs its ActionLostFocus, so its lost-focus processing happens before
    ''' the text is read; empty or unparsable text gives DateTime.MinValue.
    ''' </summary>
    Protected Function GetInputDate(ByRef ctlTxtDate As ControlBasisTextboxDate) As DateTime

        Dim valResult As DateTime = DateTime.MinValue

        If ctlTxtDate IsNot Nothing Then

            If ctlTxtDate.Focused Then
                ctlTxtDate.ActionLostFocus()
            End If

            Dim strTarget As String = ctlTxtDate.Text.Trim
            If strTarget.Length > 0 Then

                If Not Format.TryParseDate(strTarget, valResult) Then
                    valResult = DateTime.MinValue
                End If
            End If

        End If

        Return valResult

    End Function

    ''' <summary>
    ''' Integer.MinValue serves as the no-value marker that the date and age helpers in this class
    ''' test for.
    ''' </summary>
    Protected Function GetInteger(ByRef objValue As Object) As Integer

        Return Me.GetInteger(objValue, Integer.MinValue)

    End Function

    ''' <summary>
    ''' Same rules as GetInteger, using Format.TryParseLong or Long.TryParse.
    ''' </summary>
    Protected Function GetLong(ByRef objValue As Object, ByRef intErrorValue As Long) As Long

        If objValue IsNot Nothing Then

            If IsDBNull(objValue) = True Then
                Return intErrorValue
            Else
                Dim intTarget As Long = intErrorValue

                If Format Is Nothing Then
                    If Not Long.TryParse(objValue.ToString, intTarget) Then
                        intTarget = intErrorValue
                    End If
                Else
                    If Not Format.TryParseLong(objValue.ToString, intTarget) Then
                        intTarget = intErrorValue
                    End If
                End If

                Return intTarget
            End If
        End If

        Return intErrorValue

    End Function

    Protected Function GetLong(ByRef objValue As Object) As Long

        Return Me.GetLong(objValue, Long.MinValue)

    End Function

    ''' <summary>
    ''' DBNull gives ElectionListKind.NONE; any other value is converted with GetInteger and
    ''' assigned to the enum.
    ''' </summary>
    Protected Function GetListKind(ByRef objValue As Object) As ElectionListKind

        Dim enmValue As ElectionListKind = ElectionListKind.NONE

        If IsDBNull(objValue) Then
            Return enmValue
        End If

        Try
            enmValue = Me.GetInteger(objValue)
        Catch ex As Exception
            enmValue = ElectionListKind.NONE
        End Try

        Return enmValue

    End Function

    Protected Function GetSqlDateTimeValue(ByRef datDate As DateTime) As String

        Return AppGlobal.DB.GetSqlDateTimeValue(datDate)

    End Function

    Protected Function GetSqlTimeValue(ByRef datDate As DateTime) As String

        Return AppGlobal.DB.GetSqlTimeValue(datDate)

    End Function

    ''' <summary>
    ''' This overload passes True for bolMinValueNull to AppGlobal.DB.GetSqlDayValue.
    ''' </summary>
    Protected Function GetSqlDayValue(ByRef datDate As DateTime) As String

        Return Me.GetSqlDayValue(datDate, True)


    End Function
    Protected Function GetSqlDayValue(ByRef datDate As DateTime, ByRef bolMinValueNull As Boolean) As String

        Return AppGlobal.DB.GetSqlDayValue(datDate, bolMinValueNull)

    End Function

    ''' <summary>
    ''' Wraps text in single quotes and doubles any quote inside, so O'Hara becomes 'O''Hara';
    ''' Nothing gives the unquoted keyword NULL.
    ''' </summary>
    Protected Function GetSqlStringValue(ByVal strWord As String) As String


        If strWord Is Nothing Then
            Return "NULL"
        End If


        '******  文字列にシングルクォートがある場合は置き換え  ******

        If strWord.IndexOf("'"c) >= 0 Then
            strWord = strWord.Replace("'", "''")
        End If

        Return "'" & strWord & "'"

    End Function

    ''' <summary>
    ''' For SQL Server, a non-NULL literal gets the N prefix for Unicode text, as in N'abc'; other
    ''' databases and NULL get no prefix.
    ''' </summary>
    Protected Function GetSqlStringValueUnicode(ByVal strWord As String) As String

        Dim strNul As String = Me.GetSqlStringValue(strWord)
        Dim strPrefix As String = String.Empty

        If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
            If Not strNul.Equals("NULL", StringComparison.OrdinalIgnoreCase) Then
                strPrefix = "N"
            End If
        End If

        Return strPrefix & strNul

    End Function
    ''' <summary>
    ''' Builds a condition on an integer yyyyMMdd field, chosen by the last character of the typed
    ''' text: 年 matches the whole year, 月 the whole month, anything else the exact day. Example for
    ''' April 1980: 年 gives field&gt;19800000 AND field&lt;19810000, and 月 gives field&gt;19800400
    ''' AND field&lt;19800500. DateTime.MinValue returns an empty string.
    ''' </summary>
    Protected Function GetSqlBirthdayWild(ByRef strField As String, ByRef datInput As DateTime, ByRef strInput As String) As String

        If datInput = DateTime.MinValue Then
            Return String.Empty
        End If

        Select Case strInput.Chars(strInput.Length - 1)

            Case "年"c

                ' The substrings are yyyy and yyyyMM; the remaining digits are filled with zeros
                ' after formatting.
                Dim strPattern As String = "yyyyMMdd".Substring(0, 4)

                Return (strField & ">" & AppGlobal.Format.ToGG(datInput, strPattern) & "0000 AND " & _
                        strField & "<" & AppGlobal.Format.ToGG(datInput.AddYears(1), strPattern) & "0000")

            Case "月"c

                Dim strPattern As String = "yyyyMMdd".Substring(0, 6)

                Return (strField & ">" & AppGlobal.Format.ToGG(datInput, strPattern) & "00 AND " & _
                        strField & "<" & AppGlobal.Format.ToGG(datInput.AddMonths(1), strPattern) & "00")

            Case Else
                Return strField & "=" & AppGlobal.Format.ToGG(datInput, "yyyyMMdd")

        End Select

    End Function

    ''' <summary>
    ''' Builds a quoted LIKE pattern. intKind 0 matches values that start with the word, a positive
    ''' kind values that end with it, and a negative kind values that contain it. Quotes are doubled
    ''' first and Nothing counts as empty. Database kinds other than SQL Server and Jet get just the
    ''' quoted word with no wildcards.
    ''' </summary>
    Protected Function GetSqlOutWild(ByVal strWord As String, ByRef intKind As Integer) As String


        If strWord Is Nothing Then
            strWord = String.Empty

        ElseIf strWord.IndexOf("'"c) >= 0 Then
            strWord = strWord.Replace("'", "''")
        End If

        Dim bolEscaped As Boolean
        Dim strEscape As String
        Dim strEscaped As String

        Select Case AppGlobal.DB.Kind

            Case DatabaseKind.SqlServer

                bolEscaped = False

                ' Each of % [ ] _ gets CHAR_ESCAPE_SQL in front, and the ESCAPE clause is added
                ' only when something was escaped. Example with a tab: a_b and kind 0 give
                ' 'a<tab>_b%' ESCAPE '<tab>'.
                If strWord.IndexOf("%"c) >= 0 Then
                    strWord = strWord.Replace("%", CStr(CHAR_ESCAPE_SQL) & "%")
                    bolEscaped = True
                End If

                If strWord.IndexOf("["c) >= 0 Then
                    strWord = strWord.Replace("[", CStr(CHAR_ESCAPE_SQL) & "[")
                    bolEscaped = True
                End If

                If strWord.IndexOf("]"c) >= 0 Then
                    strWord = strWord.Replace("]", CStr(CHAR_ESCAPE_SQL) & "]")
                    bolEscaped = True
                End If

                If strWord.IndexOf("_"c) >= 0 Then
                    strWord = strWord.Replace("_", CStr(CHAR_ESCAPE_SQL) & "_")
                    bolEscaped = True
                End If

                If intKind = 0 Then
                    strWord = strWord & "%"

                ElseIf intKind > 0 Then
                    strWord = "%" & strWord

                Else
                    strWord = "%" & strWord & "%"
                End If

                If bolEscaped Then
                    strWord = "'" & strWord & "' ESCAPE '" & CStr(CHAR_ESCAPE_SQL) & "'"
                Else
                    strWord = "'" & strWord & "'"
                End If


            Case DatabaseKind.MdbJet, DatabaseKind.MdbJetDouble

                ' Jet escapes a character by enclosing it in brackets. A tab marks where [ goes
                ' and two tabs mark where ] goes, so the later [ and ] replacements do not touch
                ' markers added for earlier characters.
                strEscaped = ControlChars.Tab
                strEscape = strEscaped & strEscaped

                bolEscaped = False

                If strWord.IndexOf("%"c) >= 0 Then
                    strWord = strWord.Replace("%", strEscaped & "%" & strEscape)
                    bolEscaped = True
                End If

                If strWord.IndexOf("_"c) >= 0 Then
                    strWord = strWord.Replace("_", strEscaped & "_" & strEscape)
                    bolEscaped = True
                End If

                If strWord.IndexOf("["c) >= 0 Then
                    strWord = strWord.Replace("[", strEscaped & "[" & strEscape)
                    bolEscaped = True
                End If

                If strWord.IndexOf("]"c) >= 0 Then
                    strWord = strWord.Replace("]", strEscaped & "]" & strEscape)
                    bolEscaped = True
                End If

                If strWord.IndexOf("!"c) >= 0 Then
                    strWord = strWord.Replace("!", strEscaped & "!" & strEscape)
                    bolEscaped = True
                End If

                If strWord.IndexOf("-"c) >= 0 Then
                    strWord = strWord.Replace("-", strEscaped & "-" & strEscape)
                    bolEscaped = True
                End If

                If strWord.IndexOf("#"c) >= 0 Then
                    strWord = strWord.Replace("#", strEscaped & "#" & strEscape)
                    bolEscaped = True
                End If

                ' Double tabs must become ] before single tabs become [, otherwise a pair would
                ' read as [[. Example: 50% becomes 50<tab>%<tab><tab> and then 50[%]; with a
                ' negative kind the pattern is '%50[%]%'.
                If bolEscaped Then
                    strWord = strWord.Replace(strEscape, "]")
                    strWord = strWord.Replace(strEscaped, "[")
                End If

                If intKind = 0 Then
                    strWord = "'" & strWord & "%" & "'"

                ElseIf intKind > 0 Then
                    strWord = "'%" & strWord & "'"
                Else
                    strWord = "'%" & strWord & "%" & "'"
                End If


            Case Else
                strWord = "'" & strWord & "'"

        End Select

        Return strWord

    End Function

    ''' <summary>
    ''' Nothing or DBNull gives strNullValue; a string is returned as it is, and any other value
    ''' goes through ToString.
    ''' </summary>
    Protected Function GetString(ByRef objValue As Object, ByRef strNullValue As String) As String

        Dim strReturn As String

        If objValue IsNot Nothing Then

            If IsDBNull(objValue) = True Then
                Return strNullValue

            Else

                Try
                    strReturn = DirectCast(objValue, String)
                Catch ex As Exception
                    strReturn = objValue.ToString
                End Try

            End If
        Else
            Return strNullValue
        End If

        Return strReturn

    End Function

    Protected Function GetString(ByRef objValue As Object) As String

        Return Me.GetString(objValue, String.Empty)

    End Function

    ''' <summary>
    ''' Converts with GetInteger; a conversion that throws gives VoteStateKind.NONE.
    ''' </summary>
    Protected Function GetVoteStateKind(objValue As Object) As VoteStateKind

        Dim enmKind As VoteStateKind = VoteStateKind.NONE

        Try
            enmKind = Me.GetInteger(objValue)
        Catch ex As Exception
            enmKind = VoteStateKind.NONE
        End Try

        Return enmKind

    End Function

    ''' <summary>
    ''' Creates the Work folder next to the executable when it is missing; a failed create is
    ''' ignored and the path is returned anyway, so the folder may not exist.
    ''' </summary>
    Protected Function GetWorkDirectoryPath() As String

        Dim strPath As String = IO.Path.Combine(My.Application.Info.DirectoryPath, "Work")

        If Not IO.Directory.Exists(strPath) Then
            Try
                IO.Directory.CreateDirectory(strPath)
            Catch ex As Exception

            End Try
        End If

        Return strPath

    End Function

    Protected Function GetXlsDirectoryPath() As String

        Return IO.Path.Combine(My.Application.Info.DirectoryPath, "xlsx")

    End Function

    Protected Function GetWordDirectryPath() As String

        Return IO.Path.Combine(My.Application.Info.DirectoryPath, "WORD")

    End Function

    ''' <summary>
    ''' Does nothing when setSystem is Nothing, leaving MsgErr as it was. Otherwise it reuses the
    ''' existing dialog or creates one, then sets its owner, the common format and the log
    ''' directory.
    ''' </summary>
    Protected Overridable Sub InitializeErrorBox(ByVal frmOwner As Form, ByRef setSystem As SystemSetting)

        If setSystem Is Nothing Then
            Return
        End If

        Me.MsgErr = _
         If(MsgErr Is Nothing, New MessageDialogError, MsgErr)

        MsgErr.Owner = frmOwner
        MsgErr.Format(ErrorSenderKind.COMMON)
        MsgErr.LogDirectoryPath = setSystem.ErrorLogDirFullPath

    End Sub

    Protected Overridable Sub OnlyOutputError(ByRef usrAccount As UserAccount, ByRef strMessage As String, ByRef expError As MessageDialogErrorException, ByRef strSql As String)

        Me.OnlyOutputError(usrAccount, strMessage, CType(expError, Exception), strSql)

    End Sub

    ''' <summary>
    ''' Records the error through MsgErr.Output and resets the dialog's message, then shows an error
    ''' box only when strMessage has text; with an empty message the error is logged without any
    ''' dialog.
    ''' </summary>
    Protected Overridable Sub OnlyOutputError(ByRef usrAccount As UserAccount, ByRef strMessage As String, ByRef expError As Exception, ByRef strSql As String)

        Me.MsgErr.ActionFormat(expError)
        Me.MsgErr.MessageText = strMessage
        Me.MsgErr.MessageCommand() = Nothing
        Me.MsgErr.MessageSource = strSql

        ' ClearMessage resets the fields set above before ShowErrorBox fills them again with the
        ' same message.
        Me.MsgErr.Output(usrAccount)
        Me.MsgErr.ClearMessage()

        If strMessage IsNot Nothing _
            AndAlso strMessage.Length > 0 Then

            Me.ShowErrorBox(usrAccount, strMessage)
        End If

    End Sub

    ''' <summary>
    ''' Writes an action log; a non-empty strFormat turns it into a csv file that uses strFormat as
    ''' the separator.
    ''' </summary>
    Protected Sub OutputFormActionLog(ByRef usrAccount As UserAccount, ByRef strTitle As String, ByRef strOperate As String, Optional ByVal strFormat As String = "")
        Me.logOperateOutput("action", usrAccount, strTitle, strOperate, strFormat)
    End Sub

    ''' <summary>
    ''' Appends text to the named log file; if writing fails, the entry is queued in mLogSave and
    ''' retried when the form closes.
    ''' </summary>
    Protected Sub OutputLog(ByRef strHeader As String, ByRef datNowDate As DateTime, ByRef strFileDateFormat As String, ByRef strOutputText As String, Optional ByVal strExt As String = "log")


        'ログファイル名。
        Dim LogFileName As String = GetLogFileName(strHeader, datNowDate, strFileDateFormat, strExt)

        If Not Me.logWriteText(LogFileName, strOutputText) Then
            Me.logSaveText(LogFileName, strOutputText)
        End If

    End Sub

    ''' <summary>
    ''' The file name is the header, the date in the given format, the upper-case computer name and
    ''' the extension. Example: header action, format yyyyMMdd and computer PC01 give
    ''' action20240315PC01.log.
    ''' </summary>
    Protected Function GetLogFileName(strHeader As String, datNowDate As DateTime, strFileDateFormat As String, Optional strExt As String = "log") As String

        'ログファイル名。
        Dim LogFileName As String = strHeader _
            & datNowDate.ToString(strFileDateFormat, mLogDateFormat) _
            & Me.logTextComputerName & "." & strExt

        Return LogFileName

    End Function

    ''' <summary>
    ''' Same name, placed in the configured error log directory.
    ''' </summary>
    Protected Function GetLogFullPathFileName(strHeader As String, datNowDate As DateTime, strFileDateFormat As String, Optional strExt As String = "log") As String

        Return IO.Path.Combine(AppGlobal.System.ErrorLogDirFullPath, Me.GetLogFileName(strHeader, datNowDate, strFileDateFormat, strExt))

    End Function

    Protected Sub OutputOperateLog(ByRef usrAccount As UserAccount, ByRef strTitle As String, ByRef strOperate As String)

        ' The header oprate is used as the file name prefix exactly as written.
        Me.logOperateOutput("oprate", usrAccount, strTitle, strOperate)

    End Sub

    ''' <summary>
    ''' These short overloads all lead to the Exception based versions, which fill MsgErr and show
    ''' it, so MsgErr must exist.
    ''' </summary>
    Protected Sub ShowErrorBox(ByRef usrAccount As UserAccount, ByRef strMessage As String)

        Me.ShowErrorBox(usrAccount, strMessage, CType(Nothing, MessageDialogErrorException))

    End Sub

    Protected Sub ShowErrorBox(ByRef usrAccount As UserAccount, ByRef expError As MessageDialogErrorException)

        Me.ShowErrorBox(usrAccount, CType(expError, Exception))

    End Sub

    Protected Sub ShowErrorBox(ByRef usrAccount As UserAccount, ByRef expError As Exception)

        Me.ShowErrorBox(usrAccount, Nothing, expError)

    End Sub

    Protected Overridable Sub ShowErrorBox(ByRef usrAccount As UserAccount, ByRef strMessage As String, ByRef expError As MessageDialogErrorException)

        Me.ShowErrorBox(usrAccount, strMessage, CType(expError, Exception))

    End Sub

    Protected Overridable Sub ShowErrorBox(ByRef usrAccount As UserAccount, ByRef strMessage As String, ByRef expError As MessageDialogErrorException, ByRef dbcCommand As System.Data.Common.DbCommand)

        Me.ShowErrorBox(usrAccount, strMessage, CType(expError, Exception), dbcCommand)

    End Sub

    Protected Overridable Sub ShowErrorBox(ByRef usrAccount As UserAccount, ByRef strMessage As String, ByRef expError As MessageDialogErrorException, ByRef strSql As String)

        Me.ShowErrorBox(usrAccount, strMessage, CType(expError, Exception), strSql)

    End Sub

    ''' <summary>
    ''' MessageCommand and MessageSource are cleared on every call so values from an earlier error
    ''' do not appear with this one.
    ''' </summary>
    Protected Overridable Sub ShowErrorBox(ByRef usrAccount As UserAccount, ByRef strMessage As String, ByRef expError As Exception)

        Me.MsgErr.ActionFormat(expError)
        Me.MsgErr.MessageText = strMessage
        Me.MsgErr.MessageCommand() = Nothing
        Me.MsgErr.MessageSource = Nothing

        Me.MsgErr.Show(usrAccount)

    End Sub

    Protected Overridable Sub ShowErrorBox(ByRef usrAccount As UserAccount, ByRef strMessage As String, ByRef expError As Exception, ByRef dbcCommand As System.Data.Common.DbCommand)

        Me.MsgErr.ActionFormat(expError)
        Me.MsgErr.MessageText = strMessage
        ' This version attaches the failed DbCommand instead of SQL text.
        Me.MsgErr.MessageCommand = dbcCommand
        Me.MsgErr.MessageSource = Nothing

        Me.MsgErr.Show(usrAccount)

    End Sub

    Protected Overridable Sub ShowErrorBox(ByRef usrAccount As UserAccount, ByRef strMessage As String, ByRef expError As Exception, ByRef strSql As String)

        Me.MsgErr.ActionFormat(expError)
        Me.MsgErr.MessageText = strMessage
        Me.MsgErr.MessageCommand() = Nothing
        ' This version attaches the SQL text as the message source and no command.
        Me.MsgErr.MessageSource = strSql

        Me.MsgErr.Show(usrAccount)

    End Sub

    ''' <summary>
    ''' Each box uses a new MessageDialog that is closed and disposed as soon as the modal call
    ''' returns.
    ''' </summary>
    Protected Overridable Sub ShowInformationBox(ByVal frmOwner As Form, ByRef strMessage As String)

        Dim dlgMessage As New MessageDialog
        With dlgMessage
            .ShowInformation(frmOwner, strMessage)
        End With
        dlgMessage.Close()
        If Not dlgMessage.IsDisposed Then
            dlgMessage.Dispose()
        End If
        dlgMessage = Nothing

    End Sub

    ''' <summary>
    ''' Returns the answer from ShowQuestion; the remaining overloads differ only in passing
    ''' details, an icon kind or bolNonFocus through to the dialog.
    ''' </summary>
    Protected Overridable Function ShowQuestionBox(ByVal frmOwner As Form, ByRef strMessage As String, ByRef bolFocusOK As Boolean) As Boolean


        Dim dlgMessage As New MessageDialog
        Dim bolAnswer As Boolean
        With dlgMessage
            bolAnswer = .ShowQuestion(frmOwner, strMessage, bolFocusOK)
        End With
        dlgMessage.Close()
        If Not dlgMessage.IsDisposed Then
            dlgMessage.Dispose()
        End If
        dlgMessage = Nothing

        Return bolAnswer

    End Function

    Protected Overridable Function ShowQuestionBox(ByVal frmOwner As Form, ByRef strMessage As String, ByRef bolFocusOK As Boolean, ByRef strDetails As String) As Boolean

        Dim dlgMessage As New MessageDialog
        Dim bolAnswer As Boolean

        With dlgMessage
            bolAnswer = .ShowQuestion(frmOwner, strMessage, bolFocusOK, strDetails)
        End With
        dlgMessage.Close()
        If Not dlgMessage.IsDisposed Then
            dlgMessage.Dispose()
        End If
        dlgMessage = Nothing

        Return bolAnswer

    End Function

    Protected Overridable Function ShowQuestionBox(ByVal frmOwner As Form, ByRef strMessage As String, ByRef bolFocusOK As Boolean, ByVal icoKind As MessageIconKind) As Boolean

        Dim dlgMessage As New MessageDialog
        Dim bolAnswer As Boolean
        With dlgMessage
            bolAnswer = .ShowQuestion(frmOwner, strMessage, bolFocusOK, icoKind)
        End With
        dlgMessage.Close()
        If Not dlgMessage.IsDisposed Then
            dlgMessage.Dispose()
        End If
        dlgMessage = Nothing

        Return bolAnswer

    End Function

    Protected Overridable Function ShowQuestionBox(ByVal frmOwner As Form, ByRef strMessage As String, ByRef bolFocusOK As Boolean, ByVal bolNonFocus As Boolean) As Boolean

        Dim dlgMessage As New MessageDialog
        Dim bolAnswer As Boolean
        With dlgMessage
            bolAnswer = .ShowQuestion(frmOwner, strMessage, bolFocusOK, bolNonFocus)
        End With
        dlgMessage.Close()
        If Not dlgMessage.IsDisposed Then
            dlgMessage.Dispose()
        End If
        dlgMessage = Nothing

        Return bolAnswer

    End Function

    Protected Overridable Function ShowQuestionBox(ByVal frmOwner As Form, ByRef strMessage As String, ByRef bolFocusOK As Boolean, ByVal icoKind As MessageIconKind, ByVal bolNonFocus As Boolean) As Boolean

        Dim dlgMessage As New MessageDialog
        Dim bolAnswer As Boolean
        With dlgMessage
            bolAnswer = .ShowQuestion(frmOwner, strMessage, bolFocusOK, icoKind, bolNonFocus)
        End With
        dlgMessage.Close()
        If Not dlgMessage.IsDisposed Then
            dlgMessage.Dispose()
        End If
        dlgMessage = Nothing

        Return bolAnswer

    End Function

    ''' <summary>
    ''' Prints a label for the facility with the given code and returns True only when the label was
    ''' sent. An empty code shows a message only when bolNotAction is set. After that check, the
    ''' form is disabled with a wait cursor while the facility master is read, the lines are laid
    ''' out and RS232c_Atena is called, and it is re-enabled before returning.
    ''' </summary>
    Protected Overridable Function ActionPrintHomeAddressLabel(ByRef strHomeCode As String, ByRef bolNotAction As Boolean, ByRef bolAskPrint As Boolean, ByRef wHomeData() As String) As Boolean

        Dim bolExecute As Boolean = True

        If strHomeCode Is Nothing Then
            bolExecute = False
        ElseIf strHomeCode.Length < 1 Then
            bolExecute = False
        End If

        If Not bolExecute Then
            If bolNotAction Then
                AppGlobal.Msg.Show(Me, MessageID.PRINTINF項目未指定, "施設")
            End If
            Return bolExecute
        End If

        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True

        Dim strSql As String

        strSql = "SELECT [c_data]AS[名称],[c_ad]AS[住所],[c_swk]AS[敬称],[c_seki]AS[電話宛名],[c_ad1]AS[郵便番号] FROM [施設マスタ]"

        ' The code is trimmed and quoted through GetSqlStringValue, which doubles any quote.
        strSql &= " WHERE [c_skey]=" & Me.GetSqlStringValue(strHomeCode.Trim) & ";"

        Dim strYObi As String = String.Empty
        Dim strYObi2 As String = String.Empty
        Dim strYAd2 As String = String.Empty
        Dim strYPs2 As String = String.Empty
        Dim strYAd1 As String = String.Empty
        Dim strYAdd As String = String.Empty
        Dim strYAddSwk As String = String.Empty

        ' The loop runs the query again only after SwitchAliveDatabase has switched to the
        ' surviving database; every other outcome leaves after one pass.
        Do

            Dim dtTargetPrintInfo As DataTable = Nothing
            Dim intDatabase As Integer = Integer.MinValue

            Try
                dtTargetPrintInfo = AppGlobal.DB.GetDataTable(strSql)

                bolExecute = dtTargetPrintInfo.Rows.Count > 0

                If Not bolExecute Then
                    AppGlobal.Msg.Show(Me, MessageID.PRINTINF宛名施設該当なし)
                End If

                If bolExecute Then

                    ' Without wHomeData, the five values come from the query row. With it,
                    ' wHomeData supplies postal code, address, name, addressee and honorific at
                    ' indexes 0 to 4, but the facility row must still exist.
                    If wHomeData Is Nothing Then
                        '郵便番号
                        strYPs2 = Me.GetString(dtTargetPrintInfo.Rows(0).Item("郵便番号")).Trim

                        ' Converts full-width characters in the postal code to half-width.
                        strYPs2 = StrConv(strYPs2, VbStrConv.Narrow)

                        '住所
                        strYAd1 = Me.GetString(dtTargetPrintInfo.Rows(0).Item("住所"))

                        '施設名称
                        strYObi = Me.GetString(dtTargetPrintInfo.Rows(0).Item("名称"))

                        '電話宛名
                        strYAdd = Me.GetString(dtTargetPrintInfo.Rows(0).Item("電話宛名"))

                        '敬称
                        strYAddSwk = Me.GetString(dtTargetPrintInfo.Rows(0).Item("敬称"))

                    ElseIf wHomeData IsNot Nothing Then
                        strYPs2 = wHomeData(0)
                        strYAd1 = wHomeData(1)
                        strYObi = wHomeData(2)
                        strYAdd = wHomeData(3)
                        strYAddSwk = wHomeData(4)
                    End If

                    '郵便番号
                    If strYPs2.IndexOf("-"c) < 0 Then
                        ' A postal code without a hyphen and longer than three characters gets one
                        ' after the third: 1234567 becomes 123-4567.
                        If strYPs2.Length > 3 Then
                            strYPs2 = strYPs2.Substring(0, 3) & "-" & strYPs2.Substring(3, strYPs2.Length - 3)
                        End If
                    End If

                    '住所
                    Dim ProcWidth As Integer
                    ' Address and facility name keep at most 16 characters on the first line; the
                    ' rest, however long, goes on the second.
                    ProcWidth = 16
                    If strYAd1.Length > ProcWidth Then
                        strYAd2 = strYAd1.Substring(ProcWidth, strYAd1.Length - ProcWidth)
                        strYAd1 = strYAd1.Substring(0, ProcWidth)
                    End If

                    '施設名称
                    If strYObi.Length > ProcWidth Then
                        strYObi2 = strYObi.Substring(ProcWidth, strYObi.Length - ProcWidth)
                        strYObi = strYObi.Substring(0, ProcWidth)
                    End If

                    If Not strYAdd = "" Then
                        If wHomeData Is Nothing Then

                            Dim AddNameSpacePoint As Integer = strYAdd.IndexOf("　"c)  '全角の空白位置
                            If AddNameSpacePoint < 0 Then
                                If Char.GetUnicodeCategory(strYAdd.Chars(0)) = Globalization.UnicodeCategory.DecimalDigitNumber Then
                                    If strYAdd.Length < 16 Then
                                        strYAdd = String.Empty
                                    Else
                                        strYAdd = strYAdd.Substring(15, strYAdd.Length - 15)
                                    End If
                                End If
                            Else
                                strYAdd = strYAdd.Substring(AddNameSpacePoint + 1, strYAdd.Length - AddNameSpacePoint - 1)
                            End If
                        End If
                    End If

                    Dim strwork As String = strYAdd
                    strYAdd = strYAdd.Trim

                    Do Until strwork.Equals(strYAdd) = True
                        strwork = strYAdd
                        strYAdd = strYAdd.Trim
                    Loop
                    ' With no addressee, the honorific (御中 by default) is appended after a
                    ' full-width space to the facility name, on its second line when the name was
                    ' split.
                    If strYAdd.Length < 1 Then
                        '電話宛名がブランクの場合
                        If strYAddSwk.Length.Equals(0) Then
                            strYAddSwk = "御中"
                        End If


                        If strYObi2.Length > 0 Then
                            strYObi2 = strYObi2 & "　" & strYAddSwk & ""
                        Else
                            strYObi = strYObi & "　" & strYAddSwk & ""
                        End If

                    Else
                        '電話宛名がブランクでない場合
                        If strYAdd.Equals("不在者投票管理者") Then
                            ' The addressee 不在者投票管理者 gets the honorific or else 殿; any other
                            ' addressee gets the honorific or else 様, each after a half-width
                            ' space.
                            If strYAddSwk.Length > 0 Then
                                strYAdd = "不在者投票管理者 " & strYAddSwk
                            Else
                                strYAdd = "不在者投票管理者 殿"
                            End If
                        Else
                            If strYAddSwk.Length > 0 Then
                                strYAdd = strYAdd & " "
                                strYAdd = strYAdd & strYAddSwk
                            Else
                                strYAdd = strYAdd & " 様"
                            End If
                        End If
                    End If

                End If


                Exit Do

            Catch ex As Exception
                ' The error is shown before any retry; a MessageDialogErrorException supplies the
                ' index of the failed database for SwitchAliveDatabase.
                Me.ShowErrorBox(AppGlobal.User, "施設情報の取得中にエラーが発生しました。", ex, strSql)
                bolExecute = False
                If TypeOf ex Is MessageDialogErrorException Then
                    intDatabase = CType(ex, MessageDialogErrorException).DatabaseIndex
                End If
            Finally
                If dtTargetPrintInfo IsNot Nothing Then
                    dtTargetPrintInfo.Dispose()
                    dtTargetPrintInfo = Nothing
                End If
            End Try

            ' Retries only when the failure named a database and the user chose to carry on with
            ' the other one.
            If Not bolExecute AndAlso intDatabase <> Integer.MinValue AndAlso _
                 Me.SwitchAliveDatabase(intDatabase) = Windows.Forms.DialogResult.Yes Then
                bolExecute = True
            Else
                Exit Do
            End If

        Loop

        If bolExecute Then
            If bolAskPrint Then
                ' With bolAskPrint set the user must confirm, and a refusal makes the method
                ' return False.
                bolExecute = AppGlobal.Msg.Show(Me, MessageID.PRINTQUSラベル実行宛名施設)
            End If
        End If

        Dim Inf_print() As String = Nothing

        If bolExecute Then

            ReDim Inf_print(5)

            Inf_print(0) = strYPs2
            Inf_print(1) = strYAd1
            Inf_print(2) = strYAd2
            Inf_print(3) = strYObi
            Inf_print(4) = strYObi2
            Inf_print(5) = strYAdd

            For idxLoop As Integer = 0 To Inf_print.Length - 1
                If Inf_print(idxLoop).Length < 1 Then
                    Inf_print(idxLoop) = " "
                End If
            Next

        End If

        If bolExecute Then
            Try
                Call アクセスレポート印刷.RS232c_Atena(Inf_print)
            Catch ex As Exception
                Me.ShowErrorBox(AppGlobal.User, "宛名ラベルの印刷中にエラーが発生しました。", ex)
                bolExecute = False
            End Try
        End If

        Inf_print = Nothing

        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default
        Me.Enabled = True

        Return bolExecute

    End Function


    ''' <summary>
    ''' Prints a label from wAddressData. Index 0 is copied, indexes 1 and 2 are each cut at 16
    ''' characters into two lines, and index 3 is copied. A value that is not split gets a
    ''' full-width space as its second line. Fewer than four elements, or a Nothing value, raises an
    ''' exception that is reported, and the method returns False without printing.
    ''' </summary>
    Protected Overridable Function ActionPrintAddressLabel(ByRef wAddressData() As String) As Boolean

        Dim bolExecute As Boolean = True
        Dim Inf_Print() As String

        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True

        ReDim Inf_Print(5)

        Try
            Inf_Print(0) = wAddressData(0)

            Dim i, j, k As Integer
            '住所  が１６文字を越える場合の分割コード '郵便宛名が越える場合は設定必要
            Dim ProcWidth As Integer
            ProcWidth = 16

            If wAddressData(1).Length > ProcWidth Then
                j = wAddressData(1).Length
                i = ProcWidth
                k = j - i
                Inf_Print(2) = wAddressData(1).Substring(i, k)
                Inf_Print(1) = wAddressData(1).Substring(0, i)
            Else
                Inf_Print(2) = "　"
                Inf_Print(1) = wAddressData(1)
            End If
            '町域  が１６文字を越える場合の分割コード
            If wAddressData(2).Length > ProcWidth Then
                j = wAddressData(2).Length
                i = ProcWidth
                k = j - i
                Inf_Print(4) = wAddressData(2).Substring(i, k)
                Inf_Print(3) = wAddressData(2).Substring(0, i)
            Else
                Inf_Print(4) = "　"
                Inf_Print(3) = wAddressData(2)
            End If
            Inf_Print(5) = wAddressData(3)

            For I = 0 To Inf_Print.Length - 1
                If Inf_Print(I).Length < 1 Then
                    Inf_Print(I) = " "
                End If
            Next

        Catch ex As Exception
            Me.ShowErrorBox(AppGlobal.User, "個人情報の取得中にエラーが発生しました。", ex)
            bolExecute = False
        End Try

        If bolExecute Then
            Try
                Call アクセスレポート印刷.RS232c_Atena(Inf_Print)
            Catch ex As Exception
                Me.ShowErrorBox(AppGlobal.User, "宛名ラベルの印刷中にエラーが発生しました。", ex)
                bolExecute = False
            End Try
        End If

        Inf_Print = Nothing

        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default
        Me.Enabled = True

        Return bolExecute

    End Function


    ''' <summary>
    ''' Applies only to the dual Jet database kind and returns Cancel otherwise. As the question
    ''' texts show, index 0 is the main database and 1 the sub database. When the system already
    ''' runs only on the failed database, it returns Abort. In the Normal state it asks whether to
    ''' continue on the other database; Yes sets OperateState to that one and returns Yes, and No
    ''' returns No. Any other state returns Cancel.
    ''' </summary>
    Protected Function SwitchAliveDatabase(ByRef intErrorIndex As Integer) As DialogResult

        If AppGlobal.DB Is Nothing Then
            Return Windows.Forms.DialogResult.Cancel
        ElseIf Not AppGlobal.DB.Kind = DatabaseKind.MdbJetDouble Then
            Return Windows.Forms.DialogResult.Cancel
        End If

        Select Case intErrorIndex

            Case 0
                If AppGlobal.DB.OperateState = DatabaseOperateState.AliveMain Then
                    Return Windows.Forms.DialogResult.Abort
                End If

            Case 1
                If AppGlobal.DB.OperateState = DatabaseOperateState.AliveSub Then
                    Return Windows.Forms.DialogResult.Abort
                End If

            Case Else
                Return Windows.Forms.DialogResult.Cancel

        End Select

        If AppGlobal.DB.OperateState = DatabaseOperateState.Normal Then

            Dim result As DialogResult = DialogResult.No

            Select Case intErrorIndex

                Case 0

                    If Me.ShowQuestionBox(Me, "メインデータベースで問題が発生しています。↓サブデータベースのみで処理を行いますか？", False, True) Then

                        result = Windows.Forms.DialogResult.Yes

                        AppGlobal.DB.OperateState = DatabaseOperateState.AliveSub

                    End If

                Case 1

                    If Me.ShowQuestionBox(Me, "サブデータベースで問題が発生しています。↓メインデータベースのみで処理を行いますか？", False, True) Then

                        result = Windows.Forms.DialogResult.Yes

                        AppGlobal.DB.OperateState = DatabaseOperateState.AliveMain

                    End If
            End Select

            Return result

        End If

        Return Windows.Forms.DialogResult.Cancel

    End Function

    ''' <summary>
    ''' Builds a new two-element array on every call, so callers may change it.
    ''' </summary>
    Protected Function GetCodeVoteReasonPost() As String()
        Dim strCodes(1) As String
        strCodes(0) = 投票事由_在宅郵便
        strCodes(1) = 投票事由_特例郵便
        Return strCodes
    End Function

#End Region

#Region "******  内部関数  ******"

#Region "******  ログ操作用の関連関数  ******"

    ''' <summary>
    ''' Builds tab-separated label and value lines for kind, time and user. Without strFormat, these
    ''' lines, a dashed separator and strOperate go to a .log file. With strFormat, they become one
    ''' csv header line and one data line joined by strFormat, and the header is written only when
    ''' that day's file does not exist yet.
    ''' </summary>
    Private Sub logOperateOutput(ByRef strHeader As String, ByRef usrAccount As UserAccount, ByRef strTitle As String, ByRef strOperate As String, Optional ByVal strFormat As String = "")

        Dim datNowDate As DateTime = Date.Now

        ' IIf returns Object, hence the ToString.
        Dim strlogExt As String = IIf(strFormat = "", "log", "csv").ToString
        Dim strlogDateFormat As String = "yyyyMMdd"
        ' The csv block starts empty, so the newline in front of the first label makes an empty
        ' first line that the csv converters skip.
        Dim strLineSp As String = IIf(strFormat = "", "----------------------------------------", "").ToString

        strLineSp = strLineSp & ControlChars.NewLine & "操作種別" & ControlChars.Tab & strTitle
        strLineSp = strLineSp & ControlChars.NewLine & "操作日時" & ControlChars.Tab & datNowDate.ToString("yyyy/MM/dd HH:mm:ss")
        strLineSp = strLineSp & ControlChars.NewLine & "操作ユーザー" & ControlChars.Tab & Me.logTextUserName(usrAccount)

        If strFormat = "" Then
            '改行処理
            If Not String.IsNullOrEmpty(strOperate) Then
                strLineSp = strLineSp & ControlChars.NewLine & ControlChars.NewLine & strOperate
            End If
            Me.OutputLog(strHeader, datNowDate, strlogDateFormat, strLineSp, strlogExt)
        Else
            Dim strHeaderData As String = String.Empty
            Dim strBodyData As String = String.Empty

            '見出データ変換
            LogHeaderDataToCsv(strLineSp, strFormat, strHeaderData, strBodyData)
            '明細データ変換
            LogBodyDataToCsv(strOperate, strFormat, strHeaderData, strBodyData)

            Dim pathLog As String = GetLogFullPathFileName(strHeader, datNowDate, strlogDateFormat, strlogExt)
            If Not IO.File.Exists(pathLog) Then
                '見出出力
                Me.OutputLog(strHeader, datNowDate, strlogDateFormat, strHeaderData, strlogExt)
            End If
            '明細出力
            Me.OutputLog(strHeader, datNowDate, strlogDateFormat, strBodyData, strlogExt)
        End If

    End Sub

    ''' <summary>
    ''' Every non-empty line must contain a tab: the text before it becomes a column name and the
    ''' next field its value, joined with pSeparator. Example with a comma: 操作種別&lt;tab&gt;登録 and
    ''' 操作ユーザー&lt;tab&gt;U1 give the names 操作種別,操作ユーザー and the values 登録,U1.
    ''' </summary>
    Private Sub LogHeaderDataToCsv(pLogData As String, pSeparator As String, ByRef pItemName As String, ByRef pItemValue As String)

        Dim strData As String() = pLogData.Replace(ControlChars.NewLine, ControlChars.Cr).Split(ControlChars.Cr)
        Dim strLineData As String() = Nothing
        Dim strSepItem As String = ""
        For Each l As String In strData
            If Not String.IsNullOrEmpty(l) Then

                strLineData = l.Split(ControlChars.Tab)


                pItemName &= strSepItem & strLineData(0)
                pItemValue &= strSepItem & strLineData(1)
                strSepItem = pSeparator
            End If
        Next

    End Sub

    ''' <summary>
    ''' Each line is a prefix followed by tab-separated items of the form 【name】value, and each item
    ''' adds a column named prefix plus 【name】 with its value. Example: 対象&lt;tab&gt;【氏名】A gives
    ''' column 対象【氏名】 and value A. An item without 】 gets an empty name part and all of its text as
    ''' the value.
    ''' </summary>
    Private Sub LogBodyDataToCsv(pLogData As String, pSeparator As String, ByRef pItemName As String, ByRef pItemValue As String)

        Dim strData As String() = pLogData.Replace(ControlChars.NewLine, ControlChars.Cr).Split(ControlChars.Cr)
        Dim strLineData As String() = Nothing
        Dim strSepItem As String = ""
        For Each l As String In strData
            If Not String.IsNullOrEmpty(l) Then

                strLineData = l.Split(ControlChars.Tab)
                For i As Integer = 1 To strLineData.Length - 1
                    Dim lg As Integer = strLineData(i).IndexOf("】")
                    Dim txtItemName As String = strLineData(i).Substring(0, lg + 1)
                    Dim txtItemValue As String = strLineData(i).Substring(lg + 1)
                    If Not String.IsNullOrEmpty(pItemName) Then
                        strSepItem = pSeparator
                    End If
                    pItemName &= strSepItem & strLineData(0) & txtItemName
                    pItemValue &= strSepItem & txtItemValue
                Next
            End If
        Next

    End Sub

    ''' <summary>
    ''' Queues an unwritten entry for OnFormClosed.
    ''' </summary>
    Private Sub logSaveText(ByRef strFileName As String, ByRef strLogData As String)

        If Me.mLogSave Is Nothing Then
            Me.mLogSave = New ArrayList
        End If

        Me.mLogSave.Add(New String() {strFileName, strLogData})

    End Sub

    ''' <summary>
    ''' Upper-case terminal computer name, falling back to the machine name when the terminal is
    ''' missing or has an empty name.
    ''' </summary>
    Private Function logTextComputerName() As String

        Dim strComputerName As String = Nothing

        If AppGlobal.Terminal IsNot Nothing Then
            strComputerName = AppGlobal.Terminal.ComputerName.Trim.ToUpper
        End If
        If String.IsNullOrEmpty(strComputerName) Then
            strComputerName = SystemInformation.ComputerName.Trim.ToUpper
        End If

        Return strComputerName

    End Function

    ''' <summary>
    ''' Falls back to (未設定) when there is no account or no user ID.
    ''' </summary>
    Private Function logTextUserName(ByRef usrAccount As UserAccount) As String

        Dim strUserID As String = Nothing

        If usrAccount IsNot Nothing Then
            strUserID = usrAccount.UserID
        End If

        If String.IsNullOrEmpty(strUserID) Then
            strUserID = "(未設定)"
        End If

        Return strUserID

    End Function

    ''' <summary>
    ''' Appends one line of UTF-8 text to the file in the error log directory, creating the file
    ''' first if it is absent. An empty file name or empty text counts as done and returns True.
    ''' Missing system settings, a log directory that cannot be prepared, or any IO failure returns
    ''' False, so OutputLog can queue the entry.
    ''' </summary>
    Private Function logWriteText(ByRef strFileName As String, ByRef strLogData As String) As Boolean

        If String.IsNullOrEmpty(strFileName) _
         Or String.IsNullOrEmpty(strLogData) _
         Then
            Return True
        End If
        If AppGlobal.System Is Nothing Then
            Return False
        End If

        Dim strLogDirectory As String = MessageDialogError.ReadyLogDirectory(AppGlobal.System.ErrorLogDirFullPath)
        If strLogDirectory Is Nothing Then
            Return False
        End If

        Dim strLogFullPath As String = IO.Path.Combine(strLogDirectory, strFileName)

        Dim infFile As New IO.FileInfo(strLogFullPath)

        Dim FsLog As IO.FileStream = Nothing
        Try
            If Not infFile.Exists Then
                FsLog = infFile.Create
            End If
        Catch ex As Exception
            ' A failed create clears the path, which makes the StreamWriter below throw, so the
            ' method returns False.
            strLogFullPath = Nothing
        Finally
            If FsLog IsNot Nothing Then
                FsLog.Dispose()
            End If
            FsLog = Nothing
            infFile = Nothing
        End Try

        Dim bolResult As Boolean = True

        Dim srErrorLog As IO.StreamWriter = Nothing
        Try
            srErrorLog = New IO.StreamWriter(strLogFullPath, True, System.Text.Encoding.UTF8)
            srErrorLog.WriteLine(strLogData)

        Catch ex As Exception
            bolResult = False
        Finally
            If srErrorLog IsNot Nothing Then
                srErrorLog.Close()
                srErrorLog = Nothing
            End If
        End Try

        Return bolResult

    End Function

#End Region

#End Region

    ''' <summary>鳩のCOM通信状態チェック</summary>
    ''' <param name="Lblico"></param>
    ''' <remarks>
    ''' </remarks>
    Public Function CheckBA7NConnection(Lblico As Label) As Boolean
        ' Runs only when the terminal setting marks the device as cooperating. It initialises
        ' clsMain and opens the USB interface. A non-zero open result turns the setting off, calls
        ' RefreshSetting, shows the label disabled and closes the interface. Zero keeps the
        ' setting on, shows the label enabled and returns True, with the interface still open.
        Dim flg As Boolean = False
        If AppGlobal.Terminal.BA7NCooperation = True Then
            Dim Ret1 As Boolean = False
            Dim Ret2 As Integer
            Dim Ret4 As clsBa7nIf.T_MODE = New clsBa7nIf.T_MODE()
            Ret2 = Integer.MinValue
            Ret1 = clsMain.AppInit()
            Ret2 = clsGlobal.g_Ba7n.IfOpen()
            clsOpeLog.PutLog(clsOpeLog.LOGTYP.INF, "BA-7N USB I/Fオープン処理=" & Ret2.ToString)
            If Not Ret2 = 0 Then


                '鳩は繋がっていないにもかかわらず、設定ファイルでは繋がっている、という状態なら、設定を直して再起動するよう表示する
                AppGlobal.Terminal.BA7NCooperation = False
                AppGlobal.Terminal.RefreshSetting()
                Lblico.Enabled = False
                Lblico.Visible = True
                Ret2 = clsGlobal.g_Ba7n.IfClose()
                clsOpeLog.PutLog(clsOpeLog.LOGTYP.INF, "BA-7N USB I/Fクローズ処理=" & Ret2.ToString)
            Else
                AppGlobal.Terminal.BA7NCooperation = True
                AppGlobal.Terminal.RefreshSetting()
                Lblico.Enabled = True
                Lblico.Visible = True
                flg = True
            End If
        End If
        Return flg
    End Function

    ''' <summary>鳩のテスト報告（交付）</summary>
    ''' <remarks>
    ''' </remarks>
    Public Function CheckBA7NTEST() As Boolean
        ' Opens the interface in the same way as CheckBA7NConnection. When that succeeds, it sends
        ' one acSPECIAL action while the form is disabled and KeyPreview is off. True only means
        ' the interface opened; the action's return code is just logged. A failed open closes the
        ' interface and returns False.
        Dim Action4 As clsBa7nIf.T_ACTION
        Dim flg As Boolean = False
        Dim Kofu As Boolean = False
        If AppGlobal.Terminal.BA7NCooperation = True Then
            Dim Ret1 As Boolean = False
            Dim Ret2 As Integer
            Dim Ret4 As clsBa7nIf.T_MODE = New clsBa7nIf.T_MODE()
            Ret2 = Integer.MinValue
            Ret1 = clsMain.AppInit()
            Ret2 = clsGlobal.g_Ba7n.IfOpen()
            clsOpeLog.PutLog(clsOpeLog.LOGTYP.INF, "BA-7N USB I/Fオープン処理=" & Ret2.ToString)
            If Not Ret2 = 0 Then
                Ret2 = clsGlobal.g_Ba7n.IfClose()
                clsOpeLog.PutLog(clsOpeLog.LOGTYP.INF, "BA-7N USB I/Fクローズ処理=" & Ret2.ToString)
            Else
                '画面を操作不能に
                Me.Enabled = False
                Me.UseWaitCursor = True
                Me.Cursor = Cursors.WaitCursor
                Me.KeyPreview = False

                Dim Ret3 As Integer = Integer.MinValue

                Action4.m_Action = clsBa7nIf.E_ACT_PREPARE.acSPECIAL
                Kofu = True
                Ret2 = clsGlobal.g_Ba7n.Action(Action4)
                clsOpeLog.PutLog(clsOpeLog.LOGTYP.INF, "男交付(" & Ret2.ToString & ")")

                '画面を操作可能に
                Me.UseWaitCursor = False
                Me.Cursor = Cursors.Default
                Me.Enabled = True
                ' KeyPreview is switched on afterwards, whatever its value was before.
                Me.KeyPreview = True
                flg = True
            End If
        End If
        Return flg
    End Function

End Class
