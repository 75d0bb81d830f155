<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class 端末情報登録_接続設定
    Inherits 設定_Basis

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(端末情報登録_接続設定))
        Me.GrpKind = New System.Windows.Forms.GroupBox
        Me.RdoKindMdb = New System.Windows.Forms.RadioButton
        Me.RdoKindSql = New System.Windows.Forms.RadioButton
        Me.GrpConnection = New System.Windows.Forms.GroupBox
        Me.GrpMdb = New System.Windows.Forms.GroupBox
        Me.TxtMdbPasswordSub = New Mirenia.ControlBasisTextbox
        Me.LblMdbPasswordSub = New System.Windows.Forms.Label
        Me.BtnMdbPathSub = New Mirenia.ControlBasisButton
        Me.TxtMdbPathSub = New Mirenia.ControlBasisTextbox
        Me.LblMdbPathSub = New System.Windows.Forms.Label
        Me.ChkMdbDouble = New System.Windows.Forms.CheckBox
        Me.TxtMdbPassword = New Mirenia.ControlBasisTextbox
        Me.LblMdbPassword = New System.Windows.Forms.Label
        Me.BtnMdbPath = New Mirenia.ControlBasisButton
        Me.TxtMdbPath = New Mirenia.ControlBasisTextbox
        Me.LblMdbPath = New System.Windows.Forms.Label
        Me.GrpSql = New System.Windows.Forms.GroupBox
        Me.TxtSqlPassword = New Mirenia.ControlBasisTextbox
        Me.LblSqlPassword = New System.Windows.Forms.Label
        Me.TxtSqlUserID = New Mirenia.ControlBasisTextbox
        Me.LblSqlUserID = New System.Windows.Forms.Label
        Me.RdoSqlLoginServer = New System.Windows.Forms.RadioButton
        Me.RdoSqlLoginWindows = New System.Windows.Forms.RadioButton
        Me.LblSqlLogin = New System.Windows.Forms.Label
        Me.TxtSqlCatalog = New Mirenia.ControlBasisTextbox
        Me.TxtSqlPort = New Mirenia.ControlBasisTextbox
        Me.ChkSqlPort = New System.Windows.Forms.CheckBox
        Me.LblSqlCatalog = New System.Windows.Forms.Label
        Me.TxtSqlServer = New Mirenia.ControlBasisTextbox
        Me.LblSqlServer = New System.Windows.Forms.Label
        Me.OfdMdbPath = New System.Windows.Forms.OpenFileDialog
        Me.BtnCancel = New Mirenia.ControlBasisButton
        Me.BtnOK = New Mirenia.ControlBasisButton
        Me.GrpMode = New System.Windows.Forms.GroupBox
        Me.RdoModeServer = New System.Windows.Forms.RadioButton
        Me.RdoModeSpecific = New System.Windows.Forms.RadioButton
        Me.BtnSubServer = New Mirenia.ControlBasisButton
        Me.BtnOption = New Mirenia.ControlBasisButton
        Me.GrpKind.SuspendLayout()
        Me.GrpConnection.SuspendLayout()
        Me.GrpMdb.SuspendLayout()
        Me.GrpSql.SuspendLayout()
        Me.GrpMode.SuspendLayout()
        Me.SuspendLayout()
        '
        'GrpKind
        '
        Me.GrpKind.Controls.Add(Me.RdoKindMdb)
        Me.GrpKind.Controls.Add(Me.RdoKindSql)
        Me.GrpKind.Location = New System.Drawing.Point(12, 12)
        Me.GrpKind.Name = "GrpKind"
        Me.GrpKind.Size = New System.Drawing.Size(462, 100)
        Me.GrpKind.TabIndex = 0
        Me.GrpKind.TabStop = False
        Me.GrpKind.Text = "使用するデータベースの種類を選択してください。"
        '
        'RdoKindMdb
        '
        Me.RdoKindMdb.AutoSize = True
        Me.RdoKindMdb.Location = New System.Drawing.Point(18, 57)
        Me.RdoKindMdb.Name = "RdoKindMdb"
        Me.RdoKindMdb.Size = New System.Drawing.Size(282, 19)
        Me.RdoKindMdb.TabIndex = 4
        Me.RdoKindMdb.TabStop = True
        Me.RdoKindMdb.Text = "Microsoft Access のファイルを使う (*.mdb)"
        Me.RdoKindMdb.UseVisualStyleBackColor = True
        '
        'RdoKindSql
        '
        Me.RdoKindSql.AutoSize = True
        Me.RdoKindSql.Location = New System.Drawing.Point(18, 32)
        Me.RdoKindSql.Name = "RdoKindSql"
        Me.RdoKindSql.Size = New System.Drawing.Size(205, 19)
        Me.RdoKindSql.TabIndex = 3
        Me.RdoKindSql.TabStop = True
        Me.RdoKindSql.Text = "Microsoft SQL Server を使う"
        Me.RdoKindSql.UseVisualStyleBackColor = True
        '
        'GrpConnection
        '
        Me.GrpConnection.Controls.Add(Me.GrpMdb)
        Me.GrpConnection.Controls.Add(Me.GrpSql)
        Me.GrpConnection.Location = New System.Drawing.Point(12, 118)
        Me.GrpConnection.Name = "GrpConnection"
        Me.GrpConnection.Size = New System.Drawing.Size(856, 378)
        Me.GrpConnection.TabIndex = 2
        Me.GrpConnection.TabStop = False
        Me.GrpConnection.Text = "データベースに接続するための情報を入力してください。"
        '
        'GrpMdb
        '
        Me.GrpMdb.Controls.Add(Me.TxtMdbPasswordSub)
        Me.GrpMdb.Controls.Add(Me.LblMdbPasswordSub)
        Me.GrpMdb.Controls.Add(Me.BtnMdbPathSub)
        Me.GrpMdb.Controls.Add(Me.TxtMdbPathSub)
        Me.GrpMdb.Controls.Add(Me.LblMdbPathSub)
        Me.GrpMdb.Controls.Add(Me.ChkMdbDouble)
        Me.GrpMdb.Controls.Add(Me.TxtMdbPassword)
        Me.GrpMdb.Controls.Add(Me.LblMdbPassword)
        Me.GrpMdb.Controls.Add(Me.BtnMdbPath)
        Me.GrpMdb.Controls.Add(Me.TxtMdbPath)
        Me.GrpMdb.Controls.Add(Me.LblMdbPath)
        Me.GrpMdb.Location = New System.Drawing.Point(404, 32)
        Me.GrpMdb.Name = "GrpMdb"
        Me.GrpMdb.Size = New System.Drawing.Size(433, 330)
        Me.GrpMdb.TabIndex = 1
        Me.GrpMdb.TabStop = False
        Me.GrpMdb.Text = "Microsoft Access ファイルを使用する場合の設定"
        '
        'TxtMdbPasswordSub
        '
        Me.TxtMdbPasswordSub.BackColor = System.Drawing.Color.White
        Me.TxtMdbPasswordSub.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.TxtMdbPasswordSub.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtMdbPasswordSub.FocusAllSelect = False
        Me.TxtMdbPasswordSub.ForeColor = System.Drawing.Color.Black
        Me.TxtMdbPasswordSub.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.TxtMdbPasswordSub.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
        Me.TxtMdbPasswordSub.Location = New System.Drawing.Point(38, 288)
        Me.TxtMdbPasswordSub.Name = "TxtMdbPasswordSub"
        Me.TxtMdbPasswordSub.NeedValue = False
        Me.TxtMdbPasswordSub.PermitChars = ""
        Me.TxtMdbPasswordSub.Size = New System.Drawing.Size(200, 22)
        Me.TxtMdbPasswordSub.StopEnterBeep = False
        Me.TxtMdbPasswordSub.TabIndex = 6
        Me.TxtMdbPasswordSub.UseFitFont = False
        Me.TxtMdbPasswordSub.UseKeyFocusEnter = False
        Me.TxtMdbPasswordSub.UseKeyFocusTab = True
        Me.TxtMdbPasswordSub.UseReadOnlyColor = True
        '
        'LblMdbPasswordSub
        '
        Me.LblMdbPasswordSub.AutoSize = True
        Me.LblMdbPasswordSub.Location = New System.Drawing.Point(35, 270)
        Me.LblMdbPasswordSub.Name = "LblMdbPasswordSub"
        Me.LblMdbPasswordSub.Size = New System.Drawing.Size(118, 15)
        Me.LblMdbPasswordSub.TabIndex = 21
        Me.LblMdbPasswordSub.Text = "ファイルのパスワード"
        '
        'BtnMdbPathSub
        '
        Me.BtnMdbPathSub.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnMdbPathSub.BackFocus = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnMdbPathSub.BackFocusImage = Nothing
        Me.BtnMdbPathSub.DisenabledImage = Nothing
        Me.BtnMdbPathSub.FocusFont = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnMdbPathSub.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnMdbPathSub.ForeColor = System.Drawing.Color.White
        Me.BtnMdbPathSub.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BtnMdbPathSub.Image = CType(resources.GetObject("BtnMdbPathSub.Image"), System.Drawing.Image)
        Me.BtnMdbPathSub.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnMdbPathSub.IsInvertView = False
        Me.BtnMdbPathSub.Location = New System.Drawing.Point(358, 215)
        Me.BtnMdbPathSub.Name = "BtnMdbPathSub"
        Me.BtnMdbPathSub.PaintFocusFrame = True
        Me.BtnMdbPathSub.Size = New System.Drawing.Size(70, 35)
        Me.BtnMdbPathSub.TabIndex = 5
        Me.BtnMdbPathSub.Text = "参照"
        Me.BtnMdbPathSub.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnMdbPathSub.UseKeyFocusArrow = False
        Me.BtnMdbPathSub.UseKeyFocusEnter = False
        Me.BtnMdbPathSub.UseKeyFocusTab = True
        Me.BtnMdbPathSub.UseVisualStyleBackColor = False
        '
        'TxtMdbPathSub
        '
        Me.TxtMdbPathSub.BackColor = System.Drawing.Color.White
        Me.TxtMdbPathSub.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.TxtMdbPathSub.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtMdbPathSub.FocusAllSelect = False
        Me.TxtMdbPathSub.ForeColor = System.Drawing.Color.Black
        Me.TxtMdbPathSub.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.TxtMdbPathSub.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
        Me.TxtMdbPathSub.Location = New System.Drawing.Point(38, 221)
        Me.TxtMdbPathSub.Name = "TxtMdbPathSub"
        Me.TxtMdbPathSub.NeedValue = False
        Me.TxtMdbPathSub.PermitChars = ""
        Me.TxtMdbPathSub.Size = New System.Drawing.Size(315, 22)
        Me.TxtMdbPathSub.StopEnterBeep = False
        Me.TxtMdbPathSub.TabIndex = 4
        Me.TxtMdbPathSub.UseFitFont = False
        Me.TxtMdbPathSub.UseKeyFocusEnter = False
        Me.TxtMdbPathSub.UseKeyFocusTab = True
        Me.TxtMdbPathSub.UseReadOnlyColor = True
        '
        'LblMdbPathSub
        '
        Me.LblMdbPathSub.AutoSize = True
        Me.LblMdbPathSub.Location = New System.Drawing.Point(35, 203)
        Me.LblMdbPathSub.Name = "LblMdbPathSub"
        Me.LblMdbPathSub.Size = New System.Drawing.Size(84, 15)
        Me.LblMdbPathSub.TabIndex = 18
        Me.LblMdbPathSub.Text = "ファイルのパス"
        '
        'ChkMdbDouble
        '
        Me.ChkMdbDouble.AutoSize = True
        Me.ChkMdbDouble.Location = New System.Drawing.Point(23, 179)
        Me.ChkMdbDouble.Name = "ChkMdbDouble"
        Me.ChkMdbDouble.Size = New System.Drawing.Size(171, 19)
        Me.ChkMdbDouble.TabIndex = 3
        Me.ChkMdbDouble.Text = "2ファイル同時に書き込む"
        Me.ChkMdbDouble.UseVisualStyleBackColor = True
        '
        'TxtMdbPassword
        '
        Me.TxtMdbPassword.BackColor = System.Drawing.Color.White
        Me.TxtMdbPassword.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.TxtMdbPassword.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtMdbPassword.FocusAllSelect = False
        Me.TxtMdbPassword.ForeColor = System.Drawing.Color.Black
        Me.TxtMdbPassword.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.TxtMdbPassword.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
        Me.TxtMdbPassword.Location = New System.Drawing.Point(23, 114)
        Me.TxtMdbPassword.Name = "TxtMdbPassword"
        Me.TxtMdbPassword.NeedValue = False
        Me.TxtMdbPassword.PermitChars = ""
        Me.TxtMdbPassword.Size = New System.Drawing.Size(200, 22)
        Me.TxtMdbPassword.StopEnterBeep = False
        Me.TxtMdbPassword.TabIndex = 2
        Me.TxtMdbPassword.UseFitFont = False
        Me.TxtMdbPassword.UseKeyFocusEnter = False
        Me.TxtMdbPassword.UseKeyFocusTab = True
        Me.TxtMdbPassword.UseReadOnlyColor = True
        '
        'LblMdbPassword
        '
        Me.LblMdbPassword.AutoSize = True
        Me.LblMdbPassword.Location = New System.Drawing.Point(20, 92)
        Me.LblMdbPassword.Name = "LblMdbPassword"
        Me.LblMdbPassword.Size = New System.Drawing.Size(118, 15)
        Me.LblMdbPassword.TabIndex = 15
        Me.LblMdbPassword.Text = "ファイルのパスワード"
        '
        'BtnMdbPath
        '
        Me.BtnMdbPath.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnMdbPath.BackFocus = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnMdbPath.BackFocusImage = Nothing
        Me.BtnMdbPath.DisenabledImage = Nothing
        Me.BtnMdbPath.FocusFont = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnMdbPath.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnMdbPath.ForeColor = System.Drawing.Color.White
        Me.BtnMdbPath.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BtnMdbPath.Image = CType(resources.GetObject("BtnMdbPath.Image"), System.Drawing.Image)
        Me.BtnMdbPath.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnMdbPath.IsInvertView = False
        Me.BtnMdbPath.Location = New System.Drawing.Point(358, 41)
        Me.BtnMdbPath.Name = "BtnMdbPath"
        Me.BtnMdbPath.PaintFocusFrame = True
        Me.BtnMdbPath.Size = New System.Drawing.Size(70, 35)
        Me.BtnMdbPath.TabIndex = 1
        Me.BtnMdbPath.Text = "参照"
        Me.BtnMdbPath.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnMdbPath.UseKeyFocusArrow = False
        Me.BtnMdbPath.UseKeyFocusEnter = False
        Me.BtnMdbPath.UseKeyFocusTab = True
        Me.BtnMdbPath.UseVisualStyleBackColor = False
        '
        'TxtMdbPath
        '
        Me.TxtMdbPath.BackColor = System.Drawing.Color.White
        Me.TxtMdbPath.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.TxtMdbPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtMdbPath.FocusAllSelect = False
        Me.TxtMdbPath.ForeColor = System.Drawing.Color.Black
        Me.TxtMdbPath.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.TxtMdbPath.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
        Me.TxtMdbPath.Location = New System.Drawing.Point(23, 47)
        Me.TxtMdbPath.Name = "TxtMdbPath"
        Me.TxtMdbPath.NeedValue = False
        Me.TxtMdbPath.PermitChars = ""
        Me.TxtMdbPath.Size = New System.Drawing.Size(330, 22)
        Me.TxtMdbPath.StopEnterBeep = False
        Me.TxtMdbPath.TabIndex = 0
        Me.TxtMdbPath.UseFitFont = False
        Me.TxtMdbPath.UseKeyFocusEnter = False
        Me.TxtMdbPath.UseKeyFocusTab = True
        Me.TxtMdbPath.UseReadOnlyColor = True
        '
        'LblMdbPath
        '
        Me.LblMdbPath.AutoSize = True
        Me.LblMdbPath.Location = New System.Drawing.Point(20, 29)
        Me.LblMdbPath.Name = "LblMdbPath"
        Me.LblMdbPath.Size = New System.Drawing.Size(84, 15)
        Me.LblMdbPath.TabIndex = 4
        Me.LblMdbPath.Text = "ファイルのパス"
        '
        'GrpSql
        '
        Me.GrpSql.Controls.Add(Me.TxtSqlPassword)
        Me.GrpSql.Controls.Add(Me.LblSqlPassword)
        Me.GrpSql.Controls.Add(Me.TxtSqlUserID)
        Me.GrpSql.Controls.Add(Me.LblSqlUserID)
        Me.GrpSql.Controls.Add(Me.RdoSqlLoginServer)
        Me.GrpSql.Controls.Add(Me.RdoSqlLoginWindows)
        Me.GrpSql.Controls.Add(Me.LblSqlLogin)
        Me.GrpSql.Controls.Add(Me.TxtSqlCatalog)
        Me.GrpSql.Controls.Add(Me.TxtSqlPort)
        Me.GrpSql.Controls.Add(Me.ChkSqlPort)
        Me.GrpSql.Controls.Add(Me.LblSqlCatalog)
        Me.GrpSql.Controls.Add(Me.TxtSqlServer)
        Me.GrpSql.Controls.Add(Me.LblSqlServer)
        Me.GrpSql.Location = New System.Drawing.Point(18, 32)
        Me.GrpSql.Name = "GrpSql"
        Me.GrpSql.Size = New System.Drawing.Size(380, 330)
        Me.GrpSql.TabIndex = 0
        Me.GrpSql.TabStop = False
        Me.GrpSql.Text = "Microsoft SQL Server を使用する場合の設定"
        '
        'TxtSqlPassword
        '
        Me.TxtSqlPassword.BackColor = System.Drawing.Color.White
        Me.TxtSqlPassword.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.TxtSqlPassword.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtSqlPassword.Enabled = False
        Me.TxtSqlPassword.FocusAllSelect = False
        Me.TxtSqlPassword.ForeColor = System.Drawing.Color.Black
        Me.TxtSqlPassword.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.TxtSqlPassword.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
        Me.TxtSqlPassword.Location = New System.Drawing.Point(154, 288)
        Me.TxtSqlPassword.Name = "TxtSqlPassword"
        Me.TxtSqlPassword.NeedValue = False
        Me.TxtSqlPassword.PermitChars = ""
        Me.TxtSqlPassword.Size = New System.Drawing.Size(200, 22)
        Me.TxtSqlPassword.StopEnterBeep = False
        Me.TxtSqlPassword.TabIndex = 7
        Me.TxtSqlPassword.UseFitFont = False
        Me.TxtSqlPassword.UseKeyFocusEnter = False
        Me.TxtSqlPassword.UseKeyFocusTab = True
        Me.TxtSqlPassword.UseReadOnlyColor = True
        '
        'LblSqlPassword
        '
        Me.LblSqlPassword.AutoSize = True
        Me.LblSqlPassword.Location = New System.Drawing.Point(84, 291)
        Me.LblSqlPassword.Name = "LblSqlPassword"
        Me.LblSqlPassword.Size = New System.Drawing.Size(64, 15)
        Me.LblSqlPassword.TabIndex = 14
        Me.LblSqlPassword.Text = "パスワード"
        '
        'TxtSqlUserID
        '
        Me.TxtSqlUserID.BackColor = System.Drawing.Color.White
        Me.TxtSqlUserID.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.TxtSqlUserID.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtSqlUserID.Enabled = False
        Me.TxtSqlUserID.FocusAllSelect = False
        Me.TxtSqlUserID.ForeColor = System.Drawing.Color.Black
        Me.TxtSqlUserID.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.TxtSqlUserID.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
        Me.TxtSqlUserID.Location = New System.Drawing.Point(154, 260)
        Me.TxtSqlUserID.Name = "TxtSqlUserID"
        Me.TxtSqlUserID.NeedValue = False
        Me.TxtSqlUserID.PermitChars = ""
        Me.TxtSqlUserID.Size = New System.Drawing.Size(200, 22)
        Me.TxtSqlUserID.StopEnterBeep = False
        Me.TxtSqlUserID.TabIndex = 6
        Me.TxtSqlUserID.UseFitFont = False
        Me.TxtSqlUserID.UseKeyFocusEnter = False
        Me.TxtSqlUserID.UseKeyFocusTab = True
        Me.TxtSqlUserID.UseReadOnlyColor = True
        '
        'LblSqlUserID
        '
        Me.LblSqlUserID.AutoSize = True
        Me.LblSqlUserID.Location = New System.Drawing.Point(79, 263)
        Me.LblSqlUserID.Name = "LblSqlUserID"
        Me.LblSqlUserID.Size = New System.Drawing.Size(69, 15)
        Me.LblSqlUserID.TabIndex = 12
        Me.LblSqlUserID.Text = "ユーザーID"
        '
        'RdoSqlLoginServer
        '
        Me.RdoSqlLoginServer.AutoSize = True
        Me.RdoSqlLoginServer.Location = New System.Drawing.Point(37, 235)
        Me.RdoSqlLoginServer.Name = "RdoSqlLoginServer"
        Me.RdoSqlLoginServer.Size = New System.Drawing.Size(218, 19)
        Me.RdoSqlLoginServer.TabIndex = 5
        Me.RdoSqlLoginServer.TabStop = True
        Me.RdoSqlLoginServer.Text = "ユーザーIDとパスワードを指定する"
        Me.RdoSqlLoginServer.UseVisualStyleBackColor = True
        '
        'RdoSqlLoginWindows
        '
        Me.RdoSqlLoginWindows.AutoSize = True
        Me.RdoSqlLoginWindows.Location = New System.Drawing.Point(37, 206)
        Me.RdoSqlLoginWindows.Name = "RdoSqlLoginWindows"
        Me.RdoSqlLoginWindows.Size = New System.Drawing.Size(256, 19)
        Me.RdoSqlLoginWindows.TabIndex = 4
        Me.RdoSqlLoginWindows.TabStop = True
        Me.RdoSqlLoginWindows.Text = "Windowsのログインアカウントを使用する"
        Me.RdoSqlLoginWindows.UseVisualStyleBackColor = True
        '
        'LblSqlLogin
        '
        Me.LblSqlLogin.AutoSize = True
        Me.LblSqlLogin.Location = New System.Drawing.Point(21, 183)
        Me.LblSqlLogin.Name = "LblSqlLogin"
        Me.LblSqlLogin.Size = New System.Drawing.Size(94, 15)
        Me.LblSqlLogin.TabIndex = 9
        Me.LblSqlLogin.Text = "ログインの方法"
        '
        'TxtSqlCatalog
        '
        Me.TxtSqlCatalog.BackColor = System.Drawing.Color.White
        Me.TxtSqlCatalog.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.TxtSqlCatalog.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtSqlCatalog.FocusAllSelect = False
        Me.TxtSqlCatalog.ForeColor = System.Drawing.Color.Black
        Me.TxtSqlCatalog.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.TxtSqlCatalog.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
        Me.TxtSqlCatalog.Location = New System.Drawing.Point(24, 139)
        Me.TxtSqlCatalog.Name = "TxtSqlCatalog"
        Me.TxtSqlCatalog.NeedValue = False
        Me.TxtSqlCatalog.PermitChars = ""
        Me.TxtSqlCatalog.Size = New System.Drawing.Size(330, 22)
        Me.TxtSqlCatalog.StopEnterBeep = False
        Me.TxtSqlCatalog.TabIndex = 3
        Me.TxtSqlCatalog.UseFitFont = False
        Me.TxtSqlCatalog.UseKeyFocusEnter = False
        Me.TxtSqlCatalog.UseKeyFocusTab = True
        Me.TxtSqlCatalog.UseReadOnlyColor = True
        '
        'TxtSqlPort
        '
        Me.TxtSqlPort.BackColor = System.Drawing.Color.White
        Me.TxtSqlPort.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.TxtSqlPort.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtSqlPort.Enabled = False
        Me.TxtSqlPort.FocusAllSelect = False
        Me.TxtSqlPort.ForeColor = System.Drawing.Color.Black
        Me.TxtSqlPort.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.TxtSqlPort.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TxtSqlPort.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
        Me.TxtSqlPort.Location = New System.Drawing.Point(274, 75)
        Me.TxtSqlPort.Name = "TxtSqlPort"
        Me.TxtSqlPort.NeedValue = False
        Me.TxtSqlPort.PermitChars = ""
        Me.TxtSqlPort.Size = New System.Drawing.Size(80, 22)
        Me.TxtSqlPort.StopEnterBeep = False
        Me.TxtSqlPort.TabIndex = 2
        Me.TxtSqlPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TxtSqlPort.UseFitFont = False
        Me.TxtSqlPort.UseKeyFocusEnter = False
        Me.TxtSqlPort.UseKeyFocusTab = True
        Me.TxtSqlPort.UseReadOnlyColor = True
        '
        'ChkSqlPort
        '
        Me.ChkSqlPort.AutoSize = True
        Me.ChkSqlPort.Location = New System.Drawing.Point(112, 77)
        Me.ChkSqlPort.Name = "ChkSqlPort"
        Me.ChkSqlPort.Size = New System.Drawing.Size(156, 19)
        Me.ChkSqlPort.TabIndex = 1
        Me.ChkSqlPort.Text = "ポート番号も指定する"
        Me.ChkSqlPort.UseVisualStyleBackColor = True
        '
        'LblSqlCatalog
        '
        Me.LblSqlCatalog.AutoSize = True
        Me.LblSqlCatalog.Location = New System.Drawing.Point(21, 121)
        Me.LblSqlCatalog.Name = "LblSqlCatalog"
        Me.LblSqlCatalog.Size = New System.Drawing.Size(172, 15)
        Me.LblSqlCatalog.TabIndex = 5
        Me.LblSqlCatalog.Text = "使用するデータベースの名前"
        '
        'TxtSqlServer
        '
        Me.TxtSqlServer.BackColor = System.Drawing.Color.White
        Me.TxtSqlServer.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.TxtSqlServer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtSqlServer.FocusAllSelect = False
        Me.TxtSqlServer.ForeColor = System.Drawing.Color.Black
        Me.TxtSqlServer.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.TxtSqlServer.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
        Me.TxtSqlServer.Location = New System.Drawing.Point(24, 47)
        Me.TxtSqlServer.Name = "TxtSqlServer"
        Me.TxtSqlServer.NeedValue = False
        Me.TxtSqlServer.PermitChars = ""
        Me.TxtSqlServer.Size = New System.Drawing.Size(330, 22)
        Me.TxtSqlServer.StopEnterBeep = False
        Me.TxtSqlServer.TabIndex = 0
        Me.TxtSqlServer.UseFitFont = False
        Me.TxtSqlServer.UseKeyFocusEnter = False
        Me.TxtSqlServer.UseKeyFocusTab = True
        Me.TxtSqlServer.UseReadOnlyColor = True
        '
        'LblSqlServer
        '
        Me.LblSqlServer.AutoSize = True
        Me.LblSqlServer.Location = New System.Drawing.Point(21, 29)
        Me.LblSqlServer.Name = "LblSqlServer"
        Me.LblSqlServer.Size = New System.Drawing.Size(125, 15)
        Me.LblSqlServer.TabIndex = 3
        Me.LblSqlServer.Text = "データベースサーバー"
        '
        'OfdMdbPath
        '
        Me.OfdMdbPath.DefaultExt = "mdb"
        Me.OfdMdbPath.Filter = "Microsoft Access ファイル|*.mdb|すべてのファイル|*.*"
        Me.OfdMdbPath.RestoreDirectory = True
        Me.OfdMdbPath.Title = "Microsoft Access ファイルの指定"
        '
        'BtnCancel
        '
        Me.BtnCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnCancel.BackFocus = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnCancel.BackFocusImage = Nothing
        Me.BtnCancel.DisenabledImage = Nothing
        Me.BtnCancel.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnCancel.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnCancel.ForeColor = System.Drawing.Color.White
        Me.BtnCancel.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BtnCancel.Image = CType(resources.GetObject("BtnCancel.Image"), System.Drawing.Image)
        Me.BtnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnCancel.IsInvertView = False
        Me.BtnCancel.Location = New System.Drawing.Point(780, 502)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.PaintFocusFrame = True
        Me.BtnCancel.Size = New System.Drawing.Size(90, 34)
        Me.BtnCancel.TabIndex = 4
        Me.BtnCancel.Text = "キャンセル"
        Me.BtnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnCancel.UseKeyFocusArrow = False
        Me.BtnCancel.UseKeyFocusEnter = False
        Me.BtnCancel.UseKeyFocusTab = True
        Me.BtnCancel.UseVisualStyleBackColor = False
        '
        'BtnOK
        '
        Me.BtnOK.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnOK.BackFocus = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnOK.BackFocusImage = Nothing
        Me.BtnOK.DisenabledImage = Nothing
        Me.BtnOK.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnOK.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnOK.ForeColor = System.Drawing.Color.White
        Me.BtnOK.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BtnOK.Image = CType(resources.GetObject("BtnOK.Image"), System.Drawing.Image)
        Me.BtnOK.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnOK.IsInvertView = False
        Me.BtnOK.Location = New System.Drawing.Point(12, 502)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.PaintFocusFrame = True
        Me.BtnOK.Size = New System.Drawing.Size(90, 34)
        Me.BtnOK.TabIndex = 3
        Me.BtnOK.Text = "OK"
        Me.BtnOK.UseKeyFocusArrow = False
        Me.BtnOK.UseKeyFocusEnter = False
        Me.BtnOK.UseKeyFocusTab = True
        Me.BtnOK.UseVisualStyleBackColor = False
        '
        'GrpMode
        '
        Me.GrpMode.Controls.Add(Me.RdoModeServer)
        Me.GrpMode.Controls.Add(Me.RdoModeSpecific)
        Me.GrpMode.Location = New System.Drawing.Point(480, 12)
        Me.GrpMode.Name = "GrpMode"
        Me.GrpMode.Size = New System.Drawing.Size(388, 100)
        Me.GrpMode.TabIndex = 1
        Me.GrpMode.TabStop = False
        Me.GrpMode.Text = "動作方法を選択してください。"
        '
        'RdoModeServer
        '
        Me.RdoModeServer.AutoSize = True
        Me.RdoModeServer.Location = New System.Drawing.Point(19, 57)
        Me.RdoModeServer.Name = "RdoModeServer"
        Me.RdoModeServer.Size = New System.Drawing.Size(276, 19)
        Me.RdoModeServer.TabIndex = 1
        Me.RdoModeServer.TabStop = True
        Me.RdoModeServer.Text = "登録されている全ての情報を参照して動作"
        Me.RdoModeServer.UseVisualStyleBackColor = True
        '
        'RdoModeSpecific
        '
        Me.RdoModeSpecific.AutoSize = True
        Me.RdoModeSpecific.Location = New System.Drawing.Point(19, 32)
        Me.RdoModeSpecific.Name = "RdoModeSpecific"
        Me.RdoModeSpecific.Size = New System.Drawing.Size(220, 19)
        Me.RdoModeSpecific.TabIndex = 0
        Me.RdoModeSpecific.TabStop = True
        Me.RdoModeSpecific.Text = "特定の投票区のみ参照して動作"
        Me.RdoModeSpecific.UseVisualStyleBackColor = True
        '
        'BtnSubServer
        '
        Me.BtnSubServer.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnSubServer.BackFocus = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnSubServer.BackFocusImage = Nothing
        Me.BtnSubServer.DisenabledImage = Nothing
        Me.BtnSubServer.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnSubServer.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnSubServer.ForeColor = System.Drawing.Color.White
        Me.BtnSubServer.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BtnSubServer.Image = CType(resources.GetObject("BtnSubServer.Image"), System.Drawing.Image)
        Me.BtnSubServer.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnSubServer.IsInvertView = False
        Me.BtnSubServer.Location = New System.Drawing.Point(347, 502)
        Me.BtnSubServer.Name = "BtnSubServer"
        Me.BtnSubServer.PaintFocusFrame = True
        Me.BtnSubServer.Size = New System.Drawing.Size(133, 34)
        Me.BtnSubServer.TabIndex = 20
        Me.BtnSubServer.Text = "サブサーバ接続"
        Me.BtnSubServer.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnSubServer.UseKeyFocusArrow = False
        Me.BtnSubServer.UseKeyFocusEnter = False
        Me.BtnSubServer.UseKeyFocusTab = True
        Me.BtnSubServer.UseVisualStyleBackColor = False
        '
        'BtnOption
        '
        Me.BtnOption.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnOption.BackFocus = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnOption.BackFocusImage = Nothing
        Me.BtnOption.DisenabledImage = Nothing
        Me.BtnOption.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnOption.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnOption.ForeColor = System.Drawing.Color.White
        Me.BtnOption.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BtnOption.Image = CType(resources.GetObject("BtnOption.Image"), System.Drawing.Image)
        Me.BtnOption.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnOption.IsInvertView = False
        Me.BtnOption.Location = New System.Drawing.Point(553, 502)
        Me.BtnOption.Name = "BtnOption"
        Me.BtnOption.PaintFocusFrame = True
        Me.BtnOption.Size = New System.Drawing.Size(124, 34)
        Me.BtnOption.TabIndex = 21
        Me.BtnOption.Text = "オプション設定"
        Me.BtnOption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnOption.UseKeyFocusArrow = False
        Me.BtnOption.UseKeyFocusEnter = False
        Me.BtnOption.UseKeyFocusTab = True
        Me.BtnOption.UseVisualStyleBackColor = False
        '
        '端末情報登録_接続設定
        '
        Me.ClientSize = New System.Drawing.Size(882, 548)
        Me.Controls.Add(Me.BtnOption)
        Me.Controls.Add(Me.BtnSubServer)
        Me.Controls.Add(Me.GrpMode)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.BtnOK)
        Me.Controls.Add(Me.GrpConnection)
        Me.Controls.Add(Me.GrpKind)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "端末情報登録_接続設定"
        Me.Text = "接続設定登録"
        Me.GrpKind.ResumeLayout(False)
        Me.GrpKind.PerformLayout()
        Me.GrpConnection.ResumeLayout(False)
        Me.GrpMdb.ResumeLayout(False)
        Me.GrpMdb.PerformLayout()
        Me.GrpSql.ResumeLayout(False)
        Me.GrpSql.PerformLayout()
        Me.GrpMode.ResumeLayout(False)
        Me.GrpMode.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GrpKind As System.Windows.Forms.GroupBox
    Friend WithEvents RdoKindMdb As System.Windows.Forms.RadioButton
    Friend WithEvents RdoKindSql As System.Windows.Forms.RadioButton
    Friend WithEvents GrpConnection As System.Windows.Forms.GroupBox
    Friend WithEvents GrpSql As System.Windows.Forms.GroupBox
    Friend WithEvents TxtSqlServer As Mirenia.ControlBasisTextbox
    Friend WithEvents LblSqlServer As System.Windows.Forms.Label
    Friend WithEvents LblSqlCatalog As System.Windows.Forms.Label
    Friend WithEvents ChkSqlPort As System.Windows.Forms.CheckBox
    Friend WithEvents TxtSqlPort As Mirenia.ControlBasisTextbox
    Friend WithEvents TxtSqlCatalog As Mirenia.ControlBasisTextbox
    Friend WithEvents LblSqlLogin As System.Windows.Forms.Label
    Friend WithEvents RdoSqlLoginWindows As System.Windows.Forms.RadioButton
    Friend WithEvents RdoSqlLoginServer As System.Windows.Forms.RadioButton
    Friend WithEvents TxtSqlPassword As Mirenia.ControlBasisTextbox
    Friend WithEvents LblSqlPassword As System.Windows.Forms.Label
    Friend WithEvents TxtSqlUserID As Mirenia.ControlBasisTextbox
    Friend WithEvents LblSqlUserID As System.Windows.Forms.Label
    Friend WithEvents GrpMdb As System.Windows.Forms.GroupBox
    Friend WithEvents LblMdbPath As System.Windows.Forms.Label
    Friend WithEvents TxtMdbPath As Mirenia.ControlBasisTextbox
    Friend WithEvents BtnMdbPath As Mirenia.ControlBasisButton
    Friend WithEvents TxtMdbPassword As Mirenia.ControlBasisTextbox
    Friend WithEvents LblMdbPassword As System.Windows.Forms.Label
    Friend WithEvents OfdMdbPath As System.Windows.Forms.OpenFileDialog
    Friend WithEvents BtnCancel As Mirenia.ControlBasisButton
    Friend WithEvents BtnOK As Mirenia.ControlBasisButton
    Friend WithEvents ChkMdbDouble As System.Windows.Forms.CheckBox
    Friend WithEvents TxtMdbPasswordSub As Mirenia.ControlBasisTextbox
    Friend WithEvents LblMdbPasswordSub As System.Windows.Forms.Label
    Friend WithEvents BtnMdbPathSub As Mirenia.ControlBasisButton
    Friend WithEvents TxtMdbPathSub As Mirenia.ControlBasisTextbox
    Friend WithEvents LblMdbPathSub As System.Windows.Forms.Label
    Friend WithEvents GrpMode As System.Windows.Forms.GroupBox
    Friend WithEvents RdoModeSpecific As System.Windows.Forms.RadioButton
    Friend WithEvents RdoModeServer As System.Windows.Forms.RadioButton
    Friend WithEvents BtnSubServer As Mirenia.ControlBasisButton
    Friend WithEvents BtnOption As Mirenia.ControlBasisButton
End Class
