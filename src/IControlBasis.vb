Option Compare Text

''' <summary>
''' Common face of the ControlBasis controls: the normal back colour and whether Enter and Tab
''' move the focus. FormBasisAccept sets the two key flags on every control of a form through
''' this interface.
''' </summary>
Public Interface IControlBasis
    ''' <summary>非フォーカス時の背景色</summary>
    Property BackColor() As Color
    ''' <summary>Enterキーでフォーカスを移動する場合True</summary>
    Property UseKeyFocusEnter() As Boolean
    ''' <summary>Tabキーでフォーカスを移動する場合True</summary>
    Property UseKeyFocusTab() As Boolean
End Interface

''' <summary>
''' Input controls. The key flags come from IControlBasis, so the controls that implement them
''' as IControlInputBasis members serve both interfaces.
''' </summary>
Public Interface IControlInputBasis
    Inherits IControlBasis
    ''' <summary>値が入力されている場合True</summary>
    ReadOnly Property HasValue() As Boolean
    ''' <summary>入力必須の場合True</summary>
    Property NeedValue() As Boolean
End Interface

''' <summary>Controls that shrink their font so the text fits.</summary>
Public Interface IControlFitFont
    ''' <summary>文字列が収まるようにフォントを縮小する場合True</summary>
    Property UseFitFont() As Boolean
End Interface
