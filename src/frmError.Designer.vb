<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmError
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LblCodeTitle = New System.Windows.Forms.Label()
        Me.LblCode = New System.Windows.Forms.Label()
        Me.LblMsg = New System.Windows.Forms.Label()
        Me.TxtDiscription = New System.Windows.Forms.TextBox()
        Me.BtnOK = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LblCodeTitle
        '
        Me.LblCodeTitle.AutoSize = True
        Me.LblCodeTitle.Location = New System.Drawing.Point(12, 15)
        Me.LblCodeTitle.Name = "LblCodeTitle"
        Me.LblCodeTitle.Text = "エラーコード"
        '
        'LblCode
        '
        Me.LblCode.AutoSize = True
        Me.LblCode.Location = New System.Drawing.Point(130, 15)
        Me.LblCode.Name = "LblCode"
        '
        'LblMsg
        '
        Me.LblMsg.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblMsg.ForeColor = System.Drawing.Color.Red
        Me.LblMsg.Location = New System.Drawing.Point(12, 45)
        Me.LblMsg.Name = "LblMsg"
        Me.LblMsg.Size = New System.Drawing.Size(420, 30)
        '
        'TxtDiscription
        '
        Me.TxtDiscription.Location = New System.Drawing.Point(12, 80)
        Me.TxtDiscription.Multiline = True
        Me.TxtDiscription.Name = "TxtDiscription"
        Me.TxtDiscription.ReadOnly = True
        Me.TxtDiscription.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TxtDiscription.Size = New System.Drawing.Size(420, 100)
        Me.TxtDiscription.TabStop = False
        '
        'BtnOK
        '
        Me.BtnOK.Location = New System.Drawing.Point(332, 190)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.Size = New System.Drawing.Size(100, 35)
        Me.BtnOK.TabIndex = 0
        Me.BtnOK.Text = "OK"
        '
        'frmError
        '
        Me.AcceptButton = Me.BtnOK
        Me.ClientSize = New System.Drawing.Size(444, 237)
        Me.Controls.Add(Me.LblCodeTitle)
        Me.Controls.Add(Me.LblCode)
        Me.Controls.Add(Me.LblMsg)
        Me.Controls.Add(Me.TxtDiscription)
        Me.Controls.Add(Me.BtnOK)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmError"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "エラー"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LblCodeTitle As System.Windows.Forms.Label
    Friend WithEvents LblCode As System.Windows.Forms.Label
    Friend WithEvents LblMsg As System.Windows.Forms.Label
    Friend WithEvents TxtDiscription As System.Windows.Forms.TextBox
    Friend WithEvents BtnOK As System.Windows.Forms.Button

End Class
