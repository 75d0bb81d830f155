''' <summary>
''' Keeps application-wide state in Shared fields: login and background references, one instance
''' each of the database, format, setting, user, message and election objects created when the class
''' loads, and a list of strings for automatic execution. Every caller therefore sees the same
''' objects.
''' </summary>
Public Class AppGlobal
    Public Const TEXT_CRLF As String = "↓"

    Public Shared RunDebug As Boolean = False '本番用をコメントにする

    Public Shared LoginRef As Login = Nothing
    Public Shared BackRef As Background = Nothing

    Public Shared DB As Database = New Database()
    Public Shared Format As FormatValue = New FormatValue()
    Public Shared System As SystemSetting = New SystemSetting()
    Public Shared Terminal As TerminalSetting = New TerminalSetting()
    Public Shared User As UserAccount = New UserAccount()
    Public Shared Msg As MessageSetting = New MessageSetting()
    Public Shared Election As ElectionInformation = New ElectionInformation()
    Public Shared Elector As ElectorCount = New ElectorCount()

    Public Shared AutoExecInfo As List(Of String) = New List(Of String)()

    ''' <summary>
    ''' システム・期日前初期表示切り替え
    ''' </summary>
    Public Shared ReadOnly Property SystemModeBefore() As Boolean
        Get
            Dim res As Boolean = True
            ' A resource value that does not parse as a Boolean gives False, not the starting
            ' True.
            If (Boolean.TryParse(My.Resources.SystemBefore, res) = False) Then
                res = False
            End If
            Return res
        End Get
    End Property
End Class
