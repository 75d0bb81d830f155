Imports System.Data.OleDb

Public Class EncriptPrg
    'プログレスバー表示イベント等、暗号を行うためのロジック

    Friend myProgressBar As ProgressBar
    Friend myProgressLabelMsg As Label
    Friend myProgressLabelBytes As Label
    Friend myProcessName As String

    'ZipProgress.vb から、　表示ロジックを使う
    Private mZipProgress As ZipProgress

    '
    ' Encryption.EncryptFile メソッドで暗号、　　　Encryption.DecryptFile メソッドで暗号解除。
    '
    ' Encryption.Progress イベントで、　処理過程の状況
    ' EventType プロパティで　Preparing, Started, BytesRead, Completed　の状況を判断する。
    ' ZipProgress.VB　のメソッド　UpdateProgress(), ShowProgressMessage() を使って、　プログレスバーにも狀況を表示
    '
    Private WithEvents mEnc As Encryption

    ''' <summary>
    ''' ファイルを暗号化、　もし、　暗号化したファイルが存在する場合は、　削除してから　書き込みを行う = 上書き、\
    ''' </summary>
    ''' <param name="pPathFile">暗号化するファイル</param>
    ''' <param name="pPathEnc">出来上がった暗号化されたファイル。　存在する場合は、　実行ファイルにより、　削除されるので注意</param>
    ''' <param name="pPass">暗号解除時に要求されるパスワード。　暗号化ファイルが実行時にパラメータファイルのパスワードと一致しないと実行されない仕組み</param>
    ''' <remarks></remarks>
    Friend Sub EncryptFile(pPathFile As String, pPathEnc As String, pPass As String)
        ' Create this before mEnc, because mEnc_Progress writes through it while EncryptFile2
        ' runs.
        mZipProgress = New ZipProgress

        ' The messages are built from this class's own myProcessName, so set it before calling.
        mZipProgress.myProgressBar = myProgressBar
        mZipProgress.myProgressLabelMsg = myProgressLabelMsg
        mZipProgress.myProgressLabelBytes = myProgressLabelBytes

        ' Assigning the WithEvents field attaches mEnc_Progress to this new instance.
        mEnc = New Encryption

        mEnc.EncryptFile2(pPathFile, pPathEnc, pPass)
    End Sub

    ''' <summary>
    ''' 暗号化されたファイルを暗号解除して、　通常のZipファイル：投票履歴管理＿データ####.ZIPに戻す
    ''' </summary>
    ''' <param name="pPathEnc">暗号中のファイル</param>
    ''' <param name="pPathDec">暗号解除された、　通常のZipファイル。</param>
    ''' <param name="pPass">暗号解除に必要なパスワード。　暗号化ファイルが実行時にパラメータファイルのパスワードと一致しないと実行されない仕組み</param>
    ''' <returns>比較しても、　enmEndState.End 以外なら、　パスワードの違いによる暗号解除の失敗を意味する。</returns>
    ''' <remarks></remarks>
    Friend Function DecryptFile(pPathEnc As String, pPathDec As String, pPass As String) As Encryption.enmEndState
        mZipProgress = New ZipProgress

        mZipProgress.myProgressBar = myProgressBar
        mZipProgress.myProgressLabelMsg = myProgressLabelMsg
        mZipProgress.myProgressLabelBytes = myProgressLabelBytes
        mZipProgress.myProcessName = myProcessName

        mEnc = New Encryption

        Return mEnc.DecryptFile2(pPathEnc, pPathDec, pPass)
    End Function

    ''' <summary>
    ''' Encryption.Progress イベントで、　処理過程の状況：Preparing, Started, BytesRead, Completed　の時 →プログレスバーに表示）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mEnc_Progress(sender As Object, e As EncryptProgressEventArgs) Handles mEnc.Progress
        Select Case e.EventType
            ' Preparing and Started both show the same in-progress message.
            Case EncriptionProgressEventType.Preparing, EncriptionProgressEventType.Started
                mZipProgress.ShowProgressMessage(myProcessName & "中です。")

            Case EncriptionProgressEventType.BytesRead
                mZipProgress.UpdateProgress(e.TotalBytesToTransfer, e.BytesTransferred)

            Case EncriptionProgressEventType.Completed
                ' The bar is updated once more so it shows the final byte count before the done
                ' message.
                mZipProgress.UpdateProgress(e.TotalBytesToTransfer, e.BytesTransferred)
                mZipProgress.ShowProgressMessage(myProcessName & "が終わりました。")
        End Select
    End Sub
End Class
