Option Compare Text

''' <summary>一般的なエラー(呼び出し条件の不正など)</summary>
Public Class ExceptionCommon
    Inherits MessageDialogErrorException

    ''' <summary>
    ''' Message-only overload; ExceptionDbConnect and ExceptionDbSelect lack one, so they are always
    ''' built with a cause argument.
    ''' </summary>
    Public Sub New(ByVal strMessage As String)
        MyBase.New(strMessage)
    End Sub

    Public Sub New(ByVal strMessage As String, ByVal expError As System.Exception)
        MyBase.New(strMessage, expError)
    End Sub

    ''' <summary>
    ''' Passes the SQL text that was running to the base class along with the message and cause.
    ''' </summary>
    Public Sub New(ByVal strMessage As String, ByVal expError As System.Exception, ByVal strSQL As String)
        MyBase.New(strMessage, expError, strSQL)
    End Sub

    ''' <summary>
    ''' Each class in this file differs from the base only by its constructors and the kind returned
    ''' here.
    ''' </summary>
    Public Overrides ReadOnly Property ActionKind() As ErrorActionKind
        Get
            Return ErrorActionKind.COMMON
        End Get
    End Property
End Class

''' <summary>データベース接続時のエラー</summary>
Public Class ExceptionDbConnect
    Inherits MessageDialogErrorException

    ''' <summary>
    ''' Connect errors can be built only from a message and a cause; no SQL overload exists.
    ''' </summary>
    Public Sub New(ByVal strMessage As String, ByVal expError As System.Exception)
        MyBase.New(strMessage, expError)
    End Sub

    Public Overrides ReadOnly Property ActionKind() As ErrorActionKind
        Get
            Return ErrorActionKind.DB_CONNECT
        End Get
    End Property
End Class

''' <summary>データ取得時のエラー</summary>
Public Class ExceptionDbSelect
    Inherits MessageDialogErrorException

    ''' <summary>
    ''' SetDeputyNameList wraps any other exception it catches with this overload, so that its retry
    ''' check can read DatabaseIndex.
    ''' </summary>
    Public Sub New(ByVal strMessage As String, ByVal expError As System.Exception)
        MyBase.New(strMessage, expError)
    End Sub

    Public Sub New(ByVal strMessage As String, ByVal expError As System.Exception, ByVal strSQL As String)
        MyBase.New(strMessage, expError, strSQL)
    End Sub

    Public Overrides ReadOnly Property ActionKind() As ErrorActionKind
        Get
            Return ErrorActionKind.DB_SELECT
        End Get
    End Property
End Class

''' <summary>データ更新時のエラー</summary>
Public Class ExceptionDbUpdate
    Inherits MessageDialogErrorException

    ''' <summary>
    ''' Unlike ExceptionDbSelect, an update error can be raised from a message alone, with no cause.
    ''' </summary>
    Public Sub New(ByVal strMessage As String)
        MyBase.New(strMessage)
    End Sub

    Public Sub New(ByVal strMessage As String, ByVal expError As System.Exception)
        MyBase.New(strMessage, expError)
    End Sub

    Public Sub New(ByVal strMessage As String, ByVal expError As System.Exception, ByVal strSQL As String)
        MyBase.New(strMessage, expError, strSQL)
    End Sub

    Public Overrides ReadOnly Property ActionKind() As ErrorActionKind
        Get
            Return ErrorActionKind.DB_UPDATE
        End Get
    End Property
End Class
