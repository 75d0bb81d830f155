<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class アカウント設定_ログインユーザー表示old
    Inherits Mirenia.設定_Basis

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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        DataGridViewCellStyle2 = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle
        DataGridViewCellStyle4 = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(アカウント設定_ログインユーザー表示old))
        Me.EditPanel = New Mirenia.CustomPanel
        Me.AccountListDGV = New System.Windows.Forms.DataGridView
        Me.NoColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.GroupColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.LevelColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.IDColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.NameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DelTargetColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.UPDTColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.UPDUColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DeleteButton = New Mirenia.ControlBasisButton
        Me.CloseButton = New Mirenia.ControlBasisButton
        Me.EditPanel.SuspendLayout()
        CType(Me.AccountListDGV, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'EditPanel
        '
        Me.EditPanel.BorderColor = System.Drawing.Color.Black
        Me.EditPanel.BorderWidth = 1
        Me.EditPanel.Controls.Add(Me.AccountListDGV)
        Me.EditPanel.Location = New System.Drawing.Point(3, 12)
        Me.EditPanel.Name = "EditPanel"
        Me.EditPanel.Size = New System.Drawing.Size(560, 371)
        Me.EditPanel.TabIndex = 0
        '
        'AccountListDGV
        '
        Me.AccountListDGV.AllowUserToAddRows = False
        Me.AccountListDGV.AllowUserToDeleteRows = False
        Me.AccountListDGV.BackgroundColor = System.Drawing.Color.WhiteSmoke
        Me.AccountListDGV.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Gainsboro
        DataGridViewCellStyle1.Font = New System.Drawing.Font("MS UI Gothic", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.AccountListDGV.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.AccountListDGV.ColumnHeadersHeight = 28
        Me.AccountListDGV.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.AccountListDGV.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.NoColumn, Me.GroupColumn, Me.LevelColumn, Me.IDColumn, Me.NameColumn, Me.DelTargetColumn, Me.UPDTColumn, Me.UPDUColumn})
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle3.Font = New System.Drawing.Font("MS UI Gothic", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(255, Byte), Integer))
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.AccountListDGV.DefaultCellStyle = DataGridViewCellStyle3
        Me.AccountListDGV.Font = New System.Drawing.Font("MS UI Gothic", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.AccountListDGV.GridColor = System.Drawing.Color.Gray
        Me.AccountListDGV.Location = New System.Drawing.Point(9, 14)
        Me.AccountListDGV.MultiSelect = False
        Me.AccountListDGV.Name = "AccountListDGV"
        Me.AccountListDGV.RowHeadersVisible = False
        Me.AccountListDGV.RowTemplate.Height = 21
        Me.AccountListDGV.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.AccountListDGV.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.AccountListDGV.Size = New System.Drawing.Size(545, 340)
        Me.AccountListDGV.TabIndex = 5
        '
        'NoColumn
        '
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.NoColumn.DefaultCellStyle = DataGridViewCellStyle2
        Me.NoColumn.HeaderText = "No."
        Me.NoColumn.Name = "NoColumn"
        Me.NoColumn.ReadOnly = True
        Me.NoColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.NoColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.NoColumn.Width = 40
        '
        'GroupColumn
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupColumn.DefaultCellStyle = DataGridViewCellStyle4
        Me.GroupColumn.HeaderText = "グループ"
        Me.GroupColumn.MaxInputLength = 327
        Me.GroupColumn.Name = "GroupColumn"
        Me.GroupColumn.ReadOnly = True
        Me.GroupColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'LevelColumn
        '
        Me.LevelColumn.HeaderText = "レベル"
        Me.LevelColumn.Name = "LevelColumn"
        Me.LevelColumn.ReadOnly = True
        Me.LevelColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'IDColumn
        '
        Me.IDColumn.HeaderText = "ユーザーＩＤ"
        Me.IDColumn.Name = "IDColumn"
        Me.IDColumn.ReadOnly = True
        Me.IDColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'NameColumn
        '
        Me.NameColumn.HeaderText = "担当者名"
        Me.NameColumn.Name = "NameColumn"
        Me.NameColumn.ReadOnly = True
        Me.NameColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DelTargetColumn
        '
        Me.DelTargetColumn.HeaderText = "削除対象"
        Me.DelTargetColumn.Name = "DelTargetColumn"
        Me.DelTargetColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DelTargetColumn.Width = 80
        '
        'UPDTColumn
        '
        Me.UPDTColumn.HeaderText = "UpadteTime（非表示）"
        Me.UPDTColumn.Name = "UPDTColumn"
        Me.UPDTColumn.ReadOnly = True
        Me.UPDTColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.UPDTColumn.Visible = False
        '
        'UPDUColumn
        '
        Me.UPDUColumn.HeaderText = "UpdateUser（非表示）"
        Me.UPDUColumn.Name = "UPDUColumn"
        Me.UPDUColumn.ReadOnly = True
        Me.UPDUColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.UPDUColumn.Visible = False
        '
        'DeleteButton
        '
        Me.DeleteButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.DeleteButton.BackFocus = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.DeleteButton.BackFocusImage = Nothing
        Me.DeleteButton.DisenabledImage = Nothing
        Me.DeleteButton.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DeleteButton.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DeleteButton.ForeColor = System.Drawing.Color.White
        Me.DeleteButton.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.DeleteButton.Image = CType(resources.GetObject("DeleteButton.Image"), System.Drawing.Image)
        Me.DeleteButton.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.DeleteButton.Location = New System.Drawing.Point(12, 389)
        Me.DeleteButton.Name = "DeleteButton"
        Me.DeleteButton.Size = New System.Drawing.Size(85, 57)
        Me.DeleteButton.TabIndex = 10
        Me.DeleteButton.Text = "一括削除"
        Me.DeleteButton.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.DeleteButton.UseKeyFocusEnter = False
        Me.DeleteButton.UseKeyFocusTab = True
        Me.DeleteButton.UseVisualStyleBackColor = False
        '
        'CloseButton
        '
        Me.CloseButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.CloseButton.BackFocus = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.CloseButton.BackFocusImage = Nothing
        Me.CloseButton.DisenabledImage = Nothing
        Me.CloseButton.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CloseButton.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CloseButton.ForeColor = System.Drawing.Color.White
        Me.CloseButton.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.CloseButton.Image = CType(resources.GetObject("CloseButton.Image"), System.Drawing.Image)
        Me.CloseButton.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.CloseButton.Location = New System.Drawing.Point(476, 389)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(81, 57)
        Me.CloseButton.TabIndex = 15
        Me.CloseButton.Text = "閉じる"
        Me.CloseButton.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CloseButton.UseKeyFocusEnter = False
        Me.CloseButton.UseKeyFocusTab = True
        Me.CloseButton.UseVisualStyleBackColor = False
        '
        'アカウント設定_ログインユーザー表示old
        '
        Me.ClientSize = New System.Drawing.Size(575, 459)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.DeleteButton)
        Me.Controls.Add(Me.EditPanel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "アカウント設定_ログインユーザー表示old"
        Me.Text = "アカウント設定_ログインユーザー表示old"
        Me.EditPanel.ResumeLayout(False)
        CType(Me.AccountListDGV, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents EditPanel As Mirenia.CustomPanel
    Protected WithEvents AccountListDGV As System.Windows.Forms.DataGridView
    Friend WithEvents DeleteButton As ControlBasisButton
    Friend WithEvents CloseButton As ControlBasisButton
    Friend WithEvents NoColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GroupColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LevelColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents IDColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DelTargetColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents UPDTColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents UPDUColumn As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
