Option Compare Text
Option Strict On

Imports System.Security.Cryptography
Imports System.IO
Imports System.Text

''' <summary>
''' Encrypts and decrypts whole files with Rijndael, using a key and IV derived from a password.
''' Each operation reports its stages through the Progress event and reuses one
''' EncryptProgressEventArgs object throughout.
''' </summary>
Public Class Encryption
    ''' <summary>
    ''' Stored without a leading dot, so callers add the separator when building a file name.
    ''' </summary>
    Public Const FILE_EXT As String = "tlc"


    ''' <summary>
    ''' Raised at the Preparing, Started, throttled BytesRead and Completed stages. The same
    ''' EncryptProgressEventArgs instance is updated and passed each time, so a handler should copy
    ''' any values it wants to keep.
    ''' </summary>
    Public Event Progress(ByVal sender As Object, ByVal e As EncryptProgressEventArgs)
    ''' <summary>
    ''' DecryptFile2's result; it starts at Aborted and becomes Completed on success or
    ''' PasswordNotMatch on a CryptographicException.
    ''' </summary>
    Enum enmEndState
        Completed
        Canceled
        Aborted
        PasswordNotMatch
    End Enum

#Region " file en/de crypt "
    ''' <summary>
    ''' Streams sourceFile through a Rijndael encryptor into destFile, overwriting it, and returns
    ''' the number of plaintext bytes read. The encrypted file is longer because the final block is
    ''' padded. Any exception is rethrown, so Completed is raised and a value returned only on
    ''' success.
    ''' </summary>
    Public Function EncryptFile2(ByVal sourceFile As String, ByVal destFile As String, ByVal password As String) As Long

        Dim TotalBytesTransferred As Long = 0
        Dim encryptor As ICryptoTransform = Nothing
        Dim argsProg As New EncryptProgressEventArgs

        RaiseEventProgress_Preparing(argsProg, sourceFile, destFile)

        Try

            '暗号化に使用するマネージコードを指定
            logTime("Using rijndael ")
            Using rijndael As New RijndaelManaged

                'パスワードから共有キーと初期化ベクタを生成する
                Dim iv As Byte()
                Dim key As Byte() = Nothing
                iv = Nothing
                ' With the managed defaults, KeySize 256 and BlockSize 128 request a 32-byte key
                ' and a 16-byte IV. The same password always yields the same pair, which is what
                ' lets DecryptFile2 rebuild them.
                GenerateKeyFromPassword(password, rijndael.KeySize, key, rijndael.BlockSize, iv)

                '共有キーと初期化ベクタを設定
                rijndael.Key = key
                rijndael.IV = iv

                '対称暗号化オブジェクトを作成
                encryptor = rijndael.CreateEncryptor


                '書き込む出力ファイル名のファイルストリームを開く
                logTime("Using outFs ")
                Using outFs As New FileStream(destFile, FileMode.Create, FileAccess.Write)

                    '暗号化ストリームの設定
                    logTime("Using cryptStrm ")
                    ' The CryptoStream is nested inside outFs so that disposing it writes the
                    ' final padded block before the file stream closes; reversing these Using
                    ' blocks would cut off the output.
                    Using cryptStrm As New CryptoStream(outFs, encryptor, CryptoStreamMode.Write)


                        '読み込む入力ファイル名のファイルストリームを開く
                        logTime("Using inFs ")
                        Using inFs As New FileStream(sourceFile, FileMode.Open, FileAccess.Read)


                            logTime("start read")

                            ' TotalBytesToTransfer is the plaintext length here, so
                            ' BytesTransferred reaches it exactly when the loop ends.
                            RaiseEventProgress_Started(argsProg, inFs.Length)

                            'バッファの設定
                            Dim Buffer(1023) As Byte
                            Dim bytesRead As Integer

                            'ストリームから読み込み、暗号化して書き込む
                            Do
                                bytesRead = inFs.Read(Buffer, 0, Buffer.Length)

                                If bytesRead = 0 Then Exit Do

                                cryptStrm.Write(Buffer, 0, bytesRead)

                                TotalBytesTransferred += bytesRead
                                RaiseEventProgress_BytesRead(argsProg, TotalBytesTransferred)

                            Loop


                            logTime("end read")

                        End Using
                        logTime("end Using inFs")
                    End Using
                    logTime("end Using cryptStrm")
                End Using
                logTime("end Using outFs")
            End Using
            logTime("end Using rijndael")
        Catch ex As Exception
            Throw
        Finally
            ' encryptor is created inside the Using block and outlives it, so it is disposed here
            ' whether or not the copy succeeded.
            If encryptor IsNot Nothing Then
                logTime("start encryptor.Dispose")
                encryptor.Dispose()
                logTime("end encryptor.Dispose")
            End If
        End Try

        RaiseEventProgress_Completed(argsProg)


        Return TotalBytesTransferred

    End Function

    Private Shared Sub logTime(ByVal pLog As String)
    End Sub

    ''' <summary>
    ''' Reverses EncryptFile2 using the key and IV rebuilt from password. A wrong password normally
    ''' surfaces as a CryptographicException from bad padding on the last block, and it is returned
    ''' as PasswordNotMatch instead of thrown; other exceptions propagate.
    ''' </summary>
    Public Function DecryptFile2(ByVal sourceFile As String, ByVal destFile As String, ByVal password As String) As enmEndState

        Dim RtnVal As enmEndState = enmEndState.Aborted

        Dim TotalBytesTransferred As Long = 0
        Dim decryptor As ICryptoTransform = Nothing
        Dim argsProg As New EncryptProgressEventArgs

        ' The arguments are swapped relative to encryption, so DecryptedFile names the output and
        ' EncryptedFile names the input.
        RaiseEventProgress_Preparing(argsProg, destFile, sourceFile)

        Try

            '復号化に使用するマネージコードを指定
            Using rijndael As New RijndaelManaged

                'パスワードから共有キーと初期化ベクタを生成する
                Dim iv As Byte()
                Dim key As Byte() = Nothing
                iv = Nothing
                GenerateKeyFromPassword(password, rijndael.KeySize, key, rijndael.BlockSize, iv)

                '共有キーと初期化ベクタは暗号化時と一致している必要があります
                rijndael.Key = key
                rijndael.IV = iv

                '対称暗号復号オブジェクトを作成
                decryptor = rijndael.CreateDecryptor


                '読み込む入力ファイル名のファイルストリームを開く
                Using inFs As New FileStream(sourceFile, FileMode.Open, FileAccess.Read)


                    '暗号化ストリームを指定
                    Using cryptStrm As New CryptoStream(inFs, decryptor, CryptoStreamMode.Read)

                        '書き込む出力ファイル名のファイルストリームを開く
                        Using outFs As New FileStream(destFile, FileMode.Create, FileAccess.Write)

                            ' Uses the encrypted file's length, which includes padding, so
                            ' BytesTransferred ends 1 to 16 bytes below this total with the
                            ' default padding.
                            RaiseEventProgress_Started(argsProg, inFs.Length)

                            'バッファの設定
                            Dim Buffer(1023) As Byte
                            Dim bytesRead As Integer

                            'ストリームから読み込み、復号化して書き込む
                            Do
                                bytesRead = cryptStrm.Read(Buffer, 0, Buffer.Length)

                                If bytesRead = 0 Then Exit Do

                                outFs.Write(Buffer, 0, bytesRead)

                                TotalBytesTransferred += bytesRead
                                RaiseEventProgress_BytesRead(argsProg, TotalBytesTransferred)

                            Loop

                        End Using
                    End Using
                End Using
            End Using

            ' Reached only after every Using block has closed without an exception.
            RtnVal = enmEndState.Completed

        Catch ex As Exception
            If TypeOf ex Is CryptographicException Then
                RtnVal = enmEndState.PasswordNotMatch
            Else
                Throw
            End If
        Finally

            If decryptor IsNot Nothing Then
                logTime("start decryptor.Dispose")
                decryptor.Dispose()
                logTime("end decryptor.Dispose")
            End If

        End Try

        ' Completed is not raised for PasswordNotMatch, so listeners see Started with no matching
        ' Completed in that case.
        If RtnVal = enmEndState.Completed Then
            RaiseEventProgress_Completed(argsProg)
        End If

        Return RtnVal

    End Function

    Private Sub RaiseEventProgress_Preparing(ByRef pEventArgs As EncryptProgressEventArgs, _
                                                ByVal pDecryptedFile As String, _
                                                ByVal pEncryptedFile As String)
        With pEventArgs
            .EventType = EncriptionProgressEventType.Preparing
            .DecryptedFile = pDecryptedFile
            .EncryptedFile = pEncryptedFile
        End With
        RaiseEvent Progress(Me, pEventArgs)
    End Sub
    Private Sub RaiseEventProgress_Started(ByRef pEventArgs As EncryptProgressEventArgs, _
                                        ByVal pTotalBytesToTransfer As Long)
        With pEventArgs
            .EventType = EncriptionProgressEventType.Started
            .TotalBytesToTransfer = pTotalBytesToTransfer
        End With
        RaiseEvent Progress(Me, pEventArgs)
    End Sub
    Private Sub RaiseEventProgress_BytesRead(ByRef pEventArgs As EncryptProgressEventArgs, _
                                        ByVal pTotalBytesTransferred As Long)
        With pEventArgs
            .EventType = EncriptionProgressEventType.BytesRead
            .BytesTransferred = pTotalBytesTransferred
        End With
        ' Events are throttled to running totals that are exact multiples of 2,097,152 bytes. With
        ' full 1024-byte reads that is every 2048th read, but one short read shifts all later
        ' totals off those multiples and stops further BytesRead events.
        If pTotalBytesTransferred Mod (1024 * 1024 * 2) = 0 Then
            RaiseEvent Progress(Me, pEventArgs)
        End If
    End Sub
    Private Sub RaiseEventProgress_Completed(ByRef pEventArgs As EncryptProgressEventArgs)
        pEventArgs.EventType = EncriptionProgressEventType.Completed
        RaiseEvent Progress(Me, pEventArgs)
    End Sub

