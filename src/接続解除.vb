' Runs a one-shot disconnect step as a dialog. Once the dialog is shown, it closes the database
' connection, compresses the database file with a password or encrypts it, removes the plain copy,
' and then closes itself with OK or Cancel. Form_Shown drives DisConnect, which reads the password
' from 汎用マスタ and chooses the HDD or the SD save path; it repeats the SD save for the second
' database when the kind is MdbJetDouble. Both save routines pass the file to ZIP圧縮 or encryptFile
' according to UsePasswordZip, and both show progress on pgb取込. The outcome goes through mResult
' to DialogResult in FormClosed.
Option Compare Text

Public Class 接続解除

    ''' <summary>
    ''' Pairs a database file path with the same path under the saving extension, as built by
    ''' getMdbPathInfo.
    ''' </summary>
    Private Structure stMdbPath
        Public Mdb As String
        Public ZipEnc As String
    End Structure

    ''######################################################################################################
#Region "Form Event"

    ''' <summary>
    ''' Copies the outcome kept in mResult into DialogResult, so the caller sees OK only when
    ''' DisConnect returned True.
    ''' </summary>
    Private Sub Form_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        DialogResult = mResult
        DisposeErrorBox()
    End Sub

    Private Sub Form_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        InitializeErrorBox(Me, AppGlobal.System)
        LblMessage1.Text = ""
    End Sub

    Private Sub Form_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        LblMessage1.Text = "暗号化中です。"
        Me.Refresh() '画面再描画(ラベル表示のため)
        ' All the work runs synchronously on the UI thread inside Shown, so the label shows only
        ' because of the explicit Refresh above.
        Dim mFlg As Boolean = DisConnect()
        If mFlg Then ' 処理が成功したとき
            mResult = Windows.Forms.DialogResult.OK
        Else
            mResult = Windows.Forms.DialogResult.Cancel
        End If

        ' Closing raises FormClosed, which publishes mResult.
        Me.Close()
    End Sub

#End Region
    ''######################################################################################################
