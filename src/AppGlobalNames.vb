''' <summary>
''' AppGlobal の共有オブジェクトを AppGlobal. なしで（Mirenia.DB のようにも）書けるようにします。
''' Login が作り直すので、フィールドではなく毎回 AppGlobal を読むプロパティにしています。
''' System は置きません（System 名前空間が隠れるため）。Format は FormatValue の既定プロパティで
''' VB の Format(値, 書式) としても使えます。
''' </summary>
Public Module AppGlobalNames

    Public ReadOnly Property DB As Database
        Get
            Return AppGlobal.DB
        End Get
    End Property

    Public ReadOnly Property Format As FormatValue
        Get
            Return AppGlobal.Format
        End Get
    End Property

    Public ReadOnly Property Terminal As TerminalSetting
        Get
            Return AppGlobal.Terminal
        End Get
    End Property

    Public ReadOnly Property User As UserAccount
        Get
            Return AppGlobal.User
        End Get
    End Property

    Public ReadOnly Property Msg As MessageSetting
        Get
            Return AppGlobal.Msg
        End Get
    End Property

    Public ReadOnly Property BackRef As Background
        Get
            Return AppGlobal.BackRef
        End Get
    End Property

    Public ReadOnly Property LoginRef As Login
        Get
            Return AppGlobal.LoginRef
        End Get
    End Property

End Module
