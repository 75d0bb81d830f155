' Holds the values of one 異動 record for a person, identified by 個人番号 and 名簿区分, plus two flags
' describing its storage state. The constructor fills every field directly and clears the modified
' flag, so a new instance starts unmodified. After construction only IdouTodokedebi and Idoubi can
' change, and each assignment to them sets Modify to True. Modify can also be set or cleared from
' outside, while NewRecord is fixed at construction and marks an instance that has no row in the
' DB yet.
Option Compare Text
Option Strict On
Option Explicit On

Public Class ChangeInf
    ''' <summary>個人番号</summary>
    Private mlKojinBango As Long
    ''' <summary>名簿区分</summary>
    Private mstrMeiboKbn As String
    ''' <summary>失効日</summary>
    Private mdtShikkoubi As Date
    ''' <summary>異動事由種別</summary>
    Private miIdoujiyuSyubetsu As Int32
    ''' <summary>異動事由コード</summary>
    Private miIdouJiyuCode As Int32
    ''' <summary>異動届出日</summary>
    Private mdtIdouTodokedebi As Date
    ''' <summary>異動日</summary>
    Private mdtIdoubi As Date
    ''' <summary>変更フラグ true:変更あり</summary>
    Private mbModify As Boolean
    ''' <summary>新規追加フラグ true:新規情報（DBには存在しない）</summary>
    Private mbNewRecord As Boolean

    ''' <summary>
    ''' [Read]個人番号
    ''' </summary>
    Public ReadOnly Property KojinNumber() As Long
        Get
            Return mlKojinBango
        End Get
    End Property

    ''' <summary>
    ''' [Read]名簿区分
    ''' </summary>
    Public ReadOnly Property MeiboKbn() As String
        Get
            Return mstrMeiboKbn
        End Get
    End Property

    ''' <summary>
    ''' [Read]失効日
    ''' </summary>
    Public ReadOnly Property Shikkoubi() As Date
        Get
            Return mdtShikkoubi
        End Get
    End Property

    ''' <summary>
    ''' [Read]異動事由種別
    ''' </summary>
    Public ReadOnly Property IdoujiyuSyubetsu() As Int32
        Get
            Return miIdoujiyuSyubetsu
        End Get
    End Property

    ''' <summary>
    ''' [Read]異動事由コード
    ''' </summary>
    Public ReadOnly Property IdouJiyuCode() As Int32
        Get
            Return miIdouJiyuCode
        End Get
    End Property

    ''' <summary>
    ''' [Read Write]異動届出日
    ''' </summary>
    Public Property IdouTodokedebi() As Date
        Get
            Return mdtIdouTodokedebi
        End Get
        Set(ByVal value As Date)
            mdtIdouTodokedebi = value
            ' The flag is raised on every assignment, even when the new date equals the old one,
            ' and this setter never clears it.
            Modify = True
        End Set
    End Property

    ''' <summary>
    ''' [Read Write]異動日
    ''' </summary>
    Public Property Idoubi() As Date
        Get
            Return mdtIdoubi
        End Get
        Set(ByVal value As Date)
            mdtIdoubi = value
            ' Like IdouTodokedebi, any write marks the record modified. The other data fields have
            ' no setter, so these two dates are the only changes that are tracked.
            Modify = True
        End Set
    End Property

    ''' <summary>
    ''' [Read Write]変更フラグの参照 Trueは一度でも値が更新されていることを意味する.
    ''' </summary>
    Public Property Modify() As Boolean
        Get
            Return mbModify
        End Get
        Set(ByVal value As Boolean)
            ' Assigning False here is the only way to clear the flag. Nothing in this class clears
            ' it after construction.
            mbModify = value
        End Set
    End Property

    ''' <summary>
    ''' [Read]新規追加フラグ Trueは新規生成でDBに登録されていないことを意味する.
    ''' </summary>
    Public ReadOnly Property NewRecord() As Boolean
        Get
            Return mbNewRecord
        End Get
    End Property

    ''' <summary>
    ''' インスタンスを生成します.
    ''' </summary>
    ''' <param name="lKojinBango">個人番号</param>
    ''' <param name="strMeiboKbn">名簿区分</param>
    ''' <param name="dtShikkoubi">失効日</param>
    ''' <param name="iIdoujiyuSyubetsu">異動事由種別</param>
    ''' <param name="iIdouJiyuCode">異動事由コード</param>
    ''' <param name="dtIdouTodokedebi">異動届出日</param>
    ''' <param name="dtIdoubi">異動日</param>
    ''' <param name="bNewRecord">新規追加フラグ</param>
    Public Sub New(ByVal lKojinBango As Long, ByVal strMeiboKbn As String, _
                   ByVal dtShikkoubi As Date, ByVal iIdoujiyuSyubetsu As Int32, ByVal iIdouJiyuCode As Int32, _
                   ByVal dtIdouTodokedebi As Date, ByVal dtIdoubi As Date, _
                   Optional ByVal bNewRecord As Boolean = False)

        ' Fields are assigned directly rather than through the properties, because the
        ' IdouTodokedebi and Idoubi setters would otherwise set Modify to True during
        ' construction.
        mlKojinBango = lKojinBango
        mstrMeiboKbn = strMeiboKbn
        mdtShikkoubi = dtShikkoubi
        miIdoujiyuSyubetsu = iIdoujiyuSyubetsu
        miIdouJiyuCode = iIdouJiyuCode
        mdtIdouTodokedebi = dtIdouTodokedebi
        mdtIdoubi = dtIdoubi
        ' Every new instance starts unmodified, including one built with bNewRecord True, so
        ' NewRecord True and Modify False can hold at the same time.
        mbModify = False
        ' bNewRecord defaults to False, so leaving it out describes a record that, per the field's
        ' comment, already exists in the DB.
        mbNewRecord = bNewRecord
    End Sub
End Class
