''' <summary>
''' Declares a public class whose body holds no members or base type.
''' </summary>
Public Class 帳票_期日前_Basis

End Class
