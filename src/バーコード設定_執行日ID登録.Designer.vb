<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class バーコード設定_執行日ID登録
    Inherits Mirenia.マスタ登録_Basis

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(バーコード設定_執行日ID登録))
        Me.EditStartButton = New Mirenia.ControlBasisButton
        Me.SelectCombobox = New Mirenia.ControlBasisCombobox
        Me.EditPanel = New Mirenia.CustomPanel
        Me.IdTextbox = New Mirenia.ControlBasisTextboxNumberOnly
        Me.IdLabel = New System.Windows.Forms.Label
        Me.ExecutionDayOneTextbox = New Mirenia.ControlBasisTextboxDate
        Me.ExecutionDayLabel = New System.Windows.Forms.Label
        Me.DeleteButton = New Mirenia.ControlBasisButton
        Me.EditCancelButton = New Mirenia.ControlBasisButton
        Me.CloseButton = New Mirenia.ControlBasisButton
        Me.UpdateButton = New Mirenia.ControlBasisButton
        Me.EditPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'EditStartButton
        '
        Me.EditStartButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.EditStartButton.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.EditStartButton.BackFocusImage = Nothing
        Me.EditStartButton.DisenabledImage = Nothing
        Me.EditStartButton.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.EditStartButton.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.EditStartButton.ForeColor = System.Drawing.Color.White
        Me.EditStartButton.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.EditStartButton.Image = CType(resources.GetObject("EditStartButton.Image"), System.Drawing.Image)
        Me.EditStartButton.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.EditStartButton.Location = New System.Drawing.Point(345, 20)
        Me.EditStartButton.Margin = New System.Windows.Forms.Padding(5)
        Me.EditStartButton.Name = "EditStartButton"
        Me.EditStartButton.Size = New System.Drawing.Size(100, 35)
        Me.EditStartButton.TabIndex = 1
        Me.EditStartButton.Text = "編集開始"
        Me.EditStartButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.EditStartButton.UseKeyFocusEnter = False
        Me.EditStartButton.UseKeyFocusTab = True
        Me.EditStartButton.UseVisualStyleBackColor = False
        '
        'SelectCombobox
        '
        Me.SelectCombobox.BackColor = System.Drawing.Color.White
        Me.SelectCombobox.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.SelectCombobox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SelectCombobox.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SelectCombobox.ForeColor = System.Drawing.Color.Black
        Me.SelectCombobox.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(146, Byte), Integer))
        Me.SelectCombobox.FormattingEnabled = True
        Me.SelectCombobox.Location = New System.Drawing.Point(17, 24)
        Me.SelectCombobox.Name = "SelectCombobox"
        Me.SelectCombobox.Size = New System.Drawing.Size(320, 27)
        Me.SelectCombobox.TabIndex = 0
        Me.SelectCombobox.UseKeyFocusEnter = False
        Me.SelectCombobox.UseKeyFocusTab = True
        '
        'EditPanel
        '
        Me.EditPanel.BorderColor = System.Drawing.Color.Black
        Me.EditPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.EditPanel.BorderWidth = 1
        Me.EditPanel.Controls.Add(Me.IdTextbox)
        Me.EditPanel.Controls.Add(Me.IdLabel)
        Me.EditPanel.Controls.Add(Me.ExecutionDayOneTextbox)
        Me.EditPanel.Controls.Add(Me.ExecutionDayLabel)
        Me.EditPanel.Location = New System.Drawing.Point(12, 75)
        Me.EditPanel.Name = "EditPanel"
        Me.EditPanel.Size = New System.Drawing.Size(430, 55)
        Me.EditPanel.TabIndex = 2
        '
        'IdTextbox
        '
        Me.IdTextbox.BackColor = System.Drawing.Color.White
        Me.IdTextbox.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.IdTextbox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.IdTextbox.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.IdTextbox.ForeColor = System.Drawing.Color.Black
        Me.IdTextbox.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(146, Byte), Integer))
        Me.IdTextbox.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.IdTextbox.Location = New System.Drawing.Point(51, 13)
        Me.IdTextbox.MaxLength = 2
        Me.IdTextbox.Name = "IdTextbox"
        Me.IdTextbox.Size = New System.Drawing.Size(85, 27)
        Me.IdTextbox.TabIndex = 1
        Me.IdTextbox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.IdTextbox.UseKeyFocusEnter = False
        Me.IdTextbox.UseKeyFocusTab = True
        '
        'IdLabel
        '
        Me.IdLabel.AutoSize = True
        Me.IdLabel.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.IdLabel.Location = New System.Drawing.Point(17, 15)
        Me.IdLabel.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.IdLabel.Name = "IdLabel"
        Me.IdLabel.Size = New System.Drawing.Size(26, 19)
        Me.IdLabel.TabIndex = 0
        Me.IdLabel.Text = "ID"
        '
        'ExecutionDayOneTextbox
        '
        Me.ExecutionDayOneTextbox.BackColor = System.Drawing.Color.White
        Me.ExecutionDayOneTextbox.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.ExecutionDayOneTextbox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ExecutionDayOneTextbox.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ExecutionDayOneTextbox.ForeColor = System.Drawing.Color.Black
        Me.ExecutionDayOneTextbox.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(146, Byte), Integer))
        Me.ExecutionDayOneTextbox.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.ExecutionDayOneTextbox.Location = New System.Drawing.Point(230, 15)
        Me.ExecutionDayOneTextbox.Margin = New System.Windows.Forms.Padding(5)
        Me.ExecutionDayOneTextbox.MaxLength = 20
        Me.ExecutionDayOneTextbox.Name = "ExecutionDayOneTextbox"
        Me.ExecutionDayOneTextbox.Size = New System.Drawing.Size(181, 27)
        Me.ExecutionDayOneTextbox.TabIndex = 3
        Me.ExecutionDayOneTextbox.Text = "平成22年12月31日"
        Me.ExecutionDayOneTextbox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ExecutionDayOneTextbox.UseKeyFocusEnter = False
        Me.ExecutionDayOneTextbox.UseKeyFocusTab = True
        '
        'ExecutionDayLabel
        '
        Me.ExecutionDayLabel.AutoSize = True
        Me.ExecutionDayLabel.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ExecutionDayLabel.Location = New System.Drawing.Point(160, 15)
        Me.ExecutionDayLabel.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.ExecutionDayLabel.Name = "ExecutionDayLabel"
        Me.ExecutionDayLabel.Size = New System.Drawing.Size(66, 19)
        Me.ExecutionDayLabel.TabIndex = 2
        Me.ExecutionDayLabel.Text = "執行日"
        '
        'DeleteButton
        '
        Me.DeleteButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DeleteButton.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DeleteButton.BackFocusImage = Nothing
        Me.DeleteButton.DisenabledImage = Nothing
        Me.DeleteButton.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DeleteButton.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DeleteButton.ForeColor = System.Drawing.Color.White
        Me.DeleteButton.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.DeleteButton.Image = CType(resources.GetObject("DeleteButton.Image"), System.Drawing.Image)
        Me.DeleteButton.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.DeleteButton.Location = New System.Drawing.Point(228, 140)
        Me.DeleteButton.Margin = New System.Windows.Forms.Padding(5)
        Me.DeleteButton.Name = "DeleteButton"
        Me.DeleteButton.Size = New System.Drawing.Size(88, 40)
        Me.DeleteButton.TabIndex = 5
        Me.DeleteButton.Text = "削除     "
        Me.DeleteButton.UseKeyFocusEnter = False
        Me.DeleteButton.UseKeyFocusTab = True
        Me.DeleteButton.UseVisualStyleBackColor = False
        '
        'EditCancelButton
        '
        Me.EditCancelButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.EditCancelButton.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.EditCancelButton.BackFocusImage = Nothing
        Me.EditCancelButton.DisenabledImage = Nothing
        Me.EditCancelButton.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.EditCancelButton.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.EditCancelButton.ForeColor = System.Drawing.Color.White
        Me.EditCancelButton.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.EditCancelButton.Image = CType(resources.GetObject("EditCancelButton.Image"), System.Drawing.Image)
        Me.EditCancelButton.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.EditCancelButton.Location = New System.Drawing.Point(115, 140)
        Me.EditCancelButton.Margin = New System.Windows.Forms.Padding(5)
        Me.EditCancelButton.Name = "EditCancelButton"
        Me.EditCancelButton.Size = New System.Drawing.Size(88, 40)
        Me.EditCancelButton.TabIndex = 4
        Me.EditCancelButton.Text = "キャンセル"
        Me.EditCancelButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.EditCancelButton.UseKeyFocusEnter = False
        Me.EditCancelButton.UseKeyFocusTab = True
        Me.EditCancelButton.UseVisualStyleBackColor = False
        '
        'CloseButton
        '
        Me.CloseButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.CloseButton.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.CloseButton.BackFocusImage = Nothing
        Me.CloseButton.DisenabledImage = Nothing
        Me.CloseButton.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CloseButton.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CloseButton.ForeColor = System.Drawing.Color.White
        Me.CloseButton.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.CloseButton.Image = CType(resources.GetObject("CloseButton.Image"), System.Drawing.Image)
        Me.CloseButton.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CloseButton.Location = New System.Drawing.Point(354, 140)
        Me.CloseButton.Margin = New System.Windows.Forms.Padding(5)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(88, 40)
        Me.CloseButton.TabIndex = 6
        Me.CloseButton.Text = "閉じる    "
        Me.CloseButton.UseKeyFocusEnter = False
        Me.CloseButton.UseKeyFocusTab = True
        Me.CloseButton.UseVisualStyleBackColor = False
        '
        'UpdateButton
        '
        Me.UpdateButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.UpdateButton.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.UpdateButton.BackFocusImage = Nothing
        Me.UpdateButton.DisenabledImage = Nothing
        Me.UpdateButton.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.UpdateButton.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.UpdateButton.ForeColor = System.Drawing.Color.White
        Me.UpdateButton.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.UpdateButton.Image = CType(resources.GetObject("UpdateButton.Image"), System.Drawing.Image)
        Me.UpdateButton.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.UpdateButton.Location = New System.Drawing.Point(12, 140)
        Me.UpdateButton.Margin = New System.Windows.Forms.Padding(5)
        Me.UpdateButton.Name = "UpdateButton"
        Me.UpdateButton.Size = New System.Drawing.Size(88, 40)
        Me.UpdateButton.TabIndex = 3
        Me.UpdateButton.Text = "更新    "
        Me.UpdateButton.UseKeyFocusEnter = False
        Me.UpdateButton.UseKeyFocusTab = True
        Me.UpdateButton.UseVisualStyleBackColor = False
        '
        'バーコード設定_執行日ID登録
        '
        Me.ClientSize = New System.Drawing.Size(454, 187)
        Me.Controls.Add(Me.DeleteButton)
        Me.Controls.Add(Me.EditCancelButton)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.UpdateButton)
        Me.Controls.Add(Me.EditPanel)
        Me.Controls.Add(Me.SelectCombobox)
        Me.Controls.Add(Me.EditStartButton)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "バーコード設定_執行日ID登録"
        Me.Text = "執行日ID登録"
        Me.EditPanel.ResumeLayout(False)
        Me.EditPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents EditStartButton As Mirenia.ControlBasisButton
    Friend WithEvents SelectCombobox As Mirenia.ControlBasisCombobox
    Friend WithEvents EditPanel As Mirenia.CustomPanel
    Friend WithEvents DeleteButton As Mirenia.ControlBasisButton
    Friend WithEvents EditCancelButton As Mirenia.ControlBasisButton
    Friend WithEvents CloseButton As Mirenia.ControlBasisButton
    Friend WithEvents UpdateButton As Mirenia.ControlBasisButton
    Friend WithEvents ExecutionDayOneTextbox As Mirenia.ControlBasisTextboxDate
    Friend WithEvents ExecutionDayLabel As System.Windows.Forms.Label
    Friend WithEvents IdLabel As System.Windows.Forms.Label
    Friend WithEvents IdTextbox As Mirenia.ControlBasisTextboxNumberOnly

End Class
