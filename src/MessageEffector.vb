' Shared helpers play a sound chosen by SoundKind and pass a background flash request on to
' AppGlobal.BackRef.
Option Compare Text

''' <summary>ユーザーに提示するメッセージ時に行う「効果」関数を定義する</summary>
Public Class MessageEffector

    Public Shared Sub PlaySound(ByRef intKind As SoundKind, ByRef strLocation As String)
        Dim sndPlayer As System.Media.SoundPlayer = Nothing

        Try
            ' Kinds not listed play nothing; any exception, such as an unreadable CUSTOM file at
            ' strLocation, is swallowed, and the player is disposed in Finally.
            Select Case intKind
                Case SoundKind.CONSOLE_BEEP
                    Console.Beep()

                Case SoundKind.SYSTEM_BEEP
                    System.Media.SystemSounds.Beep.Play()

                Case SoundKind.SYSTEM_EXCLAMATION
                    System.Media.SystemSounds.Exclamation.Play()

                Case SoundKind.SYSTEM_ASTERISK
                    System.Media.SystemSounds.Asterisk.Play()

                Case SoundKind.SYSTEM_QUESTION
                    System.Media.SystemSounds.Question.Play()

                Case SoundKind.SYSTEM_HAND
                    System.Media.SystemSounds.Hand.Play()

                Case SoundKind.CUSTOM
                    sndPlayer = New System.Media.SoundPlayer(strLocation)
                    sndPlayer.Play()

            End Select

        Catch exError As Exception

        Finally
            If (sndPlayer Is Nothing) = False Then
                sndPlayer.Dispose()
                sndPlayer = Nothing
            End If

        End Try
    End Sub

    Public Shared Sub BackFlash(ByRef bytCount As System.Byte, ByRef intTime As System.Int16, ByRef intColor1 As System.Int32, ByRef intColor2 As System.Int32, ByRef bolForce As System.Boolean)
        ' A negative time, a missing BackRef, or a hidden BackRef without bolForce returns without
        ' flashing.
        If bytCount < 0 Or intTime < 0 Then Exit Sub
        If AppGlobal.BackRef Is Nothing Then Exit Sub
        If bolForce = False And AppGlobal.BackRef.Visible = False Then Exit Sub

        AppGlobal.BackRef.BackFlash(bytCount, intTime, intColor1, intColor2, bolForce)
    End Sub

End Class