#Region "DisConnect"
    ''' <summary>
    ''' Starts as Cancel, so a form that closes before Form_Shown finishes reports Cancel.
    ''' </summary>
    Private mResult As System.Windows.Forms.DialogResult = Windows.Forms.DialogResult.Cancel

    ''' <summary>
    ''' Both save routines return True or throw. A False result therefore means either a blank
    ''' password or an exception thrown before the first save returned.
    ''' </summary>
    Private Function DisConnect() As Boolean
        Dim mRet As Boolean = False
        Dim stPath As stMdbPath = getMdbPathInfo(0)
        Dim mZip As String = ""
        Try
            Me.Cursor = Cursors.WaitCursor
            mZip = PASS付ZipPass取得()
            If mZip.Trim <> "" Then
                ' A non-empty HDD path means the working copy is on the HDD. The HDD routine then
                ' gets the configured SD path and uses the connection's data source as the HDD
                ' file; otherwise the data source itself is saved in place.
                If AppGlobal.DB.MainMdbHddPath <> "" Then '172_DB保存先仕様変更
                    mRet = 接続解除時HDD版ＤＢ保存(AppGlobal.DB.MainMdbPathSetting, stPath.Mdb, mZip)
                Else
                    mRet = 接続解除時ＤＢ保存(stPath.Mdb, stPath.ZipEnc, mZip)
                End If

                If mRet = True Then
                    ' For a double Jet setup, the second database (index 1) is saved the same way
                    ' with the same password, and only after the first save succeeded.
                    If AppGlobal.DB.GetSettingDatabaseKind(False) = DatabaseKind.MdbJetDouble Then
                        stPath = getMdbPathInfo(1)
                        mRet = 接続解除時ＤＢ保存(stPath.Mdb, stPath.ZipEnc, mZip)
                    End If
                End If
            Else
                mRet = False
            End If
            Me.Cursor = Cursors.Default
            If mRet = True Then
                ShowInformationBox(Me, "暗号化処理が完了しました。")
            Else
                ' Only a blank password reaches this branch, because both save routines return
                ' True or throw.
                ShowInformationBox(Me, "圧縮に必要なパスワードを取得できませんでした。")
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            ' Errors are shown rather than rethrown; the method returns whatever mRet held, and
            ' Form_Shown turns that into the dialog result.
            ShowErrorBox(AppGlobal.User, "暗号化処理中にエラーが発生しました。", ex)
        End Try
        Return mRet
    End Function

    ''' <summary>
    ''' Returns DataS from the first row with ID 'WKU00' and CodeI 17, or an empty string when no
    ''' row matches; DisConnect treats a blank as failure.
    ''' </summary>
    Private Function PASS付ZipPass取得() As String
        Dim mPass As String = ""
        Dim dT As DataTable = Nothing
        Dim MsgEx As MessageDialogErrorException = Nothing
        Dim sSQL2 As String
        sSQL2 = "SELECT DataS FROM 汎用マスタ"
        sSQL2 &= " WHERE ID = 'WKU00' AND CodeI = 17"

        Try

            dT = AppGlobal.DB.GetDataTable(sSQL2)

            If dT.Rows.Count > 0 Then
                mPass = GetString(dT.Rows(0)("DataS"))
            End If

        Catch ex1 As MessageDialogErrorException
            ' A MessageDialogErrorException passes through unchanged; any other exception is
            ' wrapped together with the SQL text.
            MsgEx = ex1
        Catch ex2 As Exception
            MsgEx = New ExceptionCommon("PASS付Zip用のパスワード取得でエラーが発生しました。" & ex2.Message, ex2, sSQL2)
        Finally
            If Not dT Is Nothing Then
                dT.Dispose()
                dT = Nothing
            End If
        End Try

        ' Throwing after Finally lets the table be disposed before the error leaves the method.
        If MsgEx IsNot Nothing Then
            Throw MsgEx
        End If

        Return mPass
    End Function

    ''' <summary>
    ''' Compresses or encrypts the database beside itself, with the same folder and base name plus
    ''' .zip or .tlc, then deletes the plain file. The connection is closed first so the file can be
    ''' read and deleted. Returns True whenever no exception is thrown.
    ''' </summary>
    Private Function 接続解除時ＤＢ保存(ByVal pPath_DbMain As String, ByVal pPath_ZipMain As String, ByVal pPass As String) As Boolean
        Dim stSD_DB As New FilePathInfo(pPath_DbMain)
        Dim stSD_Zip As New FilePathInfo(pPath_ZipMain)
        Dim strFileName_SD_Keep As String = "" 'SDバックアップ先
        Dim bRet As Boolean = False
        Dim strFolder_SDKeep As String

        strFolder_SDKeep = System.IO.Path.Combine(stSD_DB.Dir, "当日投票前")
        strFileName_SD_Keep = System.IO.Path.Combine(strFolder_SDKeep, stSD_Zip.File_Ext)

        'ＤＢを閉じてから保存処理
        AppGlobal.DB.CloseConnection(True)

        'ＳＤ上のＤＢタイプ別の処理
        If AppGlobal.System.UsePasswordZip = UsePasswordZipKind.PasswordZip Then 'Zip圧縮パスワード有りの場合
            'ZIP圧縮してSDに戻す
            ZIP圧縮(stSD_DB.FullPath, System.IO.Path.Combine(stSD_DB.Dir, stSD_DB.FileOnly & ".zip"), pPass)
        Else
            ' For D:\vote\main.mdb the output is D:\vote\main.tlc here, or D:\vote\main.zip in the
            ' branch above.
            encryptFile(stSD_DB.FullPath, System.IO.Path.Combine(stSD_DB.Dir, stSD_DB.FileOnly & ".tlc"), pPass)
        End If

        'ＳＤ上の元ファイルは削除する。
        System.IO.File.Delete(stSD_DB.FullPath)

        Dim myDir As String = My.Application.Info.DirectoryPath

        bRet = True

        Return bRet
    End Function

    ''' <summary>
    ''' Works on the HDD copy and leaves the encrypted result on the SD under the SD file's base
    ''' name with the saving extension, then deletes both plain files. The connection is closed
    ''' first so the files can be read, moved and deleted.
    ''' </summary>
    Private Function 接続解除時HDD版ＤＢ保存(ByVal pPath_SD As String, ByVal pPath_HDD As String, ByVal pPass As String) As Boolean
        Dim stSD_DB As New FilePathInfo(pPath_SD)
        Dim stHDD_DB As New FilePathInfo(pPath_HDD)
        Dim strFileName_SD_Keep As String = "" 'SDバックアップ先
        Dim strFileName_SD_temp As String = "" 'SD一時退避先
        Dim strFileName_HDD_temp As String = "" 'HDD一時退避先
        Dim bRet As Boolean = False
        Dim strFolder_SDKeep As String

        strFileName_SD_temp = ""
        strFileName_HDD_temp = ""
        strFileName_SD_Keep = ""

        'ＤＢを閉じてから保存処理
        AppGlobal.DB.CloseConnection(True)

        'ファイル名の作成　仮のファイル名を作成
        strFileName_SD_temp = System.IO.Path.Combine(stSD_DB.Dir, stSD_DB.FileOnly & DatabaseOperateJet.SavingExt(True))
        ' Each temp name keeps its file's folder and base name; for E:\db\main.mdb the temp name
        ' is E:\db\main followed by SavingExt(True).
        strFileName_HDD_temp = System.IO.Path.Combine(stHDD_DB.Dir, stHDD_DB.FileOnly & DatabaseOperateJet.SavingExt(True))

        If AppGlobal.System.UsePasswordZip = UsePasswordZipKind.PasswordZip Then 'Zip圧縮パスワード有りの場合
            'ZIP圧縮してSDに戻す
            ZIP圧縮(stHDD_DB.FullPath, strFileName_HDD_temp, pPass)
        Else
            encryptFile(stHDD_DB.FullPath, strFileName_HDD_temp, pPass)
        End If

        '変換後の暗号化ファイルをＳＤに持っていく
        strFolder_SDKeep = System.IO.Path.Combine(stSD_DB.Dir, "当日投票前")
        strFileName_SD_Keep = System.IO.Path.Combine(strFolder_SDKeep, (stSD_DB.FileOnly & DatabaseOperateJet.SavingExt(True)))

        ' The 当日投票前 folder keeps only the first saved result. If no kept copy exists, the earlier
        ' encrypted file on the SD is moved there; otherwise that earlier file is deleted. Either
        ' way the SD temp name is freed for the Move below, since File.Move fails when the target
        ' already exists.
        If System.IO.File.Exists(strFileName_SD_Keep) = False Then
            My.Computer.FileSystem.CreateDirectory(strFolder_SDKeep)
            If System.IO.File.Exists(strFileName_SD_temp) = True Then
                System.IO.File.Move(strFileName_SD_temp, strFileName_SD_Keep)
            End If
        Else
            System.IO.File.Delete(strFileName_SD_temp)
        End If

        'ＳＤ上の元ファイルは削除する。
        System.IO.File.Delete(stSD_DB.FullPath)

        '暗号化ファイル(HDD)名をＳＤ上に出す。
        '変換前のファイル(ＳＤ)を削除して開放する。
        '暗号化ファイル(HDD)を削除
        System.IO.File.Move(strFileName_HDD_temp, strFileName_SD_temp)
        ' The plain HDD file is removed only after its encrypted form has been moved to the SD.
        System.IO.File.Delete(stHDD_DB.FullPath)

        bRet = True

        Return bRet
    End Function

    ''' <summary>
    ''' Splits a trimmed full path into parts. For D:\vote\main.mdb: Dir is D:\vote, File_Ext is
    ''' main.mdb, FileOnly is main, Ext is .mdb, Root is D:\ and Drive is D.
    ''' </summary>
    Private Structure FilePathInfo
        Private mFullPath As String
        Friend Sub New(ByVal pFullPath As String)
            mFullPath = pFullPath.Trim
        End Sub

        Friend ReadOnly Property FullPath() As String
            Get
                Return mFullPath
            End Get
        End Property

        Friend ReadOnly Property Drive() As String
            Get
                Dim strDrv As String = ""
                If FullPath.Trim <> "" Then
                    ' Drive is the first character only, and empty for a blank path.
                    strDrv = mFullPath.Substring(0, 1)
                End If
                Return strDrv
            End Get
        End Property

        Friend ReadOnly Property Root() As String
            Get
                Return System.IO.Path.GetPathRoot(mFullPath)
            End Get
        End Property

        Friend ReadOnly Property Dir() As String
            Get
                Return System.IO.Path.GetDirectoryName(mFullPath)
            End Get
        End Property

        Friend ReadOnly Property File_Ext() As String
            Get
                Return System.IO.Path.GetFileName(mFullPath)
            End Get
        End Property

        Friend ReadOnly Property FileOnly() As String
            Get
                Return System.IO.Path.GetFileNameWithoutExtension(mFullPath)
            End Get
        End Property

        Friend ReadOnly Property Ext() As String
            Get
                Return System.IO.Path.GetExtension(mFullPath)
            End Get
        End Property

    End Structure

    ''' <summary>
    ''' Packs one file into a password-protected zip at pPathZip with Shift-JIS entry names. It
    ''' reads the whole file into memory and shows save progress on pgb取込.
    ''' </summary>
    Private Sub ZIP圧縮(ByVal pPathFile As String, ByVal pPathZip As String, ByVal pPass As String)
        ' The entry name is the text after the last path separator, so the zip holds no folder part.
        Dim intPos As Integer = pPathFile.LastIndexOf(IO.Path.DirectorySeparatorChar)
        Dim strDir As String = pPathFile.Substring(1, intPos - 1)
        Dim strFileName As String = pPathFile.Substring(intPos + 1)

        Using pZip As New Ionic.Zip.ZipFile(System.Text.Encoding.GetEncoding("shift-jis"))
            Dim objZipProgress As New ZipProgress
            With objZipProgress
                .myZip = pZip
                .myProgressBar = Me.pgb取込
                .myProcessName = "暗号化"
                .StartSaveProgress()
            End With
            ' Always using the alternate encoding stores Japanese entry names in Shift-JIS.
            pZip.AlternateEncodingUsage = Ionic.Zip.ZipOption.Always
            pZip.CompressionLevel = Ionic.Zlib.CompressionLevel.BestCompression
            pZip.UseZip64WhenSaving = Ionic.Zip.Zip64Option.AsNecessary
            ' Skip makes the library pass over entries it cannot read instead of failing the save.
            pZip.ZipErrorAction = Ionic.Zip.ZipErrorAction.Skip
            pZip.Password = pPass
            '; 2008/8/29 マルチスレッド指定を追加した。
            pZip.ParallelDeflateThreshold = -1

            Dim mStrm As New System.IO.FileStream(pPathFile, IO.FileMode.Open, IO.FileAccess.Read)
            ' CInt limits the file to Integer range; a file over about 2 GB throws
            ' OverflowException here.
            Dim mSize As Integer = CInt(mStrm.Length)
            Dim mB(mSize - 1) As Byte
            Dim s As Integer = mStrm.Read(mB, 0, mSize)
            mStrm.Close()
            pZip.AddEntry(strFileName, mB)

            pZip.Save(pPathZip)
            With objZipProgress
                .EndSaveProgress()
            End With
        End Using
    End Sub

    Private Sub encryptFile(ByVal pPathFile As String, ByVal pPathEnc As String, ByVal pPass As String)
        ' Encrypts pPathFile into pPathEnc with the password, showing progress on the same bar
        ' that ZIP圧縮 uses.
        Dim objEncriptPrg As New EncriptPrg()
        objEncriptPrg.myProgressBar = pgb取込 'プログレスバーセット

        objEncriptPrg.EncryptFile(pPathFile, pPathEnc, pPass)
    End Sub

    ''' <summary>
    ''' DisConnect passes 0 for the first database, then 1 for MdbJetDouble. The path comes from the
    ''' connection string's DataSource; for example, C:\db\main.mdb gives ZipEnc C:\db\main with
    ''' SavingExt(True) as its extension.
    ''' </summary>
    Private Function getMdbPathInfo(ByVal pDB_MainSub As Integer) As stMdbPath

        Dim builder As System.Data.OleDb.OleDbConnectionStringBuilder
        builder = AppGlobal.DB.GetConnectionStringMdb(pDB_MainSub, False)

        Dim stMdbPath As New 接続解除.stMdbPath
        stMdbPath.Mdb = builder.DataSource
        stMdbPath.ZipEnc = System.IO.Path.ChangeExtension(stMdbPath.Mdb, DatabaseOperateJet.SavingExt(True))

        Return stMdbPath
    End Function
#End Region

End Class
