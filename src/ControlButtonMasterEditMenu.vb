' A menu button whose caption is built from a numeric code and a name, and which sorts by that
' code. Setting ItemCode or ItemName rebuilds the base caption through getItemText, which formats
' the code through getItemTextCode. The shadowed Text returns the same composed string and ignores
' assignments. The Sql* properties only store trimmed strings for other code to read.
Imports System.Windows.Forms

''' <summary>マスタ編集系メニューボタン</summary>
Public Class ControlButtonMasterEditMenu : Inherits ControlBasisButton : Implements IComparable

    ''' <summary>
    ''' Stored and returned by DefaultEnabled; nothing in this class reads it.
    ''' </summary>
    Private mDefaultEnabled As Boolean = False
    ''' <summary>コードの元となる値</summary>
    Private mItemCode As Integer = Integer.MinValue
    ''' <summary>表示名の元となる値</summary>
    Private mItemName As String = String.Empty

    ''' <summary>データベース項目 選択元テーブル ID</summary>
    Private mSqlMasterID As String = String.Empty
    ''' <summary>データベース項目 選択元テーブル 説明等</summary>
    Private mSqlMasterName As String = String.Empty
    ''' <summary>SQL表示順序指定項目</summary>
    Private mSqlOrderField As String = String.Empty

#Region "クライアント向けプロバティー"
    Public Property DefaultEnabled() As Boolean
        Get
            Return mDefaultEnabled
        End Get
        Set(ByVal value As Boolean)
            mDefaultEnabled = value
        End Set
    End Property
    ''' <summary>コード</summary>
    Public Property ItemCode() As Integer
        Get
            Return mItemCode
        End Get
        Set(ByVal value As Integer)
            ' The caption is rebuilt only when the code actually changes.
            If mItemCode <> value Then
                mItemCode = value
                MyBase.Text = getItemText()
            End If
        End Set
    End Property
    ''' <summary>コード表示</summary>
    Public ReadOnly Property ItemCodeText() As String
        Get
            Return getItemTextCode()
        End Get
    End Property
    ''' <summary>表示名</summary>
    Public Property ItemName() As String
        Get
            Return mItemName
        End Get
        Set(ByVal value As String)
            ' A Nothing value compares unequal here, so it is stored and the caption is rebuilt.
            If Not mItemName.Equals(value) Then
                mItemName = value
                MyBase.Text = getItemText()
            End If
        End Set
    End Property

    ''' <summary>データベース項目 選択元テーブル ID</summary>
    Public Property SqlMasterID() As String
        Get
            Return mSqlMasterID
        End Get
        Set(ByVal value As String)
            mSqlMasterID = value.Trim
        End Set
    End Property
    ''' <summary>データベース項目 選択元テーブル 説明等</summary>
    Public Property SqlMasterName() As String
        Get
            Return mSqlMasterName
        End Get
        Set(ByVal value As String)
            mSqlMasterName = value.Trim
        End Set
    End Property
    ''' <summary>SQL表示順序指定項目</summary>
    Public Property SqlOrderField() As String
        Get
            Return mSqlOrderField
        End Get
        Set(ByVal value As String)
            mSqlOrderField = value.Trim
        End Set
    End Property

    ''' <summary>MyBase.Text非表示化</summary>
    Public Shadows Property Text() As String
        Get
            ' The setter is empty, so the caption can only come from ItemCode and ItemName.
            Return getItemText()
        End Get
        Set(ByVal value As String)
        End Set
    End Property
#End Region
#Region "ソート関連"
    ''' <summary>ソート比較メソッド</summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        ' Any other kind of object compares as equal (0), so it keeps no order relative to these
        ' buttons.
        If TypeOf (obj) Is ControlButtonMasterEditMenu Then
            Return Me.mItemCode.CompareTo(CType(obj, ControlButtonMasterEditMenu).ItemCode)
        Else
            Return 0
        End If
    End Function
#End Region

    ''' <summary>
    ''' The code part and the name are joined by one space only when both are non-empty; for
    ''' example, 1203 and "Foo" give "【12－03】 Foo", and a negative code with "Foo" gives just "Foo".
    ''' </summary>
    Private Function getItemText() As String
        Dim ans As String = Me.getItemTextCode()
        If (Not (String.IsNullOrEmpty(Me.mItemName))) Then
            If (Not (String.IsNullOrEmpty(ans))) Then
                ans &= " "
            End If
            ans &= Me.mItemName
        End If
        Return ans
    End Function

    Private Function getItemTextCode() As String
        ' The hundreds go before the dash and the last two digits are zero-padded; for example,
        ' 1203 gives "【12－03】" and 5 gives "【0－05】".
        If (Me.mItemCode >= 0) Then
            Return ("【" & (Me.mItemCode \ 100).ToString _
                        & "－" & (Me.mItemCode Mod 100).ToString.PadLeft(2, "0"c) _
                        & "】")
        Else
            Return String.Empty
        End If
    End Function

End Class
