' Option Compare Text makes every = between strings in this class a text comparison, which ignores
' letter case. A sex field shows the name from the master list while unfocused and its code while
' focused. OnGotFocus turns a name into a code, and ActionLostFocus turns a code back into a name.
' Text that matches no entry stays unchanged. IsInputValid accepts a blank box, a code or a name,
' and passes the matching code back through its argument.
Option Compare Text
Option Strict On
Option Explicit On
''' <summary>
''' 性別用テキストボックス
''' </summary>
''' <remarks></remarks>
Public Class ControlBasisTextboxSex
    Inherits ControlBasisTextbox

#Region " Member Constant Area "
    ''' <summary>男性コード</summary>
    ''' <remarks></remarks>
    Private Const SEX_CODE_M As Integer = 1
    ''' <summary>女性コード</summary>
    Private Const SEX_CODE_F As Integer = 2

    ''' <summary>男性名</summary>
    Private Const SEX_NAME_M As String = "男"
    ''' <summary>女性名</summary>
    Private Const SEX_NAME_F As String = "女"
#End Region

#Region " Member Variables "
    ''' <summary>性別マスタ</summary>
    Public Mst性別() As CodeItemInteger
#End Region

#Region " Constructor Area "
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        MyBase.New()

        Me.ImeMode = Windows.Forms.ImeMode.Off
        ' One character holds either a one-digit code or a one-character name.
        Me.MaxLength = 1

        ' Two entries built from the male and female name and code constants. The array is public,
        ' so callers can replace the list.
        ReDim Mst性別(1)
        Mst性別(0) = New CodeItemInteger(SEX_NAME_M, SEX_CODE_M)
        Mst性別(1) = New CodeItemInteger(SEX_NAME_F, SEX_CODE_F)
    End Sub
#End Region

    ''' <summary>性別コード入力不正確認</summary>
    Public Function IsInputValid(ByRef strCode As String) As Boolean
        Dim iErrorCode As Integer = Integer.MinValue

        Dim iResult As Boolean = False

        Dim strInput As String = Me.Text

        If strInput Is Nothing Then
            strInput = String.Empty
        End If

        strInput = strInput.Trim

        If strInput.Length < 1 Then
            ' A blank box counts as valid, and strCode is left untouched.
            iResult = True
        Else
            Dim kbn As CodeItemInteger
            For Each kbn In Mst性別
                With kbn
                    ' Either form is accepted. For example, Text 女 or 2 both match the second
                    ' entry, setting strCode to 2 and returning True. Text 3 matches nothing and
                    ' returns False.
                    If strInput = .Code.ToString OrElse strInput = .Text Then
                        strCode = .Code.ToString
                        iResult = True
                        Exit For
                    End If
                End With
            Next
        End If

        Return iResult
    End Function

    ''' <summary>
    ''' フォーカスアウト時処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ActionLostFocus()
        Dim strInput As String = Nothing
        If Me.ReadOnly = False Then
            strInput = Me.Text.Trim
            If strInput.Length < 1 Then strInput = Nothing
        End If

        If strInput Is Nothing Then
            Exit Sub
        End If

        ' Only non-blank text of an editable box is rewritten, turning a code like 1 into its
        ' name.
        Me.Text = ActionSexControlLostFocus(strInput)
    End Sub
#Region " 性別コントロールのイベント共通処理 "
    ''' <summary>
    ''' 性別コントロールのフォーカスが外れた時の処理
    ''' </summary>
    ''' <param name="strInput">入力文字列（性別コードを前提とする）</param>
    ''' <returns>性別名</returns>
    ''' <remarks></remarks>
    Private Function ActionSexControlLostFocus(ByRef strInput As String) As String
        If strInput Is Nothing Then Return strInput
        If strInput.Length < 1 Then Return strInput

        ' The input is the default result, so an unmatched value is returned as it was typed.
        ActionSexControlLostFocus = strInput

        Dim blnFound As Boolean = False

        Dim kbn As CodeItemInteger
        For Each kbn In Mst性別
            With kbn
                If strInput = .Code.ToString Then
                    ActionSexControlLostFocus = .Text
                    Exit For
                End If
            End With
        Next
    End Function

    ''' <summary>
    ''' 性別コントロールのフォーカスが来た時の処理
    ''' </summary>
    ''' <param name="strInput">入力文字列（性別名を前提とする）</param>
    ''' <returns>性別コード</returns>
    ''' <remarks></remarks>
    Private Function ActionSexControlGotFocus(ByRef strInput As String) As String
        If strInput Is Nothing Then Return strInput
        If strInput.Length < 1 Then Return strInput

        ' The input is the default result. Only an exact name match is swapped for the code, so a
        ' code already in the box stays as it is.
        ActionSexControlGotFocus = strInput

        Dim kbn As CodeItemInteger
        For Each kbn In Mst性別
            With kbn
                If strInput = .Text Then
                    ActionSexControlGotFocus = .Code.ToString
                    Exit For
                End If
            End With
        Next
    End Function
#End Region

    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        Dim strInput As String = Nothing
        If Me.ReadOnly = False Then
            strInput = Me.Text.Trim
            If strInput.Length < 1 Then strInput = Nothing
        End If

        If strInput Is Nothing Then
            MyBase.OnGotFocus(e)
            Exit Sub
        End If

        ' The code replaces the name before the base handler runs, so select-all and colouring
        ' apply to the code.
        Me.Text = ActionSexControlGotFocus(strInput)

        MyBase.OnGotFocus(e)
    End Sub


    Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
        ' Runs the code-to-name swap before the base handler restores the normal colours.
        ActionLostFocus()
        MyBase.OnLostFocus(e)
    End Sub
End Class
