<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.PanelMenu = New System.Windows.Forms.Panel()
        Me.btnSupport = New System.Windows.Forms.Button()
        Me.btnPayment = New System.Windows.Forms.Button()
        Me.grpLicense = New System.Windows.Forms.GroupBox()
        Me.lblExpire = New System.Windows.Forms.Label()
        Me.lblLoginId = New System.Windows.Forms.Label()
        Me.lblExpireTitle = New System.Windows.Forms.Label()
        Me.lblLoginTitle = New System.Windows.Forms.Label()
        Me.btnSettingsPage = New System.Windows.Forms.RadioButton()
        Me.btnGroupsPage = New System.Windows.Forms.RadioButton()
        Me.btnHomePage = New System.Windows.Forms.RadioButton()
        Me.lblProgramSub = New System.Windows.Forms.Label()
        Me.lblProgramName = New System.Windows.Forms.Label()
        Me.Panel_Home = New System.Windows.Forms.Panel()
        Me.grpRunOptions = New System.Windows.Forms.GroupBox()
        Me.lblRepeatHint = New System.Windows.Forms.Label()
        Me.nudRepeatCount = New System.Windows.Forms.NumericUpDown()
        Me.chkInfiniteLoop = New System.Windows.Forms.CheckBox()
        Me.lblGroupDelay = New System.Windows.Forms.Label()
        Me.nudGroupDelay = New System.Windows.Forms.NumericUpDown()
        Me.lblSendDelay = New System.Windows.Forms.Label()
        Me.nudSendDelay = New System.Windows.Forms.NumericUpDown()
        Me.btnStart = New System.Windows.Forms.Button()
        Me.lblLogTitle = New System.Windows.Forms.Label()
        Me.LOG_LIST = New System.Windows.Forms.ListBox()
        Me.Panel_Groups = New System.Windows.Forms.Panel()
        Me.grpSource = New System.Windows.Forms.GroupBox()
        Me.btnRefreshDialogs = New System.Windows.Forms.Button()
        Me.cboSourceMessage = New System.Windows.Forms.ComboBox()
        Me.lblSourceMessage = New System.Windows.Forms.Label()
        Me.cboSourceChat = New System.Windows.Forms.ComboBox()
        Me.lblSourceChat = New System.Windows.Forms.Label()
        Me.grpFolderEdit = New System.Windows.Forms.GroupBox()
        Me.btnMoveDown = New System.Windows.Forms.Button()
        Me.btnMoveUp = New System.Windows.Forms.Button()
        Me.btnDeleteGroup = New System.Windows.Forms.Button()
        Me.btnUpdateGroup = New System.Windows.Forms.Button()
        Me.btnAddGroup = New System.Windows.Forms.Button()
        Me.chkLeaveOnFailure = New System.Windows.Forms.CheckBox()
        Me.txtFolderLink = New System.Windows.Forms.TextBox()
        Me.lblFolderLink = New System.Windows.Forms.Label()
        Me.txtGroupName = New System.Windows.Forms.TextBox()
        Me.lblGroupName = New System.Windows.Forms.Label()
        Me.lvGroups = New System.Windows.Forms.ListView()
        Me.colOrder = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colRooms = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colLeaveFail = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colStatus = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colLink = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Panel_Setting = New System.Windows.Forms.Panel()
        Me.grpTelegram = New System.Windows.Forms.GroupBox()
        Me.btnTelegramApi = New System.Windows.Forms.Button()
        Me.btnImportSession = New System.Windows.Forms.Button()
        Me.btnClearSession = New System.Windows.Forms.Button()
        Me.lblSessionStatus = New System.Windows.Forms.Label()
        Me.lblTelegramStatus = New System.Windows.Forms.Label()
        Me.btnTelegramLogin = New System.Windows.Forms.Button()
        Me.txtPhone = New System.Windows.Forms.TextBox()
        Me.lblPhone = New System.Windows.Forms.Label()
        Me.txtApiHash = New System.Windows.Forms.TextBox()
        Me.lblApiHash = New System.Windows.Forms.Label()
        Me.txtApiId = New System.Windows.Forms.TextBox()
        Me.lblApiId = New System.Windows.Forms.Label()
        Me.lblSettingsNotice = New System.Windows.Forms.Label()
        Me.PanelMenu.SuspendLayout()
        Me.grpLicense.SuspendLayout()
        Me.Panel_Home.SuspendLayout()
        Me.grpRunOptions.SuspendLayout()
        CType(Me.nudRepeatCount, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudGroupDelay, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudSendDelay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_Groups.SuspendLayout()
        Me.grpSource.SuspendLayout()
        Me.grpFolderEdit.SuspendLayout()
        Me.Panel_Setting.SuspendLayout()
        Me.grpTelegram.SuspendLayout()
        Me.SuspendLayout()
        '
        'Timer1
        '
        Me.Timer1.Interval = 15000
        '
        'PanelMenu
        '
        Me.PanelMenu.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PanelMenu.BackColor = System.Drawing.Color.White
        Me.PanelMenu.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.PanelMenu.Controls.Add(Me.btnSupport)
        Me.PanelMenu.Controls.Add(Me.btnPayment)
        Me.PanelMenu.Controls.Add(Me.grpLicense)
        Me.PanelMenu.Controls.Add(Me.btnSettingsPage)
        Me.PanelMenu.Controls.Add(Me.btnGroupsPage)
        Me.PanelMenu.Controls.Add(Me.btnHomePage)
        Me.PanelMenu.Location = New System.Drawing.Point(12, 12)
        Me.PanelMenu.Name = "PanelMenu"
        Me.PanelMenu.Size = New System.Drawing.Size(167, 627)
        Me.PanelMenu.TabIndex = 0
        '
        'btnSupport
        '
        Me.btnSupport.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnSupport.Location = New System.Drawing.Point(0, 385)
        Me.btnSupport.Name = "btnSupport"
        Me.btnSupport.Size = New System.Drawing.Size(167, 30)
        Me.btnSupport.TabIndex = 6
        Me.btnSupport.Text = "문의"
        Me.btnSupport.UseVisualStyleBackColor = True
        '
        'btnPayment
        '
        Me.btnPayment.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnPayment.Location = New System.Drawing.Point(0, 350)
        Me.btnPayment.Name = "btnPayment"
        Me.btnPayment.Size = New System.Drawing.Size(167, 30)
        Me.btnPayment.TabIndex = 7
        Me.btnPayment.Text = "결제"
        Me.btnPayment.UseVisualStyleBackColor = True
        '
        'grpLicense
        '
        Me.grpLicense.Controls.Add(Me.lblExpire)
        Me.grpLicense.Controls.Add(Me.lblLoginId)
        Me.grpLicense.Controls.Add(Me.lblExpireTitle)
        Me.grpLicense.Controls.Add(Me.lblLoginTitle)
        Me.grpLicense.Location = New System.Drawing.Point(0, 234)
        Me.grpLicense.Name = "grpLicense"
        Me.grpLicense.Size = New System.Drawing.Size(167, 110)
        Me.grpLicense.TabIndex = 5
        Me.grpLicense.TabStop = False
        Me.grpLicense.Text = "정보"
        '
        'lblExpire
        '
        Me.lblExpire.AutoSize = True
        Me.lblExpire.Location = New System.Drawing.Point(11, 83)
        Me.lblExpire.MaximumSize = New System.Drawing.Size(150, 0)
        Me.lblExpire.Name = "lblExpire"
        Me.lblExpire.Size = New System.Drawing.Size(11, 12)
        Me.lblExpire.TabIndex = 3
        Me.lblExpire.Text = "-"
        '
        'lblLoginId
        '
        Me.lblLoginId.AutoSize = True
        Me.lblLoginId.Location = New System.Drawing.Point(11, 39)
        Me.lblLoginId.MaximumSize = New System.Drawing.Size(150, 0)
        Me.lblLoginId.Name = "lblLoginId"
        Me.lblLoginId.Size = New System.Drawing.Size(11, 12)
        Me.lblLoginId.TabIndex = 2
        Me.lblLoginId.Text = "-"
        '
        'lblExpireTitle
        '
        Me.lblExpireTitle.AutoSize = True
        Me.lblExpireTitle.ForeColor = System.Drawing.Color.DimGray
        Me.lblExpireTitle.Location = New System.Drawing.Point(4, 67)
        Me.lblExpireTitle.Name = "lblExpireTitle"
        Me.lblExpireTitle.Size = New System.Drawing.Size(41, 12)
        Me.lblExpireTitle.TabIndex = 1
        Me.lblExpireTitle.Text = "만료일 :"
        '
        'lblLoginTitle
        '
        Me.lblLoginTitle.AutoSize = True
        Me.lblLoginTitle.ForeColor = System.Drawing.Color.DimGray
        Me.lblLoginTitle.Location = New System.Drawing.Point(4, 23)
        Me.lblLoginTitle.Name = "lblLoginTitle"
        Me.lblLoginTitle.Size = New System.Drawing.Size(41, 12)
        Me.lblLoginTitle.TabIndex = 0
        Me.lblLoginTitle.Text = "로그인아이디 :"
        '
        'btnSettingsPage
        '
        Me.btnSettingsPage.Appearance = System.Windows.Forms.Appearance.Button
        Me.btnSettingsPage.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.btnSettingsPage.Location = New System.Drawing.Point(0, 156)
        Me.btnSettingsPage.Name = "btnSettingsPage"
        Me.btnSettingsPage.Size = New System.Drawing.Size(167, 72)
        Me.btnSettingsPage.TabIndex = 4
        Me.btnSettingsPage.Text = "프로그램 설정"
        Me.btnSettingsPage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSettingsPage.UseVisualStyleBackColor = True
        '
        'btnGroupsPage
        '
        Me.btnGroupsPage.Appearance = System.Windows.Forms.Appearance.Button
        Me.btnGroupsPage.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.btnGroupsPage.Location = New System.Drawing.Point(0, 78)
        Me.btnGroupsPage.Name = "btnGroupsPage"
        Me.btnGroupsPage.Size = New System.Drawing.Size(167, 72)
        Me.btnGroupsPage.TabIndex = 3
        Me.btnGroupsPage.Text = "발송 설정"
        Me.btnGroupsPage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnGroupsPage.UseVisualStyleBackColor = True
        '
        'btnHomePage
        '
        Me.btnHomePage.Appearance = System.Windows.Forms.Appearance.Button
        Me.btnHomePage.Checked = True
        Me.btnHomePage.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnHomePage.Location = New System.Drawing.Point(0, 0)
        Me.btnHomePage.Name = "btnHomePage"
        Me.btnHomePage.Size = New System.Drawing.Size(167, 72)
        Me.btnHomePage.TabIndex = 2
        Me.btnHomePage.TabStop = True
        Me.btnHomePage.Text = "홈"
        Me.btnHomePage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnHomePage.UseVisualStyleBackColor = True
        '
        'lblProgramSub
        '
        Me.lblProgramSub.AutoSize = True
        Me.lblProgramSub.ForeColor = System.Drawing.Color.Gray
        Me.lblProgramSub.Location = New System.Drawing.Point(14, 48)
        Me.lblProgramSub.Name = "lblProgramSub"
        Me.lblProgramSub.Size = New System.Drawing.Size(112, 12)
        Me.lblProgramSub.TabIndex = 1
        Me.lblProgramSub.Text = ""
        Me.lblProgramSub.Visible = False
        '
        'lblProgramName
        '
        Me.lblProgramName.AutoSize = True
        Me.lblProgramName.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblProgramName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.lblProgramName.Location = New System.Drawing.Point(12, 16)
        Me.lblProgramName.Name = "lblProgramName"
        Me.lblProgramName.Size = New System.Drawing.Size(155, 21)
        Me.lblProgramName.TabIndex = 0
        Me.lblProgramName.Text = ""
        Me.lblProgramName.Visible = False
        '
        'Panel_Home
        '
        Me.Panel_Home.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel_Home.BackColor = System.Drawing.Color.White
        Me.Panel_Home.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel_Home.Controls.Add(Me.btnStart)
        Me.Panel_Home.Controls.Add(Me.lblLogTitle)
        Me.Panel_Home.Controls.Add(Me.LOG_LIST)
        Me.Panel_Home.Location = New System.Drawing.Point(185, 12)
        Me.Panel_Home.Name = "Panel_Home"
        Me.Panel_Home.Size = New System.Drawing.Size(656, 627)
        Me.Panel_Home.TabIndex = 1
        '
        'grpRunOptions
        '
        Me.grpRunOptions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpRunOptions.Controls.Add(Me.lblRepeatHint)
        Me.grpRunOptions.Controls.Add(Me.nudRepeatCount)
        Me.grpRunOptions.Controls.Add(Me.chkInfiniteLoop)
        Me.grpRunOptions.Controls.Add(Me.lblGroupDelay)
        Me.grpRunOptions.Controls.Add(Me.nudGroupDelay)
        Me.grpRunOptions.Controls.Add(Me.lblSendDelay)
        Me.grpRunOptions.Controls.Add(Me.nudSendDelay)
        Me.grpRunOptions.Location = New System.Drawing.Point(12, 370)
        Me.grpRunOptions.Name = "grpRunOptions"
        Me.grpRunOptions.Size = New System.Drawing.Size(632, 112)
        Me.grpRunOptions.TabIndex = 0
        Me.grpRunOptions.TabStop = False
        Me.grpRunOptions.Text = "작업 옵션"
        '
        'lblRepeatHint
        '
        Me.lblRepeatHint.AutoSize = True
        Me.lblRepeatHint.Location = New System.Drawing.Point(491, 72)
        Me.lblRepeatHint.Name = "lblRepeatHint"
        Me.lblRepeatHint.Size = New System.Drawing.Size(74, 12)
        Me.lblRepeatHint.TabIndex = 6
        Me.lblRepeatHint.Text = "회 반복 후 종료"
        '
        'nudRepeatCount
        '
        Me.nudRepeatCount.Location = New System.Drawing.Point(420, 69)
        Me.nudRepeatCount.Maximum = New Decimal(New Integer() {99999, 0, 0, 0})
        Me.nudRepeatCount.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudRepeatCount.Name = "nudRepeatCount"
        Me.nudRepeatCount.Size = New System.Drawing.Size(62, 21)
        Me.nudRepeatCount.TabIndex = 5
        Me.nudRepeatCount.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'chkInfiniteLoop
        '
        Me.chkInfiniteLoop.AutoSize = True
        Me.chkInfiniteLoop.Checked = True
        Me.chkInfiniteLoop.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkInfiniteLoop.Location = New System.Drawing.Point(420, 31)
        Me.chkInfiniteLoop.Name = "chkInfiniteLoop"
        Me.chkInfiniteLoop.Size = New System.Drawing.Size(76, 16)
        Me.chkInfiniteLoop.TabIndex = 4
        Me.chkInfiniteLoop.Text = "무한 반복"
        Me.chkInfiniteLoop.UseVisualStyleBackColor = True
        '
        'lblGroupDelay
        '
        Me.lblGroupDelay.AutoSize = True
        Me.lblGroupDelay.Location = New System.Drawing.Point(18, 73)
        Me.lblGroupDelay.Name = "lblGroupDelay"
        Me.lblGroupDelay.Size = New System.Drawing.Size(129, 12)
        Me.lblGroupDelay.TabIndex = 3
        Me.lblGroupDelay.Text = "폴더 그룹 사이 대기(초)"
        '
        'nudGroupDelay
        '
        Me.nudGroupDelay.Location = New System.Drawing.Point(168, 69)
        Me.nudGroupDelay.Maximum = New Decimal(New Integer() {86400, 0, 0, 0})
        Me.nudGroupDelay.Name = "nudGroupDelay"
        Me.nudGroupDelay.Size = New System.Drawing.Size(90, 21)
        Me.nudGroupDelay.TabIndex = 2
        Me.nudGroupDelay.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'lblSendDelay
        '
        Me.lblSendDelay.AutoSize = True
        Me.lblSendDelay.Location = New System.Drawing.Point(18, 32)
        Me.lblSendDelay.Name = "lblSendDelay"
        Me.lblSendDelay.Size = New System.Drawing.Size(117, 12)
        Me.lblSendDelay.TabIndex = 1
        Me.lblSendDelay.Text = "방 사이 발송 대기(초)"
        '
        'nudSendDelay
        '
        Me.nudSendDelay.Location = New System.Drawing.Point(168, 28)
        Me.nudSendDelay.Maximum = New Decimal(New Integer() {86400, 0, 0, 0})
        Me.nudSendDelay.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudSendDelay.Name = "nudSendDelay"
        Me.nudSendDelay.Size = New System.Drawing.Size(90, 21)
        Me.nudSendDelay.TabIndex = 0
        Me.nudSendDelay.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'btnStart
        '
        Me.btnStart.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnStart.Font = New System.Drawing.Font("굴림", 9.75!)
        Me.btnStart.Location = New System.Drawing.Point(516, 11)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(129, 46)
        Me.btnStart.TabIndex = 2
        Me.btnStart.Text = "작업시작"
        Me.btnStart.UseVisualStyleBackColor = True
        '
        'lblLogTitle
        '
        Me.lblLogTitle.AutoSize = True
        Me.lblLogTitle.Font = New System.Drawing.Font("굴림", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblLogTitle.Location = New System.Drawing.Point(10, 44)
        Me.lblLogTitle.Name = "lblLogTitle"
        Me.lblLogTitle.Size = New System.Drawing.Size(31, 13)
        Me.lblLogTitle.TabIndex = 3
        Me.lblLogTitle.Text = "LOG"
        '
        'LOG_LIST
        '
        Me.LOG_LIST.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LOG_LIST.BackColor = System.Drawing.Color.WhiteSmoke
        Me.LOG_LIST.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LOG_LIST.Font = New System.Drawing.Font("맑은 고딕", 9.75!)
        Me.LOG_LIST.ForeColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.LOG_LIST.FormattingEnabled = True
        Me.LOG_LIST.HorizontalScrollbar = True
        Me.LOG_LIST.ItemHeight = 17
        Me.LOG_LIST.Location = New System.Drawing.Point(12, 61)
        Me.LOG_LIST.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LOG_LIST.Name = "LOG_LIST"
        Me.LOG_LIST.ScrollAlwaysVisible = True
        Me.LOG_LIST.Size = New System.Drawing.Size(633, 563)
        Me.LOG_LIST.TabIndex = 4
        '
        'Panel_Groups
        '
        Me.Panel_Groups.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel_Groups.BackColor = System.Drawing.Color.White
        Me.Panel_Groups.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel_Groups.Controls.Add(Me.grpSource)
        Me.Panel_Groups.Controls.Add(Me.grpFolderEdit)
        Me.Panel_Groups.Controls.Add(Me.lvGroups)
        Me.Panel_Groups.Location = New System.Drawing.Point(1850, 1200)
        Me.Panel_Groups.Name = "Panel_Groups"
        Me.Panel_Groups.Size = New System.Drawing.Size(656, 627)
        Me.Panel_Groups.TabIndex = 2
        '
        'grpSource
        '
        Me.grpSource.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpSource.Controls.Add(Me.btnRefreshDialogs)
        Me.grpSource.Controls.Add(Me.cboSourceMessage)
        Me.grpSource.Controls.Add(Me.lblSourceMessage)
        Me.grpSource.Controls.Add(Me.cboSourceChat)
        Me.grpSource.Controls.Add(Me.lblSourceChat)
        Me.grpSource.Location = New System.Drawing.Point(12, 12)
        Me.grpSource.Name = "grpSource"
        Me.grpSource.Size = New System.Drawing.Size(632, 100)
        Me.grpSource.TabIndex = 0
        Me.grpSource.TabStop = False
        Me.grpSource.Text = "전달 원본"
        '
        'btnRefreshDialogs
        '
        Me.btnRefreshDialogs.Location = New System.Drawing.Point(522, 27)
        Me.btnRefreshDialogs.Name = "btnRefreshDialogs"
        Me.btnRefreshDialogs.Size = New System.Drawing.Size(92, 48)
        Me.btnRefreshDialogs.TabIndex = 4
        Me.btnRefreshDialogs.Text = "새로고침"
        Me.btnRefreshDialogs.UseVisualStyleBackColor = True
        '
        'cboSourceMessage
        '
        Me.cboSourceMessage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSourceMessage.FormattingEnabled = True
        Me.cboSourceMessage.Location = New System.Drawing.Point(286, 48)
        Me.cboSourceMessage.Name = "cboSourceMessage"
        Me.cboSourceMessage.Size = New System.Drawing.Size(218, 20)
        Me.cboSourceMessage.TabIndex = 3
        '
        'lblSourceMessage
        '
        Me.lblSourceMessage.AutoSize = True
        Me.lblSourceMessage.Location = New System.Drawing.Point(284, 27)
        Me.lblSourceMessage.Name = "lblSourceMessage"
        Me.lblSourceMessage.Size = New System.Drawing.Size(89, 12)
        Me.lblSourceMessage.TabIndex = 2
        Me.lblSourceMessage.Text = "전달할 메시지"
        '
        'cboSourceChat
        '
        Me.cboSourceChat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSourceChat.FormattingEnabled = True
        Me.cboSourceChat.Location = New System.Drawing.Point(20, 48)
        Me.cboSourceChat.Name = "cboSourceChat"
        Me.cboSourceChat.Size = New System.Drawing.Size(248, 20)
        Me.cboSourceChat.TabIndex = 1
        '
        'lblSourceChat
        '
        Me.lblSourceChat.AutoSize = True
        Me.lblSourceChat.Location = New System.Drawing.Point(18, 27)
        Me.lblSourceChat.Name = "lblSourceChat"
        Me.lblSourceChat.Size = New System.Drawing.Size(77, 12)
        Me.lblSourceChat.TabIndex = 0
        Me.lblSourceChat.Text = "원본 채팅방"
        '
        'grpFolderEdit
        '
        Me.grpFolderEdit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpFolderEdit.Controls.Add(Me.btnMoveDown)
        Me.grpFolderEdit.Controls.Add(Me.btnMoveUp)
        Me.grpFolderEdit.Controls.Add(Me.btnDeleteGroup)
        Me.grpFolderEdit.Controls.Add(Me.btnUpdateGroup)
        Me.grpFolderEdit.Controls.Add(Me.btnAddGroup)
        Me.grpFolderEdit.Controls.Add(Me.chkLeaveOnFailure)
        Me.grpFolderEdit.Controls.Add(Me.txtFolderLink)
        Me.grpFolderEdit.Controls.Add(Me.lblFolderLink)
        Me.grpFolderEdit.Controls.Add(Me.txtGroupName)
        Me.grpFolderEdit.Controls.Add(Me.lblGroupName)
        Me.grpFolderEdit.Location = New System.Drawing.Point(12, 121)
        Me.grpFolderEdit.Name = "grpFolderEdit"
        Me.grpFolderEdit.Size = New System.Drawing.Size(632, 168)
        Me.grpFolderEdit.TabIndex = 1
        Me.grpFolderEdit.TabStop = False
        Me.grpFolderEdit.Text = "폴더 그룹 등록"
        '
        'btnMoveDown
        '
        Me.btnMoveDown.Location = New System.Drawing.Point(516, 124)
        Me.btnMoveDown.Name = "btnMoveDown"
        Me.btnMoveDown.Size = New System.Drawing.Size(93, 28)
        Me.btnMoveDown.TabIndex = 9
        Me.btnMoveDown.Text = "아래로"
        Me.btnMoveDown.UseVisualStyleBackColor = True
        '
        'btnMoveUp
        '
        Me.btnMoveUp.Location = New System.Drawing.Point(417, 124)
        Me.btnMoveUp.Name = "btnMoveUp"
        Me.btnMoveUp.Size = New System.Drawing.Size(93, 28)
        Me.btnMoveUp.TabIndex = 8
        Me.btnMoveUp.Text = "위로"
        Me.btnMoveUp.UseVisualStyleBackColor = True
        '
        'btnDeleteGroup
        '
        Me.btnDeleteGroup.Location = New System.Drawing.Point(318, 124)
        Me.btnDeleteGroup.Name = "btnDeleteGroup"
        Me.btnDeleteGroup.Size = New System.Drawing.Size(93, 28)
        Me.btnDeleteGroup.TabIndex = 7
        Me.btnDeleteGroup.Text = "삭제"
        Me.btnDeleteGroup.UseVisualStyleBackColor = True
        '
        'btnUpdateGroup
        '
        Me.btnUpdateGroup.Location = New System.Drawing.Point(219, 124)
        Me.btnUpdateGroup.Name = "btnUpdateGroup"
        Me.btnUpdateGroup.Size = New System.Drawing.Size(93, 28)
        Me.btnUpdateGroup.TabIndex = 6
        Me.btnUpdateGroup.Text = "수정"
        Me.btnUpdateGroup.UseVisualStyleBackColor = True
        '
        'btnAddGroup
        '
        Me.btnAddGroup.Location = New System.Drawing.Point(120, 124)
        Me.btnAddGroup.Name = "btnAddGroup"
        Me.btnAddGroup.Size = New System.Drawing.Size(93, 28)
        Me.btnAddGroup.TabIndex = 5
        Me.btnAddGroup.Text = "추가"
        Me.btnAddGroup.UseVisualStyleBackColor = True
        '
        'chkLeaveOnFailure
        '
        Me.chkLeaveOnFailure.AutoSize = True
        Me.chkLeaveOnFailure.Checked = True
        Me.chkLeaveOnFailure.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkLeaveOnFailure.Location = New System.Drawing.Point(20, 91)
        Me.chkLeaveOnFailure.Name = "chkLeaveOnFailure"
        Me.chkLeaveOnFailure.Size = New System.Drawing.Size(264, 16)
        Me.chkLeaveOnFailure.TabIndex = 4
        Me.chkLeaveOnFailure.Text = "발송 실패 방이 있어도 폴더 제거 + 방 나가기"
        Me.chkLeaveOnFailure.UseVisualStyleBackColor = True
        '
        'txtFolderLink
        '
        Me.txtFolderLink.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFolderLink.Location = New System.Drawing.Point(278, 52)
        Me.txtFolderLink.Name = "txtFolderLink"
        Me.txtFolderLink.Size = New System.Drawing.Size(336, 21)
        Me.txtFolderLink.TabIndex = 3
        '
        'lblFolderLink
        '
        Me.lblFolderLink.AutoSize = True
        Me.lblFolderLink.Location = New System.Drawing.Point(276, 28)
        Me.lblFolderLink.Name = "lblFolderLink"
        Me.lblFolderLink.Size = New System.Drawing.Size(117, 12)
        Me.lblFolderLink.TabIndex = 2
        Me.lblFolderLink.Text = "Telegram 폴더 링크"
        '
        'txtGroupName
        '
        Me.txtGroupName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtGroupName.Location = New System.Drawing.Point(20, 52)
        Me.txtGroupName.Name = "txtGroupName"
        Me.txtGroupName.Size = New System.Drawing.Size(235, 21)
        Me.txtGroupName.TabIndex = 1
        '
        'lblGroupName
        '
        Me.lblGroupName.AutoSize = True
        Me.lblGroupName.Location = New System.Drawing.Point(18, 28)
        Me.lblGroupName.Name = "lblGroupName"
        Me.lblGroupName.Size = New System.Drawing.Size(57, 12)
        Me.lblGroupName.TabIndex = 0
        Me.lblGroupName.Text = "그룹 이름"
        '
        'lvGroups
        '
        Me.lvGroups.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvGroups.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lvGroups.CheckBoxes = True
        Me.lvGroups.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colOrder, Me.colName, Me.colRooms, Me.colLeaveFail, Me.colStatus, Me.colLink})
        Me.lvGroups.FullRowSelect = True
        Me.lvGroups.GridLines = True
        Me.lvGroups.HideSelection = False
        Me.lvGroups.Location = New System.Drawing.Point(12, 299)
        Me.lvGroups.MultiSelect = False
        Me.lvGroups.Name = "lvGroups"
        Me.lvGroups.Size = New System.Drawing.Size(632, 314)
        Me.lvGroups.TabIndex = 2
        Me.lvGroups.UseCompatibleStateImageBehavior = False
        Me.lvGroups.View = System.Windows.Forms.View.Details
        '
        'colOrder
        '
        Me.colOrder.Text = "순번"
        Me.colOrder.Width = 48
        '
        'colName
        '
        Me.colName.Text = "그룹명"
        Me.colName.Width = 105
        '
        'colRooms
        '
        Me.colRooms.Text = "방 수"
        Me.colRooms.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.colRooms.Width = 55
        '
        'colLeaveFail
        '
        Me.colLeaveFail.Text = "실패 시 나가기"
        Me.colLeaveFail.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.colLeaveFail.Width = 85
        '
        'colStatus
        '
        Me.colStatus.Text = "상태"
        Me.colStatus.Width = 95
        '
        'colLink
        '
        Me.colLink.Text = "폴더 링크"
        Me.colLink.Width = 220
        '
        'Panel_Setting
        '
        Me.Panel_Setting.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel_Setting.BackColor = System.Drawing.Color.White
        Me.Panel_Setting.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel_Setting.Controls.Add(Me.grpRunOptions)
        Me.Panel_Setting.Controls.Add(Me.grpTelegram)
        Me.Panel_Setting.Controls.Add(Me.lblSettingsNotice)
        Me.Panel_Setting.Location = New System.Drawing.Point(1850, 1200)
        Me.Panel_Setting.Name = "Panel_Setting"
        Me.Panel_Setting.Size = New System.Drawing.Size(656, 627)
        Me.Panel_Setting.TabIndex = 3
        '
        'grpTelegram
        '
        Me.grpTelegram.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpTelegram.Controls.Add(Me.btnTelegramApi)
        Me.grpTelegram.Controls.Add(Me.btnImportSession)
        Me.grpTelegram.Controls.Add(Me.btnClearSession)
        Me.grpTelegram.Controls.Add(Me.lblSessionStatus)
        Me.grpTelegram.Controls.Add(Me.lblTelegramStatus)
        Me.grpTelegram.Controls.Add(Me.btnTelegramLogin)
        Me.grpTelegram.Controls.Add(Me.txtPhone)
        Me.grpTelegram.Controls.Add(Me.lblPhone)
        Me.grpTelegram.Controls.Add(Me.txtApiHash)
        Me.grpTelegram.Controls.Add(Me.lblApiHash)
        Me.grpTelegram.Controls.Add(Me.txtApiId)
        Me.grpTelegram.Controls.Add(Me.lblApiId)
        Me.grpTelegram.Location = New System.Drawing.Point(12, 52)
        Me.grpTelegram.Name = "grpTelegram"
        Me.grpTelegram.Size = New System.Drawing.Size(632, 300)
        Me.grpTelegram.TabIndex = 1
        Me.grpTelegram.TabStop = False
        Me.grpTelegram.Text = "Telegram 사용자 API"
        '
        'btnTelegramApi
        '
        Me.btnTelegramApi.Location = New System.Drawing.Point(438, 165)
        Me.btnTelegramApi.Name = "btnTelegramApi"
        Me.btnTelegramApi.Size = New System.Drawing.Size(172, 38)
        Me.btnTelegramApi.TabIndex = 10
        Me.btnTelegramApi.Text = "my.telegram.org 열기"
        Me.btnTelegramApi.UseVisualStyleBackColor = True
        '
        'btnImportSession
        '
        Me.btnImportSession.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnImportSession.Location = New System.Drawing.Point(258, 165)
        Me.btnImportSession.Name = "btnImportSession"
        Me.btnImportSession.Size = New System.Drawing.Size(172, 38)
        Me.btnImportSession.TabIndex = 9
        Me.btnImportSession.Text = "기존 세션 불러오기"
        Me.btnImportSession.UseVisualStyleBackColor = True
        '
        'btnClearSession
        '
        Me.btnClearSession.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnClearSession.Location = New System.Drawing.Point(258, 210)
        Me.btnClearSession.Name = "btnClearSession"
        Me.btnClearSession.Size = New System.Drawing.Size(172, 30)
        Me.btnClearSession.TabIndex = 11
        Me.btnClearSession.Text = "세션 연결 해제"
        Me.btnClearSession.UseVisualStyleBackColor = True
        '
        'lblSessionStatus
        '
        Me.lblSessionStatus.AutoSize = True
        Me.lblSessionStatus.ForeColor = System.Drawing.Color.DimGray
        Me.lblSessionStatus.Location = New System.Drawing.Point(18, 272)
        Me.lblSessionStatus.Name = "lblSessionStatus"
        Me.lblSessionStatus.Size = New System.Drawing.Size(190, 12)
        Me.lblSessionStatus.TabIndex = 8
        Me.lblSessionStatus.Text = "세션 : 없음 - 새 로그인 시 자동 생성"
        '
        'lblTelegramStatus
        '
        Me.lblTelegramStatus.AutoSize = True
        Me.lblTelegramStatus.ForeColor = System.Drawing.Color.DimGray
        Me.lblTelegramStatus.Location = New System.Drawing.Point(18, 250)
        Me.lblTelegramStatus.Name = "lblTelegramStatus"
        Me.lblTelegramStatus.Size = New System.Drawing.Size(119, 12)
        Me.lblTelegramStatus.TabIndex = 7
        Me.lblTelegramStatus.Text = "Telegram : 미로그인"
        '
        'btnTelegramLogin
        '
        Me.btnTelegramLogin.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnTelegramLogin.Location = New System.Drawing.Point(20, 165)
        Me.btnTelegramLogin.Name = "btnTelegramLogin"
        Me.btnTelegramLogin.Size = New System.Drawing.Size(230, 38)
        Me.btnTelegramLogin.TabIndex = 6
        Me.btnTelegramLogin.Text = "Telegram 로그인 / 재연결"
        Me.btnTelegramLogin.UseVisualStyleBackColor = True
        '
        'txtPhone
        '
        Me.txtPhone.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPhone.Location = New System.Drawing.Point(455, 108)
        Me.txtPhone.Name = "txtPhone"
        Me.txtPhone.Size = New System.Drawing.Size(155, 21)
        Me.txtPhone.TabIndex = 5
        '
        'lblPhone
        '
        Me.lblPhone.AutoSize = True
        Me.lblPhone.Location = New System.Drawing.Point(453, 82)
        Me.lblPhone.Name = "lblPhone"
        Me.lblPhone.Size = New System.Drawing.Size(93, 12)
        Me.lblPhone.TabIndex = 4
        Me.lblPhone.Text = "전화번호(+82...)"
        '
        'txtApiHash
        '
        Me.txtApiHash.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtApiHash.Location = New System.Drawing.Point(185, 108)
        Me.txtApiHash.Name = "txtApiHash"
        Me.txtApiHash.Size = New System.Drawing.Size(250, 21)
        Me.txtApiHash.TabIndex = 3
        '
        'lblApiHash
        '
        Me.lblApiHash.AutoSize = True
        Me.lblApiHash.Location = New System.Drawing.Point(183, 82)
        Me.lblApiHash.Name = "lblApiHash"
        Me.lblApiHash.Size = New System.Drawing.Size(56, 12)
        Me.lblApiHash.TabIndex = 2
        Me.lblApiHash.Text = "API Hash"
        '
        'txtApiId
        '
        Me.txtApiId.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtApiId.Location = New System.Drawing.Point(20, 108)
        Me.txtApiId.Name = "txtApiId"
        Me.txtApiId.Size = New System.Drawing.Size(145, 21)
        Me.txtApiId.TabIndex = 1
        '
        'lblApiId
        '
        Me.lblApiId.AutoSize = True
        Me.lblApiId.Location = New System.Drawing.Point(18, 82)
        Me.lblApiId.Name = "lblApiId"
        Me.lblApiId.Size = New System.Drawing.Size(41, 12)
        Me.lblApiId.TabIndex = 0
        Me.lblApiId.Text = "API ID"
        '
        'lblSettingsNotice
        '
        Me.lblSettingsNotice.AutoSize = True
        Me.lblSettingsNotice.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblSettingsNotice.ForeColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.lblSettingsNotice.Location = New System.Drawing.Point(12, 18)
        Me.lblSettingsNotice.Name = "lblSettingsNotice"
        Me.lblSettingsNotice.Size = New System.Drawing.Size(539, 15)
        Me.lblSettingsNotice.TabIndex = 0
        Me.lblSettingsNotice.Text = "폴더 입장 직후 해당 폴더의 대상 방 알림을 자동으로 끄고, 전달 발송 후 폴더를 제거합니다."
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(853, 651)
        Me.Controls.Add(Me.Panel_Setting)
        Me.Controls.Add(Me.Panel_Groups)
        Me.Controls.Add(Me.Panel_Home)
        Me.Controls.Add(Me.PanelMenu)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(869, 690)
        Me.MinimumSize = New System.Drawing.Size(500, 480)
        Me.MaximizeBox = True
        Me.Name = "Form1"
        Me.ShowIcon = True
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = PROGRAM_NAME
        Me.PanelMenu.ResumeLayout(False)
        Me.PanelMenu.PerformLayout()
        Me.grpLicense.ResumeLayout(False)
        Me.grpLicense.PerformLayout()
        Me.Panel_Home.ResumeLayout(False)
        Me.Panel_Home.PerformLayout()
        Me.grpRunOptions.ResumeLayout(False)
        Me.grpRunOptions.PerformLayout()
        CType(Me.nudRepeatCount, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudGroupDelay, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudSendDelay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_Groups.ResumeLayout(False)
        Me.grpSource.ResumeLayout(False)
        Me.grpSource.PerformLayout()
        Me.grpFolderEdit.ResumeLayout(False)
        Me.grpFolderEdit.PerformLayout()
        Me.Panel_Setting.ResumeLayout(False)
        Me.Panel_Setting.PerformLayout()
        Me.grpTelegram.ResumeLayout(False)
        Me.grpTelegram.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents PanelMenu As System.Windows.Forms.Panel
    Friend WithEvents btnSupport As System.Windows.Forms.Button
    Friend WithEvents btnPayment As System.Windows.Forms.Button
    Friend WithEvents grpLicense As System.Windows.Forms.GroupBox
    Friend WithEvents lblExpire As System.Windows.Forms.Label
    Friend WithEvents lblLoginId As System.Windows.Forms.Label
    Friend WithEvents lblExpireTitle As System.Windows.Forms.Label
    Friend WithEvents lblLoginTitle As System.Windows.Forms.Label
    Friend WithEvents btnSettingsPage As System.Windows.Forms.RadioButton
    Friend WithEvents btnGroupsPage As System.Windows.Forms.RadioButton
    Friend WithEvents btnHomePage As System.Windows.Forms.RadioButton
    Friend WithEvents lblProgramSub As System.Windows.Forms.Label
    Friend WithEvents lblProgramName As System.Windows.Forms.Label
    Friend WithEvents Panel_Home As System.Windows.Forms.Panel
    Friend WithEvents grpRunOptions As System.Windows.Forms.GroupBox
    Friend WithEvents lblRepeatHint As System.Windows.Forms.Label
    Friend WithEvents nudRepeatCount As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkInfiniteLoop As System.Windows.Forms.CheckBox
    Friend WithEvents lblGroupDelay As System.Windows.Forms.Label
    Friend WithEvents nudGroupDelay As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblSendDelay As System.Windows.Forms.Label
    Friend WithEvents nudSendDelay As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents lblLogTitle As System.Windows.Forms.Label
    Friend WithEvents LOG_LIST As System.Windows.Forms.ListBox
    Friend WithEvents Panel_Groups As System.Windows.Forms.Panel
    Friend WithEvents grpSource As System.Windows.Forms.GroupBox
    Friend WithEvents btnRefreshDialogs As System.Windows.Forms.Button
    Friend WithEvents cboSourceMessage As System.Windows.Forms.ComboBox
    Friend WithEvents lblSourceMessage As System.Windows.Forms.Label
    Friend WithEvents cboSourceChat As System.Windows.Forms.ComboBox
    Friend WithEvents lblSourceChat As System.Windows.Forms.Label
    Friend WithEvents grpFolderEdit As System.Windows.Forms.GroupBox
    Friend WithEvents btnMoveDown As System.Windows.Forms.Button
    Friend WithEvents btnMoveUp As System.Windows.Forms.Button
    Friend WithEvents btnDeleteGroup As System.Windows.Forms.Button
    Friend WithEvents btnUpdateGroup As System.Windows.Forms.Button
    Friend WithEvents btnAddGroup As System.Windows.Forms.Button
    Friend WithEvents chkLeaveOnFailure As System.Windows.Forms.CheckBox
    Friend WithEvents txtFolderLink As System.Windows.Forms.TextBox
    Friend WithEvents lblFolderLink As System.Windows.Forms.Label
    Friend WithEvents txtGroupName As System.Windows.Forms.TextBox
    Friend WithEvents lblGroupName As System.Windows.Forms.Label
    Friend WithEvents lvGroups As System.Windows.Forms.ListView
    Friend WithEvents colOrder As System.Windows.Forms.ColumnHeader
    Friend WithEvents colName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colRooms As System.Windows.Forms.ColumnHeader
    Friend WithEvents colLeaveFail As System.Windows.Forms.ColumnHeader
    Friend WithEvents colStatus As System.Windows.Forms.ColumnHeader
    Friend WithEvents colLink As System.Windows.Forms.ColumnHeader
    Friend WithEvents Panel_Setting As System.Windows.Forms.Panel
    Friend WithEvents grpTelegram As System.Windows.Forms.GroupBox
    Friend WithEvents btnTelegramApi As System.Windows.Forms.Button
    Friend WithEvents btnImportSession As System.Windows.Forms.Button
    Friend WithEvents btnClearSession As System.Windows.Forms.Button
    Friend WithEvents lblSessionStatus As System.Windows.Forms.Label
    Friend WithEvents lblTelegramStatus As System.Windows.Forms.Label
    Friend WithEvents btnTelegramLogin As System.Windows.Forms.Button
    Friend WithEvents txtPhone As System.Windows.Forms.TextBox
    Friend WithEvents lblPhone As System.Windows.Forms.Label
    Friend WithEvents txtApiHash As System.Windows.Forms.TextBox
    Friend WithEvents lblApiHash As System.Windows.Forms.Label
    Friend WithEvents txtApiId As System.Windows.Forms.TextBox
    Friend WithEvents lblApiId As System.Windows.Forms.Label
    Friend WithEvents lblSettingsNotice As System.Windows.Forms.Label
End Class
