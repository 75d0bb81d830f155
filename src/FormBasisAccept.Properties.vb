' Defines the fields, constructors and public properties of an acceptance form. The constructor
' stores the default search keys, builds the layout, then records the starting geometry of two
' labels and derives smaller fonts for the search button. The EnabledJournal, EnabledAcceptBlink
' and State setters act only when the value actually changes, and then call showJournal,
' startAcceptButtonBlink or OnChangeState. The TextFxx and TextCtrlFxx properties keep two
' captions per function key. Each shows its caption only when the Ctrl state reported by
' FunctionButtons.IsCtrlDown matches.
Imports CodeCollection
Imports CodeCollection.Win32APIs
Imports Mirenia.DB.DbAccessModule
Imports System.Data.OleDb

Partial Public Class FormBasisAccept
    Inherits FormBasisAcceptBase

    ''' <summary>
    ''' Controls are declared WithEvents so that handlers using Handles clauses can bind to them.
    ''' The mix of Public, Protected and Protected Friend sets how far outside code and derived
    ''' forms can reach each control.
    ''' </summary>
    Public WithEvents LblTownName As System.Windows.Forms.Label
    Protected WithEvents LblHTownName As System.Windows.Forms.Label
    Public WithEvents LblSubConnected As System.Windows.Forms.Label
    Protected WithEvents TxtExeDayID As Mirenia.ControlBasisTextboxNumberOnly
    Protected WithEvents LblExecuteDay As System.Windows.Forms.Label
    Protected WithEvents LblIcoExecuteDay As System.Windows.Forms.Label
    Protected WithEvents TxtExecuteDay As Mirenia.ControlBasisTextboxNumberOnly
    Public WithEvents TxtNameKanji As Mirenia.ControlBasisTextbox
    Public WithEvents TxtSexName As Mirenia.ControlBasisTextboxSex
    Public WithEvents TxtAddress1 As Mirenia.ControlBasisTextbox
    Public WithEvents TxtAddress2 As Mirenia.ControlBasisTextbox
    Protected Friend WithEvents LblPrinter As System.Windows.Forms.Label
    Protected Friend WithEvents LblVoterEnabled As System.Windows.Forms.Label
    Protected Friend WithEvents LblStateBar As System.Windows.Forms.Label
    Protected Friend WithEvents TxtPersonNumber As Mirenia.ControlBasisTextbox
    Protected Friend WithEvents TxtFamilyBarcode As Mirenia.ControlBasisTextboxCodeOnly
    Protected Friend WithEvents LblFamilyBarcode As System.Windows.Forms.Label
    Protected Friend WithEvents LblHPersonNumber As System.Windows.Forms.Label

#Region "定数宣言"
    ''' <summary>
    ''' Header captions are Protected fields rather than Const, so a derived form can replace them
    ''' before they are used.
    ''' </summary>
    Protected HEADER_TEXT_POLLS_NAME As String = "投票区名"
    Protected HEADER_TEXT_POLLING_PLACE_NAME As String = "投票所名"
    '有権者登録イメージを表示するか否かの定数
    '↑有権者イメージにおいて、投票状態に"投無効"または"期無効"が設定されている場合、Trueのとき有効、Falseのとき無効にする場合、"False"／vbNullStringのとき常に無効
    Protected CANCEL_ENABLED_投票状態_MESSAGE As MessageID = MessageID.PERSONINFメモ

    Protected SEARCH_選挙人属性1 As String = String.Empty '初期検索時の登録指定の抑止
    Protected SEARCH_選挙人属性2 As String = String.Empty '初期検索時の登録指定の抑止
    ''' <summary>
    ''' SEARCH_DEFAULT_SELECT and FOCUS_DEFAULT_BARCODE default to True. Being plain Protected
    ''' fields, they can be switched off by a derived form.
    ''' </summary>
    Protected SEARCH_DEFAULT_SELECT As Boolean = True
    Protected FOCUS_DEFAULT_BARCODE As Boolean = True
    ' 受付処理の軌跡をログ出力するならば"Trace.WriteLine"を有効して使う
    Protected TRACE_ACTION_LOG As Boolean = False
    ''' <summary>
    ''' Both display switches start as False and are not read anywhere in this file.
    ''' </summary>
    Protected SHOW_PERSON_NUMBER As Boolean = False
    Protected SHOW_POLLING_PLACE As Boolean = False

#End Region

