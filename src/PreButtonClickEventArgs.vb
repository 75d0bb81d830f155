' Carries a button's text, a perform-click flag and an optional key event to handlers that run
' before a button click.
Imports System.Windows.Forms

Public Class PreButtonClickEventArgs : Inherits EventArgs

    ''' <summary>
    ''' ByRef matters only during the call; the fields keep the values seen at construction, so
    ''' later changes to the caller's variables are not reflected.
    ''' </summary>
    Public Sub New(ByRef strButtonText As String, ByRef bolPerformClick As Boolean, ByRef evtKey As KeyEventArgs)
        mButtonText = strButtonText
        mIsPerformClick = bolPerformClick
        mKeyEvent = evtKey
    End Sub
    Private mButtonText As String
    Public ReadOnly Property ButtonText() As String
        Get
            Return mButtonText
        End Get
    End Property

    Private mKeyEvent As KeyEventArgs
    Public ReadOnly Property KeyEvent() As KeyEventArgs
        Get
            Return mKeyEvent
        End Get
    End Property

    Public ReadOnly Property IsKeyEvent() As Boolean
        Get
            ' True only when a key event was supplied and the perform-click flag was set.
            Return mKeyEvent IsNot Nothing AndAlso mIsPerformClick = True
        End Get
    End Property

    Private mIsPerformClick As Boolean
    Public ReadOnly Property IsPerformClick() As Boolean
        Get
            Return mIsPerformClick
        End Get
    End Property
End Class
