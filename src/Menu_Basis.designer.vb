<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Menu_Basis
    Inherits Mirenia.FormBasis

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Menu_Basis))
        Me.PnlMenu = New System.Windows.Forms.Panel
        Me.PnlControl = New System.Windows.Forms.Panel
        Me.BtnEnd = New Mirenia.ControlBasisButton
        Me.BtnLogoff = New Mirenia.ControlBasisButton
        Me.PnlMenuBar = New System.Windows.Forms.Panel
        Me.PnlMenuBarSub = New System.Windows.Forms.Panel
        Me.PnlControl.SuspendLayout()
        Me.SuspendLayout()
        '
        'PnlMenu
        '
        Me.PnlMenu.BackColor = System.Drawing.Color.Transparent
        Me.PnlMenu.Location = New System.Drawing.Point(Menu_Basis.PANEL_MENU_TOP_X, Menu_Basis.PANEL_MENU_TOP_Y)
        Me.PnlMenu.Name = "PnlMenu"
        Me.PnlMenu.Size = New System.Drawing.Size(250, 500)
        Me.PnlMenu.TabIndex = 1
        '
        'PnlControl
        '
        Me.PnlControl.BackColor = System.Drawing.Color.Transparent
        Me.PnlControl.Controls.Add(Me.BtnEnd)
        Me.PnlControl.Controls.Add(Me.BtnLogoff)
        Me.PnlControl.Location = New System.Drawing.Point(Menu_Basis.PANEL_MENU_1, 545)
        Me.PnlControl.Name = "PnlControl"
        Me.PnlControl.Size = New System.Drawing.Size(272, 58)
        Me.PnlControl.TabIndex = 0
        '
        'BtnEnd
        '
        Me.BtnEnd.BackColor = System.Drawing.Color.White
        Me.BtnEnd.BackFocus = System.Drawing.Color.White
        Me.BtnEnd.BackFocusImage = CType(resources.GetObject("BtnEnd.BackFocusImage"), System.Drawing.Image)
        Me.BtnEnd.BackgroundImage = CType(resources.GetObject("BtnEnd.BackgroundImage"), System.Drawing.Image)
        Me.BtnEnd.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.BtnEnd.DisenabledImage = CType(resources.GetObject("BtnEnd.DisenabledImage"), System.Drawing.Image)
        Me.BtnEnd.ForeFocusColor = System.Drawing.Color.Yellow
        Me.BtnEnd.Location = New System.Drawing.Point(135, 0)
        Me.BtnEnd.Name = "BtnEnd"
        Me.BtnEnd.Size = New System.Drawing.Size(125, 45)
        Me.BtnEnd.TabIndex = 1
        Me.BtnEnd.UseVisualStyleBackColor = False
        '
        'BtnLogoff
        '
        Me.BtnLogoff.BackColor = System.Drawing.Color.White
        Me.BtnLogoff.BackFocus = System.Drawing.Color.White
        Me.BtnLogoff.BackFocusImage = CType(resources.GetObject("BtnLogoff.BackFocusImage"), System.Drawing.Image)
        Me.BtnLogoff.BackgroundImage = CType(resources.GetObject("BtnLogoff.BackgroundImage"), System.Drawing.Image)
        Me.BtnLogoff.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.BtnLogoff.DisenabledImage = CType(resources.GetObject("BtnLogoff.DisenabledImage"), System.Drawing.Image)
        Me.BtnLogoff.ForeFocusColor = System.Drawing.Color.Yellow
        Me.BtnLogoff.Location = New System.Drawing.Point(0, 0)
        Me.BtnLogoff.Name = "BtnLogoff"
        Me.BtnLogoff.Size = New System.Drawing.Size(125, 45)
        Me.BtnLogoff.TabIndex = 0
        Me.BtnLogoff.UseVisualStyleBackColor = False
        '
        'PnlMenuBar
        '
        Me.PnlMenuBar.Location = New System.Drawing.Point(Menu_Basis.PANEL_MENU_TOP_X, 12)
        Me.PnlMenuBar.Name = "PnlMenuBar"
        Me.PnlMenuBar.Size = New System.Drawing.Size(32, 26)
        Me.PnlMenuBar.TabIndex = 2
        Me.PnlMenuBar.Visible = False
        '
        'PnlMenuBarSub
        '
        Me.PnlMenuBarSub.Location = New System.Drawing.Point(53, 12)
        Me.PnlMenuBarSub.Name = "PnlMenuBarSub"
        Me.PnlMenuBarSub.Size = New System.Drawing.Size(32, 26)
        Me.PnlMenuBarSub.TabIndex = 19
        Me.PnlMenuBarSub.Visible = False
        '
        'Menu_Basis
        '
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(1944, 615)
        Me.Controls.Add(Me.PnlMenu)
        Me.Controls.Add(Me.PnlControl)
        Me.Controls.Add(Me.PnlMenuBarSub)
        Me.Controls.Add(Me.PnlMenuBar)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Menu_Basis"
        Me.PnlControl.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtnEnd As Mirenia.ControlBasisButton
    Friend WithEvents BtnLogoff As Mirenia.ControlBasisButton
    Friend WithEvents PnlMenuBar As System.Windows.Forms.Panel
    Friend WithEvents PnlMenuBarSub As System.Windows.Forms.Panel
    Protected WithEvents PnlControl As System.Windows.Forms.Panel
    Protected WithEvents PnlMenu As System.Windows.Forms.Panel
End Class