#End Region  ' file en/de crypt

#Region " key generate "


    ''' <summary>
    ''' パスワードから共有キーと初期化ベクタを生成する
    ''' </summary>
    ''' <param name="password">基となるパスワード</param>
    ''' <param name="keySize">共有キーのサイズ(ビット)</param>
    ''' <param name="key">作成された共有キー</param>
    ''' <param name="blockSize">初期化ベクタのサイズ(ビット)</param>
    ''' <param name="iv">作成された初期化ベクタ</param>
    ''' <remarks></remarks>
    Private Shared Sub GenerateKeyFromPassword(ByVal password As String, _
                                        ByVal keySize As Integer, ByRef key As Byte(), _
                                        ByVal blockSize As Integer, ByRef iv As Byte())

        Dim rfc As Rfc2898DeriveBytes
        ' The salt is a fixed string, so the derived bytes depend on the password alone; changing
        ' it would make previously encrypted files undecryptable.
        Dim salt As Byte() = Encoding.UTF8.GetBytes("サクラホームズ")
        rfc = New Rfc2898DeriveBytes(password, salt)


        ' Encryption and decryption both derive through this method, so they share this iteration
        ' count; changing it alters every derived key and IV.
        rfc.IterationCount = 1000


        '共有キーと初期化ベクタを生成する
        key = rfc.GetBytes(keySize \ 8)
        ' Successive GetBytes calls continue the same derived stream, so the IV is the bytes that
        ' follow the key. Swapping these two calls would change both values.
        iv = rfc.GetBytes(blockSize \ 8)
    End Sub
#End Region


End Class