#Region "変数宣言"
    '項目別　初期フォーカスフラグ　：　CtlPreAcceptFocus・TxtAcceptCheckDay
    '項目別　バーコードリーダー対応フラグ　：　FOCUS_DEFAULT_BARCODE
    Private ReadOnly CtlLogExcept As List(Of Control) = New List(Of Control) 'log除外コントロール
    '指定文字色（逆転表示対応）
    Friend ReadOnly PERSONAL_CHANGE_CANNTVOTE As Drawing.Color = Drawing.Color.Red
    Friend ReadOnly PERSONAL_CHANGE_CANVOTE As Drawing.Color = Drawing.Color.Black
    '-----------------------------------メンバー変数-------------------------------------------
    Private WithEvents mFormJournal As Journal = Nothing
    ''' <summary>
    ''' mEnabledJournal is written here only by the EnabledJournal setter, after showJournal has
    ''' run.
    ''' </summary>
    Private mEnabledJournal As Boolean = False
    Private mEnabledAcceptBlink As Boolean = False
    '--------------------------------------------------------------------------------
    Protected m_BcrTerm As Boolean = False
    Protected m_BcrErrReason As String = ""

    Protected mIsCloseMethod As Boolean = False
    Protected mIsStartAcceptBlink As Boolean = False
    Private mLockAcceptButton As Boolean = False

    '初期条件

    '画面幅情報
#End Region

