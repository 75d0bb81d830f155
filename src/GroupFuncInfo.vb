' Holds a code name and a display name for one group function and derives further names from them
' by fixed prefixes. For CodeName "kUkebetsuState", ChName is "ch_kUkebetsuState" and LpName is
' "lp_kUkebetsuState". FieldName instead puts "R" in front of the display name. Both names are set
' once in the constructor and are read-only afterwards.
Option Compare Text
Public Class GroupFuncInfo

    Public Sub New(ByVal CodeName As String, ByVal ShowingName As String)
        MyBase.New()
        _CodeName = CodeName
        _ShowingName = ShowingName
    End Sub

    Private _CodeName As String
    Private _ShowingName As String

    Public ReadOnly Property CodeName() As String
        Get
            Return _CodeName
        End Get
    End Property

    Public ReadOnly Property ShowingName() As String
        Get
            Return _ShowingName
        End Get
    End Property

    Public ReadOnly Property FieldName() As String
        Get
            Return "R" & ShowingName
        End Get
    End Property

    Public ReadOnly Property ChName() As String
        Get
            Return "ch_" & _CodeName
        End Get
    End Property

    Public ReadOnly Property LpName() As String
        Get
            Return "lp_" & _CodeName
        End Get
    End Property

End Class
