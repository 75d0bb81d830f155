' Pairs a display text with a string code for one combo box entry. An optional CodeShow string
' replaces the code in the visible label, while Code keeps the real value. Both constructors end
' in the five-argument one, which passes each value through the setters, so every string field
' holds an empty string instead of Nothing. Clone copies all five values the same way.
Option Compare Text
''' <summary>コンボボックスのコード管理用オブジェクト（文字列）</summary>
Partial Public Class CodeItemString

    Private Const DEFAULT_SEPARATE As String = " "

    Private mText As String
    Private mCode As String
    Private mCodeShow As String
    Private mTextWithCode As Boolean
    Private mSeparate As String

    Public Sub New(ByRef strText As String, ByRef strCode As String, ByRef strCodeShow As String, ByRef bolTextWithCode As Boolean, ByRef strSeparate As String)
        MyBase.New()

        Me.Text = strText
        Me.Code = strCode
        Me.CodeShow = strCodeShow
        Me.TextWithCode = bolTextWithCode
        Me.Separate = strSeparate

    End Sub

    ''' <summary>Without CodeShow: the item shows its code (when TextWithCode) or only its text.</summary>
    Public Sub New(Optional ByRef strText As String = "", Optional ByRef strCode As String = "", Optional ByRef bolTextWithCode As Boolean = False, Optional ByRef strSeparate As String = DEFAULT_SEPARATE)
        ' Passes an empty CodeShow, so ToString falls back to showing Code.
        Me.New(strText, strCode, String.Empty, bolTextWithCode, strSeparate)
    End Sub

    Public Property Code() As String
        Get
            Return mCode
        End Get
        Set(ByVal value As String)
            ' Each string setter stores Nothing as an empty string, so readers and ToString never
            ' meet Nothing in any string field.
            If value Is Nothing Then
                value = String.Empty
            End If
            mCode = value
        End Set
    End Property
    Public Property CodeShow() As String
        Get
            Return mCodeShow
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                value = String.Empty
            End If
            mCodeShow = value
        End Set
    End Property
    Public ReadOnly Property ItemText() As String
        Get
            Return ToString()
        End Get
    End Property
    Public Property Separate() As String
        Get
            Return mSeparate
        End Get
        Set(ByVal value As String)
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

    Public Function Clone() As CodeItemString

        Return New CodeItemString(Text, Code, CodeShow, TextWithCode, Separate)

    End Function

    Public Overrides Function ToString() As String

        If mTextWithCode Then
            ' With TextWithCode on, Code "A01", Separate "-" and Text "Tokyo" give "A01-Tokyo".
            ' Setting CodeShow to "01" gives "01-Tokyo", while Code still returns "A01".
            If String.IsNullOrEmpty(mCodeShow) Then
                Return mCode & mSeparate & mText
            Else
                Return mCodeShow & mSeparate & mText
            End If
        End If

        ' Without TextWithCode neither code nor CodeShow appears, and the label is only the text.
        Return mText

    End Function

End Class