#Region "メンバー宣言"
    ''' <summary>
    ''' Delegates with Long.MinValue, String.Empty and Date.MinValue as the keys, so a keyless form
    ''' runs the same initialization as a keyed one.
    ''' </summary>
    Public Sub New()
        Me.New(Long.MinValue, String.Empty, Date.MinValue)
    End Sub
    ''' <summary>
    ''' The three keys are stored before InitializeComponent and defaultFunction, so they are
    ''' already set when those calls run.
    ''' </summary>
    Public Sub New(ByVal lngPersonNumber As Long, ByVal strListKindCode As String, ByVal datExecuteDay As Date)
        MyBase.New()
        mDefaultKeyPersonNumber = lngPersonNumber
        mDefaultKeyListKindCode = strListKindCode
        mDefaultKeyExecuteDay = datExecuteDay
        InitializeComponent() : defaultFunction()

        ' Read only after InitializeComponent, so the designer's layout values are captured.
        ' mDefaultStateBarRight is the right edge: a label at Left 400 with Width 200 gives 600.
        mDefaultPollsNameWidth = LblPollsName.Width
        mDefaultStateBarLeft = LblStateBar.Left
        mDefaultStateBarRight = LblStateBar.Left + LblStateBar.Width

        ' The normal fonts are taken from the button as designed, and the control variants are
        ' derived from them.
        BtnSearch.Text = SEARCH_TEXT_NORMAL
        SEARCH_FONT_NORMAL = BtnSearch.Font
        SEARCH_FOCUSFONT_NORMAL = BtnSearch.FocusFont
        ' The control font keeps the family and style but is 3 points smaller, so 12pt becomes
        ' 9pt. A base size of 3 or less gives a non-positive size, which the Font constructor
        ' rejects with an ArgumentException.
        SEARCH_FONT_CONTROL = New Font(SEARCH_FONT_NORMAL.FontFamily, SEARCH_FONT_NORMAL.Size - 3, SEARCH_FONT_NORMAL.Style)
        ' The focused control font sets FontStyle.Bold alone, so any italic or underline in the
        ' base style is dropped.
        SEARCH_FOCUSFONT_CONTROL = New Font(SEARCH_FONT_CONTROL.FontFamily, SEARCH_FONT_CONTROL.Size, FontStyle.Bold)
    End Sub

    Public Property EnabledJournal() As Boolean
        Get
            Return mEnabledJournal
        End Get
        Set(ByVal value As Boolean)
            ' showJournal runs before the field is updated, so while it executes, the getter still
            ' returns the old value. Assigning the current value calls nothing.
            If Me.mEnabledJournal <> value Then
                showJournal(value)
            End If

            Me.mEnabledJournal = value
        End Set
    End Property

    '--------------------------------------------------------------------------------

    ''' <summary>
    ''' ボタンの点滅を有効にするか否かを指定する値を取得または設定します。
    ''' </summary>
    Public Property EnabledAcceptBlink() As Boolean
        Get
            Return mEnabledAcceptBlink
        End Get
        Set(ByVal value As Boolean)
            ' Unlike EnabledJournal, the field is updated first. startAcceptButtonBlink takes no
            ' argument, so the new value is already in place when it runs. Setting the same value
            ' does nothing.
            If mEnabledAcceptBlink <> value Then
                mEnabledAcceptBlink = value
                ' 受付ボタンの点滅を設定
                startAcceptButtonBlink()
            End If
        End Set
    End Property

    Public Property State() As FormAcceptStateKind
        Get
            Return Me.FormState
        End Get
        Set(ByVal value As FormAcceptStateKind)
            ' FormState is assigned before OnChangeState, so the handler sees the new state
            ' through the getter. Repeating the current state raises no change.
            If Me.FormState <> value Then FormState = value : OnChangeState(value)
        End Set
    End Property

    ''' <summary>
    ''' Exposes mTxtBarcode read-only. Callers get the control reference and cannot replace the
    ''' field.
    ''' </summary>
    Public ReadOnly Property TxtBarcode() As ControlBasisTextbox
        Get
            Return mTxtBarcode
        End Get
    End Property

    ''' <summary>
    ''' Declared Overloads, not Overrides, so this setter runs only for calls made through this
    ''' class. Setting Text through a base-typed reference leaves LblTitle unchanged.
    ''' </summary>
    Public Overloads Property Text() As String
        Get
            Return MyBase.Text()
        End Get
        Set(ByVal value As String)
            ' LblTitle is filled by reading back through the getter, so it shows the text as the
            ' form stored it.
            MyBase.Text = value : LblTitle.Text = Me.Text
        End Set
    End Property

    ''' <summary>
    ''' TextFnn maps to FunctionButtons.F(nn - 1): TextF01 is index 0 and TextF11 is index 10. The
    ''' getter returns the stored normal caption, not the caption currently on screen.
    ''' </summary>
    Public Property TextF01() As String
        Get
            Return FunctionButtons.F(0).TextNormal
        End Get
        Set(ByVal value As String)
            ' The normal caption is always stored. The visible Text changes only while Ctrl is not
            ' held, so setting it during a Ctrl press leaves the Ctrl caption on screen. The colon
            ' joins the assignment and the block If into one logical line.
            FunctionButtons.F(0).TextNormal() = value _
            : If Not FunctionButtons.IsCtrlDown Then
                FunctionButtons.F(0).Text = value
            End If
        End Set
    End Property

    Public Property TextF02() As String
        Get
            Return FunctionButtons.F(1).TextNormal
        End Get
        Set(ByVal value As String)
            FunctionButtons.F(1).TextNormal() = value _
            : If Not FunctionButtons.IsCtrlDown Then
                FunctionButtons.F(1).Text = value
            End If
        End Set
    End Property

    Public Property TextF03() As String
        Get
            Return FunctionButtons.F(2).TextNormal
        End Get
        Set(ByVal value As String)
            FunctionButtons.F(2).TextNormal() = value _
            : If Not FunctionButtons.IsCtrlDown Then
                FunctionButtons.F(2).Text = value
            End If
        End Set
    End Property

    Public Property TextF04() As String
        Get
            Return FunctionButtons.F(3).TextNormal
        End Get
        Set(ByVal value As String)
            FunctionButtons.F(3).TextNormal() = value _
            : If Not FunctionButtons.IsCtrlDown Then
                FunctionButtons.F(3).Text = value
            End If
        End Set
    End Property

    Public Property TextF05() As String
        Get
            Return FunctionButtons.F(4).TextNormal
        End Get
        Set(ByVal value As String)
            FunctionButtons.F(4).TextNormal() = value _
            : If Not FunctionButtons.IsCtrlDown Then
                FunctionButtons.F(4).Text = value
            End If
        End Set
    End Property

    Public Property TextF06() As String
        Get
            Return FunctionButtons.F(5).TextNormal
        End Get
        Set(ByVal value As String)
            FunctionButtons.F(5).TextNormal() = value _
            : If Not FunctionButtons.IsCtrlDown Then
                FunctionButtons.F(5).Text = value
            End If
        End Set
    End Property

    Public Property TextF07() As String
        Get
            Return FunctionButtons.F(6).TextNormal
        End Get
        Set(ByVal value As String)
            FunctionButtons.F(6).TextNormal() = value _
            : If Not FunctionButtons.IsCtrlDown Then
                FunctionButtons.F(6).Text = value
            End If
        End Set
    End Property

    Public Property TextF08() As String
        Get
            Return FunctionButtons.F(7).TextNormal
        End Get
        Set(ByVal value As String)
            FunctionButtons.F(7).TextNormal() = value _
            : If Not FunctionButtons.IsCtrlDown Then
                FunctionButtons.F(7).Text = value
            End If
        End Set
    End Property

    Public Property TextF09() As String
        Get
            Return FunctionButtons.F(8).TextNormal
        End Get
        Set(ByVal value As String)
            FunctionButtons.F(8).TextNormal() = value _
            : If Not FunctionButtons.IsCtrlDown Then
                FunctionButtons.F(8).Text = value
            End If
        End Set
    End Property

    Public Property TextF10() As String
        Get
            Return FunctionButtons.F(9).TextNormal
        End Get
        Set(ByVal value As String)
            FunctionButtons.F(9).TextNormal() = value _
            : If Not FunctionButtons.IsCtrlDown Then
                FunctionButtons.F(9).Text = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' F(10) is the highest index any of these properties touch, so eleven keys have captions here.
    ''' </summary>
    Public Property TextF11() As String
        Get
            Return FunctionButtons.F(10).TextNormal
        End Get
        Set(ByVal value As String)
            FunctionButtons.F(10).TextNormal() = value _
            : If Not FunctionButtons.IsCtrlDown Then
                FunctionButtons.F(10).Text = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' TextCtrlFnn mirrors TextFnn for the Ctrl captions. TextControl is always stored, but it is
    ''' pushed to the visible Text only while IsCtrlDown is True.
    ''' </summary>
    Public Property TextCtrlF01() As String
        Get
            Return FunctionButtons.F(0).TextControl
        End Get
        Set(ByVal value As String)
            ' Setting this while Ctrl is up changes only the stored Ctrl caption, so the normal
            ' caption stays visible.
            FunctionButtons.F(0).TextControl() = value _
            : If FunctionButtons.IsCtrlDown Then
                FunctionButtons.F(0).Text = value
            End If
        End Set
    End Property

    Public Property TextCtrlF02() As String
        Get
            Return FunctionButtons.F(1).TextControl
        End Get
        Set(ByVal value As String)
            FunctionButtons.F(1).TextControl() = value _
            : If FunctionButtons.IsCtrlDown Then
                FunctionButtons.F(1).Text = value
            End If
        End Set
    End Property

    Public Property TextCtrlF03() As String
        Get
            Return FunctionButtons.F(2).TextControl
        End Get
        Set(ByVal value As String)
            FunctionButtons.F(2).TextControl() = value _
            : If FunctionButtons.IsCtrlDown Then
                FunctionButtons.F(2).Text = value
            End If
        End Set
    End Property

    Public Property TextCtrlF04() As String
        Get
            Return FunctionButtons.F(3).TextControl
        End Get
        Set(ByVal value As String)
            FunctionButtons.F(3).TextControl() = value _
            : If FunctionButtons.IsCtrlDown Then
                FunctionButtons.F(3).Text = value
            End If
        End Set
    End Property

    Public Property TextCtrlF05() As String
        Get
            Return FunctionButtons.F(4).TextControl
        End Get
        Set(ByVal value As String)
            FunctionButtons.F(4).TextControl() = value _
            : If FunctionButtons.IsCtrlDown Then
                FunctionButtons.F(4).Text = value
            End If
        End Set
    End Property

    Public Property TextCtrlF06() As String
        Get
            Return FunctionButtons.F(5).TextControl
        End Get
        Set(ByVal value As String)
            FunctionButtons.F(5).TextControl() = value _
            : If FunctionButtons.IsCtrlDown Then
                FunctionButtons.F(5).Text = value
            End If
        End Set
    End Property

    Public Property TextCtrlF07() As String
        Get
            Return FunctionButtons.F(6).TextControl
        End Get
        Set(ByVal value As String)
            FunctionButtons.F(6).TextControl() = value _
            : If FunctionButtons.IsCtrlDown Then
                FunctionButtons.F(6).Text = value
            End If
        End Set
    End Property

    Public Property TextCtrlF08() As String
        Get
            Return FunctionButtons.F(7).TextControl
        End Get
        Set(ByVal value As String)
            FunctionButtons.F(7).TextControl() = value _
            : If FunctionButtons.IsCtrlDown Then
                FunctionButtons.F(7).Text = value
            End If
        End Set
    End Property

    Public Property TextCtrlF09() As String
        Get
            Return FunctionButtons.F(8).TextControl
        End Get
        Set(ByVal value As String)
            FunctionButtons.F(8).TextControl() = value _
            : If FunctionButtons.IsCtrlDown Then
                FunctionButtons.F(8).Text = value
            End If
        End Set
    End Property

    Public Property TextCtrlF10() As String
        Get
            Return FunctionButtons.F(9).TextControl
        End Get
        Set(ByVal value As String)
            FunctionButtons.F(9).TextControl() = value _
            : If FunctionButtons.IsCtrlDown Then
                FunctionButtons.F(9).Text = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The last Ctrl caption, index 10, pairs with TextF11. Every normal/Ctrl pair shares one
    ''' button and one visible Text.
    ''' </summary>
    Public Property TextCtrlF11() As String
        Get
            Return FunctionButtons.F(10).TextControl
        End Get
        Set(ByVal value As String)
            FunctionButtons.F(10).TextControl() = value _
            : If FunctionButtons.IsCtrlDown Then
                FunctionButtons.F(10).Text = value
            End If
        End Set
    End Property
#End Region

End Class
