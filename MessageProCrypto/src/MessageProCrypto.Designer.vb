<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MessageProCrypto
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.btnConnect = New System.Windows.Forms.Button()
        Me.btnDisconnect = New System.Windows.Forms.Button()
        Me.tbServer = New System.Windows.Forms.TextBox()
        Me.tbPort = New System.Windows.Forms.TextBox()
        Me.tbLogin = New System.Windows.Forms.TextBox()
        Me.tbPassword = New System.Windows.Forms.TextBox()
        Me.tbJournal = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lbConsole = New System.Windows.Forms.ListBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.dgTable = New System.Windows.Forms.DataGridView()
        Me.tbTableName = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cbCrypto = New System.Windows.Forms.CheckBox()
        Me.tbStorage = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.tbUserCerID = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.tbServerCerID = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        CType(Me.dgTable, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnConnect
        '
        Me.btnConnect.Location = New System.Drawing.Point(33, 136)
        Me.btnConnect.Name = "btnConnect"
        Me.btnConnect.Size = New System.Drawing.Size(108, 23)
        Me.btnConnect.TabIndex = 0
        Me.btnConnect.Text = "Подключиться"
        Me.btnConnect.UseVisualStyleBackColor = True
        '
        'btnDisconnect
        '
        Me.btnDisconnect.Enabled = False
        Me.btnDisconnect.Location = New System.Drawing.Point(159, 136)
        Me.btnDisconnect.Name = "btnDisconnect"
        Me.btnDisconnect.Size = New System.Drawing.Size(108, 23)
        Me.btnDisconnect.TabIndex = 1
        Me.btnDisconnect.Text = "Отключиться"
        Me.btnDisconnect.UseVisualStyleBackColor = True
        '
        'tbServer
        '
        Me.tbServer.Location = New System.Drawing.Point(167, 6)
        Me.tbServer.Name = "tbServer"
        Me.tbServer.Size = New System.Drawing.Size(100, 20)
        Me.tbServer.TabIndex = 2
        Me.tbServer.Text = "Host"
        '
        'tbPort
        '
        Me.tbPort.Location = New System.Drawing.Point(167, 32)
        Me.tbPort.Name = "tbPort"
        Me.tbPort.Size = New System.Drawing.Size(100, 20)
        Me.tbPort.TabIndex = 3
        Me.tbPort.Text = "2900"
        '
        'tbLogin
        '
        Me.tbLogin.Location = New System.Drawing.Point(167, 58)
        Me.tbLogin.Name = "tbLogin"
        Me.tbLogin.Size = New System.Drawing.Size(100, 20)
        Me.tbLogin.TabIndex = 4
        Me.tbLogin.Text = "Login"
        '
        'tbPassword
        '
        Me.tbPassword.Location = New System.Drawing.Point(167, 84)
        Me.tbPassword.Name = "tbPassword"
        Me.tbPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tbPassword.Size = New System.Drawing.Size(100, 20)
        Me.tbPassword.TabIndex = 5
        Me.tbPassword.Text = "Password"
        '
        'tbJournal
        '
        Me.tbJournal.Location = New System.Drawing.Point(167, 110)
        Me.tbJournal.Name = "tbJournal"
        Me.tbJournal.Size = New System.Drawing.Size(100, 20)
        Me.tbJournal.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(118, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(44, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Сервер"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(130, 35)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(32, 13)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Порт"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(133, 61)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(29, 13)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Имя"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(117, 87)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(45, 13)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Пароль"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(115, 113)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(47, 13)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "Журнал"
        '
        'lbConsole
        '
        Me.lbConsole.FormattingEnabled = True
        Me.lbConsole.Location = New System.Drawing.Point(12, 401)
        Me.lbConsole.Name = "lbConsole"
        Me.lbConsole.Size = New System.Drawing.Size(920, 121)
        Me.lbConsole.TabIndex = 16
        '
        'Timer1
        '
        '
        'dgTable
        '
        Me.dgTable.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgTable.Location = New System.Drawing.Point(287, 1)
        Me.dgTable.Name = "dgTable"
        Me.dgTable.Size = New System.Drawing.Size(645, 394)
        Me.dgTable.TabIndex = 17
        '
        'tbTableName
        '
        Me.tbTableName.Location = New System.Drawing.Point(167, 188)
        Me.tbTableName.Name = "tbTableName"
        Me.tbTableName.Size = New System.Drawing.Size(100, 20)
        Me.tbTableName.TabIndex = 18
        Me.tbTableName.Text = "CLIENTS"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(112, 191)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(50, 13)
        Me.Label7.TabIndex = 19
        Me.Label7.Text = "Таблица"
        '
        'cbCrypto
        '
        Me.cbCrypto.AutoSize = True
        Me.cbCrypto.Checked = True
        Me.cbCrypto.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbCrypto.Location = New System.Drawing.Point(12, 234)
        Me.cbCrypto.Name = "cbCrypto"
        Me.cbCrypto.Size = New System.Drawing.Size(160, 17)
        Me.cbCrypto.TabIndex = 20
        Me.cbCrypto.Text = "Шифрование MessagePRO"
        Me.cbCrypto.UseVisualStyleBackColor = True
        '
        'tbStorage
        '
        Me.tbStorage.Location = New System.Drawing.Point(168, 288)
        Me.tbStorage.Name = "tbStorage"
        Me.tbStorage.Size = New System.Drawing.Size(100, 20)
        Me.tbStorage.TabIndex = 21
        Me.tbStorage.Text = "USER:NiClient"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(97, 291)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(65, 13)
        Me.Label6.TabIndex = 22
        Me.Label6.Text = "Хранилище"
        '
        'tbUserCerID
        '
        Me.tbUserCerID.Location = New System.Drawing.Point(168, 314)
        Me.tbUserCerID.Name = "tbUserCerID"
        Me.tbUserCerID.Size = New System.Drawing.Size(100, 20)
        Me.tbUserCerID.TabIndex = 23
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(1, 317)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(161, 13)
        Me.Label8.TabIndex = 24
        Me.Label8.Text = "ID сертификата пользователя"
        '
        'tbServerCerID
        '
        Me.tbServerCerID.Location = New System.Drawing.Point(168, 340)
        Me.tbServerCerID.Name = "tbServerCerID"
        Me.tbServerCerID.Size = New System.Drawing.Size(100, 20)
        Me.tbServerCerID.TabIndex = 25
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(30, 343)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(132, 13)
        Me.Label9.TabIndex = 26
        Me.Label9.Text = "ID сертификата сервера"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(165, 272)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(102, 13)
        Me.Label10.TabIndex = 27
        Me.Label10.Text = "Данные из NiClient"
        '
        'MessageProCrypto
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(944, 534)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.tbServerCerID)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.tbUserCerID)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.tbStorage)
        Me.Controls.Add(Me.cbCrypto)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.tbTableName)
        Me.Controls.Add(Me.dgTable)
        Me.Controls.Add(Me.lbConsole)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.tbJournal)
        Me.Controls.Add(Me.tbPassword)
        Me.Controls.Add(Me.tbLogin)
        Me.Controls.Add(Me.tbPort)
        Me.Controls.Add(Me.tbServer)
        Me.Controls.Add(Me.btnDisconnect)
        Me.Controls.Add(Me.btnConnect)
        Me.Name = "MessageProCrypto"
        Me.Text = "MessageProCrypto Example"
        CType(Me.dgTable, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnConnect As System.Windows.Forms.Button
    Friend WithEvents btnDisconnect As System.Windows.Forms.Button
    Friend WithEvents tbServer As System.Windows.Forms.TextBox
    Friend WithEvents tbPort As System.Windows.Forms.TextBox
    Friend WithEvents tbLogin As System.Windows.Forms.TextBox
    Friend WithEvents tbPassword As System.Windows.Forms.TextBox
    Friend WithEvents tbJournal As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lbConsole As System.Windows.Forms.ListBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents dgTable As System.Windows.Forms.DataGridView
    Friend WithEvents tbTableName As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cbCrypto As System.Windows.Forms.CheckBox
    Friend WithEvents tbStorage As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents tbUserCerID As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents tbServerCerID As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label

End Class
