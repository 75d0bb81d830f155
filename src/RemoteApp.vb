' Finds the client machine name of the current remote desktop session. GetRemoteName calls DoDos,
' which runs a hidden session query for the current user through the command interpreter and
' returns its output. GetRemoteName then takes the id column after the ">" marker and reads
' CLIENTNAME under that id in the volatile environment registry key. If either step throws, an
' error box is shown and an empty string is returned.
Option Compare Text

Imports Microsoft.Win32

Public Class RemoteApp

  Private Const REGISTRY_VOLATILE_ENVIRONMENT As String = "HKEY_CURRENT_USER\Volatile Environment"


  Private Const CONST_CLIENTNAME As String = "CLIENTNAME"

  Private Const CONST_COMMAND_32 As String = "qwinsta %username%"
  Private Const CONST_COMMAND_64 As String = "query session %username%"

  Private Enum EnumSessionId
    sessionname
    username
    id
    state
    kind
    device
  End Enum

  Public Function GetRemoteName() As String
    Dim remotename As String = String.Empty
    Dim str As String
    Try
      str = DoDos()
    Catch ex As Exception
      MessageBox.Show("【セッションID の取得】に失敗しました。", "システムエラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
      Return remotename
    End Try

    ' Mid is 1-based, so IndexOf plus 2 starts just past the ">" marker.
    str = Mid(str, str.IndexOf(">") + 2)
    ' Each pass shortens runs of padding spaces so that Split yields one field per column.
    For i = 0 To 5
      str = str.Replace("  ", " ")
    Next

    Dim ret() As String = str.Split(Char.Parse(" "))
    If ret.Count < 2 Then Return remotename

    Try
      remotename = DirectCast(Registry.GetValue(System.IO.Path.Combine(REGISTRY_VOLATILE_ENVIRONMENT, ret(EnumSessionId.id)), CONST_CLIENTNAME, "default"), String)
    Catch ex As Exception
      MessageBox.Show("【リモート端末名の取得】に失敗しました。", "システムエラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
      Return remotename
    End Try

    Return remotename
  End Function

  Private Function DoDos() As String
    Dim command As String
    ' A 4-byte pointer means a 32-bit process, which uses qwinsta.
    If IntPtr.Size = 4 Then
      command = CONST_COMMAND_32
    Else
      command = CONST_COMMAND_64
    End If

    Dim result As String
    With New Process
      '--- ExistingProcess で、リダイレクトする場合は、必ず下記のように Fileneme に [cmd.exe] か [command.com] をする必要がある。
      .StartInfo.FileName = System.Environment.GetEnvironmentVariable("ComSpec")
      '--- UseShellExecute を False にしないとリダイレクトなどの設定が無視される。
      .StartInfo.UseShellExecute = False
      '--- リダイレクトを有効にする。既定値は False 
      .StartInfo.RedirectStandardOutput = True
      .StartInfo.RedirectStandardInput = False
      .StartInfo.CreateNoWindow = True
      '--- FileName が [cmd.exe] や [command.com] の場合は、実行するプログラム名は Arguments に指定する。
      .StartInfo.Arguments = "/c " & command

      .Start()
      ' Output is read to the end before WaitForExit, so a full pipe cannot stall the child.
      result = .StandardOutput.ReadToEnd()
      .WaitForExit()
      .Close()
    End With


    Return result
  End Function

End Class
