' Stand-in for System.Data.OleDb (Jet 4.0 provider): OleDbException, OleDbError and OleDbErrorCollection.
' JetSql.Failure makes them from SQLite's errors; a lock held by another connection comes as Jet's lock codes in
' Errors(0).NativeError, which the callers retry on, and Jet's error number is in Errors(0).SQLState.
Namespace Global.System.Data.OleDb

    <Serializable>
    Public NotInheritable Class OleDbException
        Inherits Common.DbException

        Private ReadOnly mErrors As OleDbErrorCollection

        Friend Sub New(message As String, nativeError As Integer, sqlState As String)
            ' Every exception here has the same ErrorCode and exactly one error, while the real
            ' provider passes its own HRESULT and may report several errors.
            MyBase.New(message, &H80004005)
            mErrors = New OleDbErrorCollection(New OleDbError(message, nativeError, sqlState))
        End Sub

        Public ReadOnly Property Errors As OleDbErrorCollection
            Get
                Return mErrors
            End Get
        End Property

        Public Overrides Property Source As String
            Get
                Return OleDbError.Engine
            End Get
            Set(value As String)
            End Set
        End Property

    End Class

    <Serializable>
    Public NotInheritable Class OleDbError
        Friend Const Engine As String = "Microsoft JET Database Engine"
        Private ReadOnly mMessage As String
        Private ReadOnly mNative As Integer
        Private ReadOnly mState As String

        Friend Sub New(message As String, nativeError As Integer, sqlState As String)
            mMessage = message : mNative = nativeError : mState = sqlState
        End Sub

        Public ReadOnly Property Message As String
            Get
                Return mMessage
            End Get
        End Property

        Public ReadOnly Property NativeError As Integer
            Get
                Return mNative
            End Get
        End Property

        Public ReadOnly Property Source As String
            Get
                Return Engine
            End Get
        End Property

        ' Jet's error number (3022, 3218, 3343 ...).
        Public ReadOnly Property SQLState As String
            Get
                Return mState
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return mMessage
        End Function
    End Class

    <Serializable>
    Public NotInheritable Class OleDbErrorCollection
        Implements ICollection

        Private ReadOnly mItems As OleDbError()

        Friend Sub New(ParamArray items As OleDbError())
            mItems = items
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As OleDbError
            Get
                Return mItems(index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer Implements ICollection.Count
            Get
                Return mItems.Length
            End Get
        End Property

        Public Sub CopyTo(array As Array, index As Integer) Implements ICollection.CopyTo
            mItems.CopyTo(array, index)
        End Sub

        Private ReadOnly Property IsSynchronized As Boolean Implements ICollection.IsSynchronized
            Get
                Return False
            End Get
        End Property

        Private ReadOnly Property SyncRoot As Object Implements ICollection.SyncRoot
            Get
                Return Me
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mItems.GetEnumerator()
        End Function
    End Class

End Namespace
