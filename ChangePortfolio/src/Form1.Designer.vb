<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Форма переопределяет dispose для очистки списка компонентов.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.btnConnect = New System.Windows.Forms.Button
        Me.lbConsole = New System.Windows.Forms.ListBox
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.btnDisconnect = New System.Windows.Forms.Button
        Me.dgClients = New System.Windows.Forms.DataGridView
        Me.clmnUsers = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.clmnCode = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dgAccount = New System.Windows.Forms.DataGridView
        Me.clmnTradeboard = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.clmnAccount = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.clmnCodes = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.btnAccounts = New System.Windows.Forms.Button
        Me.tbCode = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnPortfolio = New System.Windows.Forms.Button
        Me.dgPortfolio = New System.Windows.Forms.DataGridView
        Me.clmnInstrument = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.clmnPortfolio = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Label2 = New System.Windows.Forms.Label
        Me.cbTradeboard = New System.Windows.Forms.ComboBox
        Me.btnSend = New System.Windows.Forms.Button
        Me.tbInstrumentName = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.numValue = New System.Windows.Forms.NumericUpDown
        Me.Label4 = New System.Windows.Forms.Label
        Me.rbIncrease = New System.Windows.Forms.RadioButton
        Me.rbDecrease = New System.Windows.Forms.RadioButton
        Me.tbTradeboard = New System.Windows.Forms.TextBox
        Me.clmnRid = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Label5 = New System.Windows.Forms.Label
        Me.tbLogin = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.tbPassword = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.tbServer = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.tbPort = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        CType(Me.dgClients, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgAccount, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgPortfolio, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numValue, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnConnect
        '
        Me.btnConnect.Location = New System.Drawing.Point(12, 63)
        Me.btnConnect.Name = "btnConnect"
        Me.btnConnect.Size = New System.Drawing.Size(75, 23)
        Me.btnConnect.TabIndex = 0
        Me.btnConnect.Text = "Connect"
        Me.btnConnect.UseVisualStyleBackColor = True
        '
        'lbConsole
        '
        Me.lbConsole.FormattingEnabled = True
        Me.lbConsole.Location = New System.Drawing.Point(12, 498)
        Me.lbConsole.Name = "lbConsole"
        Me.lbConsole.Size = New System.Drawing.Size(897, 95)
        Me.lbConsole.TabIndex = 1
        '
        'Timer1
        '
        Me.Timer1.Interval = 1
        '
        'btnDisconnect
        '
        Me.btnDisconnect.Enabled = False
        Me.btnDisconnect.Location = New System.Drawing.Point(12, 88)
        Me.btnDisconnect.Name = "btnDisconnect"
        Me.btnDisconnect.Size = New System.Drawing.Size(75, 23)
        Me.btnDisconnect.TabIndex = 2
        Me.btnDisconnect.Text = "Disconnect"
        Me.btnDisconnect.UseVisualStyleBackColor = True
        '
        'dgClients
        '
        Me.dgClients.AllowUserToAddRows = False
        Me.dgClients.AllowUserToDeleteRows = False
        Me.dgClients.AllowUserToResizeRows = False
        Me.dgClients.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgClients.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.clmnUsers, Me.clmnCode})
        Me.dgClients.Location = New System.Drawing.Point(12, 118)
        Me.dgClients.MultiSelect = False
        Me.dgClients.Name = "dgClients"
        Me.dgClients.ReadOnly = True
        Me.dgClients.Size = New System.Drawing.Size(253, 374)
        Me.dgClients.TabIndex = 3
        '
        'clmnUsers
        '
        Me.clmnUsers.HeaderText = "Users"
        Me.clmnUsers.Name = "clmnUsers"
        Me.clmnUsers.ReadOnly = True
        '
        'clmnCode
        '
        Me.clmnCode.HeaderText = "Code"
        Me.clmnCode.Name = "clmnCode"
        Me.clmnCode.ReadOnly = True
        '
        'dgAccount
        '
        Me.dgAccount.AllowUserToAddRows = False
        Me.dgAccount.AllowUserToDeleteRows = False
        Me.dgAccount.AllowUserToResizeRows = False
        Me.dgAccount.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgAccount.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.clmnTradeboard, Me.clmnAccount, Me.clmnCodes})
        Me.dgAccount.Location = New System.Drawing.Point(271, 41)
        Me.dgAccount.MultiSelect = False
        Me.dgAccount.Name = "dgAccount"
        Me.dgAccount.ReadOnly = True
        Me.dgAccount.Size = New System.Drawing.Size(286, 451)
        Me.dgAccount.TabIndex = 4
        '
        'clmnTradeboard
        '
        Me.clmnTradeboard.HeaderText = "Tradeboard"
        Me.clmnTradeboard.Name = "clmnTradeboard"
        Me.clmnTradeboard.ReadOnly = True
        '
        'clmnAccount
        '
        Me.clmnAccount.HeaderText = "Account"
        Me.clmnAccount.Name = "clmnAccount"
        Me.clmnAccount.ReadOnly = True
        '
        'clmnCodes
        '
        Me.clmnCodes.HeaderText = "Code"
        Me.clmnCodes.Name = "clmnCodes"
        Me.clmnCodes.ReadOnly = True
        Me.clmnCodes.Visible = False
        '
        'btnAccounts
        '
        Me.btnAccounts.Enabled = False
        Me.btnAccounts.Location = New System.Drawing.Point(271, 12)
        Me.btnAccounts.Name = "btnAccounts"
        Me.btnAccounts.Size = New System.Drawing.Size(75, 22)
        Me.btnAccounts.TabIndex = 5
        Me.btnAccounts.Text = "Accounts"
        Me.btnAccounts.UseVisualStyleBackColor = True
        '
        'tbCode
        '
        Me.tbCode.Location = New System.Drawing.Point(473, 12)
        Me.tbCode.Name = "tbCode"
        Me.tbCode.Size = New System.Drawing.Size(84, 20)
        Me.tbCode.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(432, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Code:"
        '
        'btnPortfolio
        '
        Me.btnPortfolio.Enabled = False
        Me.btnPortfolio.Location = New System.Drawing.Point(563, 12)
        Me.btnPortfolio.Name = "btnPortfolio"
        Me.btnPortfolio.Size = New System.Drawing.Size(75, 23)
        Me.btnPortfolio.TabIndex = 8
        Me.btnPortfolio.Text = "Portfolio"
        Me.btnPortfolio.UseVisualStyleBackColor = True
        '
        'dgPortfolio
        '
        Me.dgPortfolio.AllowUserToAddRows = False
        Me.dgPortfolio.AllowUserToDeleteRows = False
        Me.dgPortfolio.AllowUserToResizeRows = False
        Me.dgPortfolio.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgPortfolio.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.clmnInstrument, Me.clmnPortfolio, Me.clmnRid})
        Me.dgPortfolio.Location = New System.Drawing.Point(563, 41)
        Me.dgPortfolio.MultiSelect = False
        Me.dgPortfolio.Name = "dgPortfolio"
        Me.dgPortfolio.ReadOnly = True
        Me.dgPortfolio.Size = New System.Drawing.Size(346, 296)
        Me.dgPortfolio.TabIndex = 9
        '
        'clmnInstrument
        '
        Me.clmnInstrument.HeaderText = "Instrument"
        Me.clmnInstrument.Name = "clmnInstrument"
        Me.clmnInstrument.ReadOnly = True
        '
        'clmnPortfolio
        '
        Me.clmnPortfolio.HeaderText = "Portfolio"
        Me.clmnPortfolio.Name = "clmnPortfolio"
        Me.clmnPortfolio.ReadOnly = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(715, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 13)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Tradeboard:"
        '
        'cbTradeboard
        '
        Me.cbTradeboard.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbTradeboard.Items.AddRange(New Object() {"EQBR", "MAIN", "PSFU", "PSOP", "MSEN", "PSWA", "PSCO", "RTSG", "RTSA", "RTS1", "PCOB", "PCOF", "FEV", "PFTS"})
        Me.cbTradeboard.Location = New System.Drawing.Point(839, 9)
        Me.cbTradeboard.Name = "cbTradeboard"
        Me.cbTradeboard.Size = New System.Drawing.Size(70, 21)
        Me.cbTradeboard.TabIndex = 12
        '
        'btnSend
        '
        Me.btnSend.Enabled = False
        Me.btnSend.Location = New System.Drawing.Point(834, 469)
        Me.btnSend.Name = "btnSend"
        Me.btnSend.Size = New System.Drawing.Size(75, 23)
        Me.btnSend.TabIndex = 13
        Me.btnSend.Text = "Send Query"
        Me.btnSend.UseVisualStyleBackColor = True
        '
        'tbInstrumentName
        '
        Me.tbInstrumentName.Location = New System.Drawing.Point(809, 343)
        Me.tbInstrumentName.Name = "tbInstrumentName"
        Me.tbInstrumentName.Size = New System.Drawing.Size(100, 20)
        Me.tbInstrumentName.TabIndex = 14
        Me.tbInstrumentName.Text = "Рубли"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(702, 346)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(87, 13)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "Instrument Name"
        '
        'numValue
        '
        Me.numValue.Location = New System.Drawing.Point(809, 369)
        Me.numValue.Maximum = New Decimal(New Integer() {999999, 0, 0, 0})
        Me.numValue.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numValue.Name = "numValue"
        Me.numValue.Size = New System.Drawing.Size(100, 20)
        Me.numValue.TabIndex = 16
        Me.numValue.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(755, 371)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(34, 13)
        Me.Label4.TabIndex = 17
        Me.Label4.Text = "Value"
        '
        'rbIncrease
        '
        Me.rbIncrease.AutoSize = True
        Me.rbIncrease.Checked = True
        Me.rbIncrease.Location = New System.Drawing.Point(819, 395)
        Me.rbIncrease.Name = "rbIncrease"
        Me.rbIncrease.Size = New System.Drawing.Size(66, 17)
        Me.rbIncrease.TabIndex = 18
        Me.rbIncrease.TabStop = True
        Me.rbIncrease.Text = "Increase"
        Me.rbIncrease.UseVisualStyleBackColor = True
        '
        'rbDecrease
        '
        Me.rbDecrease.AutoSize = True
        Me.rbDecrease.Location = New System.Drawing.Point(819, 418)
        Me.rbDecrease.Name = "rbDecrease"
        Me.rbDecrease.Size = New System.Drawing.Size(71, 17)
        Me.rbDecrease.TabIndex = 19
        Me.rbDecrease.Text = "Decrease"
        Me.rbDecrease.UseVisualStyleBackColor = True
        '
        'tbTradeboard
        '
        Me.tbTradeboard.Location = New System.Drawing.Point(809, 441)
        Me.tbTradeboard.Name = "tbTradeboard"
        Me.tbTradeboard.Size = New System.Drawing.Size(100, 20)
        Me.tbTradeboard.TabIndex = 20
        Me.tbTradeboard.Text = "EQBR"
        '
        'clmnRid
        '
        Me.clmnRid.HeaderText = "Rid"
        Me.clmnRid.Name = "clmnRid"
        Me.clmnRid.ReadOnly = True
        Me.clmnRid.Visible = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(727, 444)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(62, 13)
        Me.Label5.TabIndex = 21
        Me.Label5.Text = "Tradeboard"
        '
        'tbLogin
        '
        Me.tbLogin.Location = New System.Drawing.Point(165, 14)
        Me.tbLogin.Name = "tbLogin"
        Me.tbLogin.Size = New System.Drawing.Size(100, 20)
        Me.tbLogin.TabIndex = 22
        Me.tbLogin.Text = "YourLoginHere"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(122, 17)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(33, 13)
        Me.Label6.TabIndex = 23
        Me.Label6.Text = "Login"
        '
        'tbPassword
        '
        Me.tbPassword.Location = New System.Drawing.Point(165, 40)
        Me.tbPassword.Name = "tbPassword"
        Me.tbPassword.Size = New System.Drawing.Size(100, 20)
        Me.tbPassword.TabIndex = 24
        Me.tbPassword.Text = "YourPasswordHere"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(102, 43)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(53, 13)
        Me.Label7.TabIndex = 25
        Me.Label7.Text = "Password"
        '
        'tbServer
        '
        Me.tbServer.Location = New System.Drawing.Point(165, 66)
        Me.tbServer.Name = "tbServer"
        Me.tbServer.Size = New System.Drawing.Size(100, 20)
        Me.tbServer.TabIndex = 26
        Me.tbServer.Text = "YourServerHere"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(117, 69)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(38, 13)
        Me.Label8.TabIndex = 27
        Me.Label8.Text = "Server"
        '
        'tbPort
        '
        Me.tbPort.Location = New System.Drawing.Point(165, 92)
        Me.tbPort.Name = "tbPort"
        Me.tbPort.Size = New System.Drawing.Size(100, 20)
        Me.tbPort.TabIndex = 28
        Me.tbPort.Text = "2900"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(129, 95)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(26, 13)
        Me.Label9.TabIndex = 29
        Me.Label9.Text = "Port"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(921, 605)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.tbPort)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.tbServer)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.tbPassword)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.tbLogin)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.tbTradeboard)
        Me.Controls.Add(Me.rbDecrease)
        Me.Controls.Add(Me.rbIncrease)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.numValue)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.tbInstrumentName)
        Me.Controls.Add(Me.btnSend)
        Me.Controls.Add(Me.cbTradeboard)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.dgPortfolio)
        Me.Controls.Add(Me.btnPortfolio)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.tbCode)
        Me.Controls.Add(Me.btnAccounts)
        Me.Controls.Add(Me.dgAccount)
        Me.Controls.Add(Me.dgClients)
        Me.Controls.Add(Me.btnDisconnect)
        Me.Controls.Add(Me.lbConsole)
        Me.Controls.Add(Me.btnConnect)
        Me.Name = "Form1"
        Me.Text = "Form1"
        CType(Me.dgClients, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgAccount, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgPortfolio, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numValue, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnConnect As System.Windows.Forms.Button
    Friend WithEvents lbConsole As System.Windows.Forms.ListBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents btnDisconnect As System.Windows.Forms.Button
    Friend WithEvents dgClients As System.Windows.Forms.DataGridView
    Friend WithEvents clmnUsers As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmnCode As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgAccount As System.Windows.Forms.DataGridView
    Friend WithEvents clmnTradeboard As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmnAccount As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btnAccounts As System.Windows.Forms.Button
    Friend WithEvents clmnCodes As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents tbCode As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnPortfolio As System.Windows.Forms.Button
    Friend WithEvents dgPortfolio As System.Windows.Forms.DataGridView
    Friend WithEvents clmnInstrument As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmnPortfolio As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cbTradeboard As System.Windows.Forms.ComboBox
    Friend WithEvents btnSend As System.Windows.Forms.Button
    Friend WithEvents tbInstrumentName As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents numValue As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents rbIncrease As System.Windows.Forms.RadioButton
    Friend WithEvents rbDecrease As System.Windows.Forms.RadioButton
    Friend WithEvents tbTradeboard As System.Windows.Forms.TextBox
    Friend WithEvents clmnRid As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents tbLogin As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents tbPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents tbServer As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents tbPort As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label

End Class
