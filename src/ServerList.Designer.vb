<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ServerList
    Inherits System.Windows.Forms.UserControl

    'UserControl은 클래스 목록을 정리하는 데 사용됩니다.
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

    'Windows Form 디자이너에 필요합니다.
    Private components As System.ComponentModel.IContainer

    '참고: 다음 프로시저는 Windows Form 디자이너에 필요합니다.
    '수정하려면 Windows Form 디자이너를 사용하십시오.  
    '코드 편집기를 사용하여 수정하지 마십시오.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ServerList))
        Me.ContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.suspendMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.releaseMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.ServerListHeader = New System.Windows.Forms.Panel()
        Me.ServerListContainer = New System.Windows.Forms.Panel()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.filterBox = New System.Windows.Forms.ToolStripTextBox()
        Me.searchButton = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenu.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ContextMenu
        '
        Me.ContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.ToolStripMenuItem2, Me.AddMenu, Me.DeleteMenu})
        Me.ContextMenu.Name = "ContextMenuEx"
        Me.ContextMenu.Size = New System.Drawing.Size(135, 76)
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.suspendMenu, Me.releaseMenu})
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(134, 22)
        Me.ToolStripMenuItem1.Text = "서비스(&E)"
        '
        'suspendMenu
        '
        Me.suspendMenu.Image = Global.Mirenia.My.Resources.Resources.stop
        Me.suspendMenu.Name = "suspendMenu"
        Me.suspendMenu.Size = New System.Drawing.Size(118, 22)
        Me.suspendMenu.Text = "중지(&S)"
        '
        'releaseMenu
        '
        Me.releaseMenu.Image = Global.Mirenia.My.Resources.Resources.key__arrow
        Me.releaseMenu.Name = "releaseMenu"
        Me.releaseMenu.Size = New System.Drawing.Size(118, 22)
        Me.releaseMenu.Text = "약속(&T)"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Image = Global.Mirenia.My.Resources.Resources.information
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(134, 22)
        Me.ToolStripMenuItem2.Text = "정보(&I)"
        '
        'AddMenu
        '
        Me.AddMenu.Image = Global.Mirenia.My.Resources.Resources.tree__plus
        Me.AddMenu.Name = "AddMenu"
        Me.AddMenu.Size = New System.Drawing.Size(134, 22)
        Me.AddMenu.Text = "추가(&A)"
        '
        'DeleteMenu
        '
        Me.DeleteMenu.Image = Global.Mirenia.My.Resources.Resources.tree__minus
        Me.DeleteMenu.Name = "DeleteMenu"
        Me.DeleteMenu.Size = New System.Drawing.Size(134, 22)
        Me.DeleteMenu.Text = "제거(&R)"
        '
        'ServerListHeader
        '
        Me.ServerListHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.ServerListHeader.Location = New System.Drawing.Point(0, 0)
        Me.ServerListHeader.Name = "ServerListHeader"
        Me.ServerListHeader.Size = New System.Drawing.Size(230, 10)
        Me.ServerListHeader.TabIndex = 8
        '
        'ServerListContainer
        '
        Me.ServerListContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ServerListContainer.Location = New System.Drawing.Point(0, 38)
        Me.ServerListContainer.Name = "ServerListContainer"
        Me.ServerListContainer.Size = New System.Drawing.Size(230, 473)
        Me.ServerListContainer.TabIndex = 9
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.filterBox, Me.searchButton})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 10)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(230, 28)
        Me.ToolStrip1.TabIndex = 11
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'filterBox
        '
        Me.filterBox.AutoSize = False
        Me.filterBox.Name = "filterBox"
        Me.filterBox.Size = New System.Drawing.Size(170, 23)
        '
        'searchButton
        '
        Me.searchButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem3, Me.ToolStripMenuItem4, Me.ToolStripMenuItem5})
        Me.searchButton.Image = Global.Mirenia.My.Resources.Resources.filter
        Me.searchButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.searchButton.Name = "searchButton"
        Me.searchButton.ShowDropDownArrow = False
        Me.searchButton.Size = New System.Drawing.Size(42, 25)
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Checked = True
        Me.ToolStripMenuItem3.CheckOnClick = True
        Me.ToolStripMenuItem3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(118, 22)
        Me.ToolStripMenuItem3.Text = "서버명(&N)"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Checked = True
        Me.ToolStripMenuItem4.CheckOnClick = True
        Me.ToolStripMenuItem4.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(118, 22)
        Me.ToolStripMenuItem4.Text = "아이피(&I)"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Checked = True
        Me.ToolStripMenuItem5.CheckOnClick = True
        Me.ToolStripMenuItem5.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(118, 22)
        Me.ToolStripMenuItem5.Text = "설명(&D)"
        '
        'ServerList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ServerListContainer)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.ServerListHeader)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.Name = "ServerList"
        Me.Size = New System.Drawing.Size(230, 511)
        Me.ContextMenu.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents ContextMenu As System.Windows.Forms.ContextMenuStrip
    Private WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents suspendMenu As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents releaseMenu As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents AddMenu As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents DeleteMenu As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents ServerListHeader As System.Windows.Forms.Panel
    Private WithEvents ServerListContainer As System.Windows.Forms.Panel
    Private WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Private WithEvents filterBox As System.Windows.Forms.ToolStripTextBox
    Private WithEvents searchButton As System.Windows.Forms.ToolStripDropDownButton
    Private WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem

End Class
