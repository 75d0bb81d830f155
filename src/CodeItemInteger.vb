' Holds a display text and an integer code for one combo box entry, and builds the label a list
' shows from them through ToString. The constructor sends every argument through the property
' setters, so their clamping and Nothing handling also apply to initial values. Clone reads the
' properties back and passes them to the constructor to make a separate item with the same values.
Option Compare Text
''' <summary>コンボボックスのコード管理用オブジェクト（数字）</summary>
Public Class CodeItemInteger

    Private Const DEFAULT_SEPARATE As String = " "

    Private mText As String
    Private mCode As Integer
    Private mTextWithCode As Boolean
    Private mSeparate As String
    Private mPlace As Integer

    Public Sub New(Optional ByRef strText As String = "", Optional ByRef intCode As Integer = 0, Optional ByRef bolTextWithCode As Boolean = False, Optional ByRef strSeparate As String = DEFAULT_SEPARATE, Optional ByRef intPlace As Integer = 0)
        MyBase.New()

        Me.Text = strText
        Me.Code = intCode
        Me.TextWithCode = bolTextWithCode
        Me.Separate = strSeparate
        Me.Place = intPlace

    End Sub

    Public Property Code() As Integer
        Get
            Return mCode
        End Get
        Set(ByVal value As Integer)
            mCode = value
        End Set
    End Property
    Public ReadOnly Property ItemText() As String
        Get
            Return ToString()
        End Get
    End Property
    Public Property Place() As Integer
        Get
            Return mPlace
        End Get
        Set(ByVal value As Integer)
            ' String.PadLeft throws for a negative width, so a negative place count is clamped to
            ' 0, which means no padding at all.
            If value < 0 Then
                value = 0
            End If
            mPlace = value
        End Set
    End Property
    Public Property Separate() As String
        Get
            Return mSeparate
        End Get
        Set(ByVal value As String)
            ' Nothing is stored as an empty string, so ToString can concatenate the separator and
            ' text without checks.
            If value Is Nothing Then
                value = String.Empty
            End If
            mSeparate = value
        End Set
    End Property
    Public Property Text() As String
        Get
            Return mText
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                value = String.Empty
            End If
            mText = value
        End Set
    End Property
    Public Property TextWithCode() As Boolean
        Get
            Return mTextWithCode
        End Get
        Set(ByVal value As Boolean)
            mTextWithCode = value
        End Set
    End Property

    Public Function Clone() As CodeItemInteger

        Return New CodeItemInteger(Text, Code, TextWithCode, Separate, Place)

    End Function

    Public Overrides Function ToString() As String

        If mTextWithCode Then
            ' The code is zero-padded to Place characters but never cut. Code 7, Place 3, Separate
            ' " " and Text "Apple" give "007 Apple", while Code 1234 with Place 2 stays "1234
            ' Apple".
            Return Me.mCode.ToString.PadLeft(mPlace, "0"c) & mSeparate & mText
        End If

        ' Without TextWithCode the code and separator are left out and the label is only the text.
        Return mText

    End Function

End Class
