''' <summary>
''' Main window that drives a PelnoLin server session: connecting, listing clients, listing a
''' client's accounts, showing the client's portfolio and sending portfolio changes. Each button
''' creates its PelnoLin object on the shared Session, and the results come back through the event
''' handlers below, which fill the grids and the console list. Connect waits for one second with
''' Wait, and Session_OnLogin sets connresult during that time. The buttons are enabled step by step
''' (Accounts after login, Portfolio after Accounts, Send after Portfolio), and
''' Session_OnConnectionLost disables them all again. Portfolio rows keep I_RID so that
''' Portfolio_OnModify can find and update them later.
''' </summary>
Public Class Form1

    ''' <summary>
    ''' Every table and transaction opens on this session, and each Connect click replaces it with a
    ''' new one.
    ''' </summary>
    Dim Session As PelnoLin.SrvrSession
    Dim Clients As PelnoLin.Table
    Dim Accounts As PelnoLin.Table
    Dim Portfolio As PelnoLin.Table
    Dim Filter As PelnoLin.Filter
    Dim FilterPortfolio As PelnoLin.Filter
    Dim Transaction As PelnoLin.Transaction
    Dim Row As PelnoLin.DataRow
    ''' <summary>
    ''' Loop counters shared as form fields: the OnData handlers use i and Portfolio_OnModify uses
    ''' j.
    ''' </summary>
    Dim i, j As Object
    ''' <summary>
    ''' endTimer is 1 while Wait runs and Timer1_Tick sets it to 0. connresult stays Nothing until
    ''' Session_OnLogin stores the login result.
    ''' </summary>
    Dim endTimer, connresult, disconn As Object
    Dim currentTableName As String

    ''' <summary>
    ''' WaitMessage from user32 blocks the thread until a new message arrives in its queue, so Wait
    ''' does not spin the CPU.
    ''' </summary>
    Private Declare Function WaitMessage Lib "user32.dll" () As Long

    Public Sub New()
        InitializeComponent()
        ' These four buttons are wired here, while btnDisconnect and Timer1 use Handles clauses.
        AddHandler btnConnect.Click, AddressOf btnConnect_Click
        AddHandler btnAccounts.Click, AddressOf btnAccounts_Click
        AddHandler btnPortfolio.Click, AddressOf btnPortfolio_Click
        AddHandler btnSend.Click, AddressOf btnSend_Click
    End Sub

    ''' <summary>
    ''' Connects a new session with the login fields, waits a second for the login, and then
    ''' requests the client list.
    ''' </summary>
    Private Sub btnConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Session = CreateObject("PelnoLin.SrvrSession")
        AddHandler Session.OnLogin, AddressOf Session_OnLogin
        AddHandler Session.OnConnectionLost, AddressOf Session_OnConnectionLost
        AddHandler Session.OnMessage, AddressOf Session_OnMessage
        AddHandler Session.OnStatusMessage, AddressOf Session_OnStatusMessage
        Session.ServerAddress = tbServer.Text
        Session.ServerPort = tbPort.Text
        Session.UserName = tbLogin.Text
        Session.Password = tbPassword.Text
        ' This is reset so that a result from an earlier session cannot count as a login for this
        ' attempt.
        connresult = Nothing
        Session.Connect()
        Wait(1)
        ' The check runs only after the wait. If Session_OnLogin has not run within that second,
        ' connresult is still Nothing and no client list is requested. A nonzero result also skips
        ' the request.
        If connresult IsNot Nothing AndAlso connresult = 0 Then
            Clients = CreateObject("PelnoLin.Table")
            AddHandler Clients.OnData, AddressOf Clients_OnData
            Clients.Open(Session, "CLIENTS", PelnoLin.ETableType.tabNoneAddr)
            Clients.GetData()
        End If
    End Sub

    ''' <summary>
    ''' Requests the accounts of the client whose code is in tbCode.
    ''' </summary>
    Private Sub btnAccounts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Accounts = CreateObject("PelnoLin.Table")
        AddHandler Accounts.OnData, AddressOf Accounts_OnData
        Accounts.Open(Session, "ACCOUNTS", PelnoLin.ETableType.tabNoneAddr)
        Filter = CreateObject("PelnoLin.Filter")
        ' The filter keeps only the rows whose I_CLIENT_NAME equals the typed code.
        Filter.Add("I_CLIENT_NAME", PelnoLin.ECondition.conEqual, tbCode.Text)
        Accounts.GetData(Filter)
        btnPortfolio.Enabled = True
    End Sub

    ''' <summary>
    ''' Requests the client's portfolio on the chosen tradeboard, or on all of them while none is
    ''' chosen, and keeps it up to date through Portfolio_OnModify.
    ''' </summary>
    Private Sub btnPortfolio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Portfolio = CreateObject("PelnoLin.Table")
        AddHandler Portfolio.OnData, AddressOf Portfolio_OnData
        AddHandler Portfolio.OnModify, AddressOf Portfolio_OnModify
        Portfolio.Open(Session, "PORTFOLIO", PelnoLin.ETableType.tabNoneAddr)
        FilterPortfolio = CreateObject("PelnoLin.Filter")
        FilterPortfolio.Add("I_CLIENT_NAME", PelnoLin.ECondition.conEqual, tbCode.Text)
        ' With an empty combo box only the client condition applies. For example, code "C1" with
        ' tradeboard "B" adds two equality conditions.
        If cbTradeboard.Text <> "" Then
            FilterPortfolio.Add("TRADEBOARD", PelnoLin.ECondition.conEqual, cbTradeboard.Text)
        End If
        Portfolio.GetData(FilterPortfolio)
        ' The subscription is turned on after the first GetData, and later changes arrive in
        ' Portfolio_OnModify instead of a full reload.
        Portfolio.SetOnlineUpdates(PelnoLin.ESubscribtion.subEnabled)
        btnSend.Enabled = True
    End Sub

    ''' <summary>
    ''' Sends a transaction that changes the client's holding of the instrument on the tradeboard
    ''' by numValue, up or down as the radio buttons say.
    ''' </summary>
    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Transaction = CreateObject("PelnoLin.Transaction")
        Transaction.Open(Session, "PORTFOLIO", PelnoLin.ETableType.tabNoneAddr)
        Row = CreateObject("PelnoLin.DataRow")
        Row("I_CLIENT_NAME") = tbCode.Text
        ' The tradeboard comes from tbTradeboard, not from cbTradeboard, which the portfolio
        ' filter uses.
        Row("TRADEBOARD") = tbTradeboard.Text
        Row("I_NAME") = tbInstrumentName.Text
        ' The sign carries the direction. For example, numValue 5 with the increase option
        ' unchecked sends -5.
        If rbIncrease.Checked Then
            Row("I_CURRENT_PORTFOLIO") = numValue.Value
        Else
            Row("I_CURRENT_PORTFOLIO") = -numValue.Value
        End If
        Transaction.Execute(Row)
    End Sub

    ''' <summary>
    ''' Adds a line to the log and shows or hides the log; ThreadSafeInvocation.ShowStatus calls it.
    ''' </summary>
    Public Sub SetErrorEventLogStatus(ByVal text As String, ByVal show As Boolean)
        lbConsole.Items.Add(text)
        ' Selecting the last item scrolls the list to the newest line. Every handler below does
        ' the same after adding a line.
        lbConsole.SelectedIndex = lbConsole.Items.Count - 1
        lbConsole.Visible = show
    End Sub

    Public Sub Session_OnLogin(ByVal LoginResult As Integer)
        lbConsole.Items.Add("Login with result " & LoginResult)
        lbConsole.SelectedIndex = lbConsole.Items.Count - 1
        connresult = LoginResult
        ' Only a zero result counts as success and changes the buttons. Any other result is just
        ' logged.
        If LoginResult = 0 Then
            btnConnect.Enabled = False
            btnDisconnect.Enabled = True
            btnAccounts.Enabled = True
        End If
    End Sub

    'Обработка сообщений от сервера
    Public Sub Session_OnMessage(ByVal Message As Object)
        ' The members are read late bound on Object. Message.Value(1) assumes the message has that
        ' element.
        lbConsole.Items.Add(" Message( [" & Message.Count & "], " & Message.Command & ", " & Message.Value(1) & ")")
        lbConsole.SelectedIndex = lbConsole.Items.Count - 1
    End Sub

    'Обработка сообщений от сервера
    Public Sub Session_OnStatusMessage(ByVal Message As Object)
        lbConsole.Items.Add(" StatusMessage( [" & Message.Code & "], " & Message.Class & ", " & Message.Description & ")")
        lbConsole.SelectedIndex = lbConsole.Items.Count - 1
    End Sub


    Public Sub Session_OnConnectionLost()
        lbConsole.Items.Add("Connection lost")
        lbConsole.SelectedIndex = lbConsole.Items.Count - 1
        btnConnect.Enabled = True
        btnDisconnect.Enabled = False
        btnAccounts.Enabled = False
        btnPortfolio.Enabled = False
        btnSend.Enabled = False
        ' Dispose is called late bound. The field still holds this object until the next Connect
        ' assigns a new session.
        CObj(Session).Dispose()
    End Sub

    Public Sub Clients_OnData(ByVal Code As Integer, ByVal DataRowSet As Object, ByVal TableName As String)
        ' RowCount is set first so that the indexed cells exist. An empty set gives zero rows and
        ' skips the loop. A count of 3 fills rows 0 to 2.
        dgClients.RowCount = DataRowSet.Count
        For i = 0 To DataRowSet.Count - 1
            dgClients("clmnCode", i).Value = DataRowSet.GetRow(i).Item("I_CLIENT_NAME")
            dgClients("clmnUsers", i).Value = DataRowSet.GetRow(i).Item("I_CLIENT_FULLNAME")
        Next
    End Sub

    Public Sub Accounts_OnData(ByVal Code As Integer, ByVal DataRowSet As Object, ByVal TableName As String)
        dgAccount.RowCount = DataRowSet.Count
        For i = 0 To DataRowSet.Count - 1
            dgAccount("clmnAccount", i).Value = DataRowSet.GetRow(i).Item("I_ACCOUNT")
            dgAccount("clmnTradeboard", i).Value = DataRowSet.GetRow(i).Item("TRADEBOARD")
            dgAccount("clmnCodes", i).Value = DataRowSet.GetRow(i).Item("I_CLIENT_NAME")
        Next
    End Sub

    Public Sub Portfolio_OnData(ByVal Code As Integer, ByVal DataRowSet As Object, ByVal TableName As String)
        ' Each OnData replaces the whole grid. The I_RID stored in clmnRid is the key
        ' Portfolio_OnModify matches on.
        dgPortfolio.RowCount = DataRowSet.Count
        For i = 0 To DataRowSet.Count - 1
            dgPortfolio("clmnInstrument", i).Value = DataRowSet.GetRow(i).Item("I_NAME")
            dgPortfolio("clmnPortfolio", i).Value = DataRowSet.GetRow(i).Item("I_CURRENT_PORTFOLIO")
            dgPortfolio("clmnRid", i).Value = DataRowSet.GetRow(i).Item("I_RID")
        Next
    End Sub

    Public Sub Portfolio_OnModify(ByVal DataRow As Object, ByVal TableName As String)
        ' Every row with an equal I_RID gets the new amount. If no row matches, the change is
        ' dropped and no row is added.
        For j = 0 To dgPortfolio.RowCount - 1
            If dgPortfolio("clmnRid", j).Value = DataRow.Item("I_RID") Then
                dgPortfolio("clmnPortfolio", j).Value = DataRow.Item("I_CURRENT_PORTFOLIO")
            End If
        Next
    End Sub

    ''' <summary>
    ''' Keeps the UI thread pumping messages until Timer1 fires. For example, seconds = 1 gives an
    ''' interval of 1000 ms.
    ''' </summary>
    Public Sub Wait(ByVal seconds)
        Timer1.Start()               ' Start timer
        endTimer = 1
        Timer1.Interval = 1000 * seconds      ' Инициализация интервала таймера
        ' Each pass sleeps until a message arrives and then dispatches it. The loop ends when the
        ' dispatched Timer1.Tick sets endTimer to 0.
        Do While endTimer = 1   ' Зацикливание
            WaitMessage()            ' Ожидание сообщения процессу
            Application.DoEvents()   ' Обработка Windows-событий
        Loop
        Timer1.Stop()      ' Выключение таймера
    End Sub

    ' Таймер был вызван
    Private Sub Timer1_Timer()
        ' Таймер выключается
        Timer1.Interval = 0
    End Sub

    Private Sub btnDisconnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisconnect.Click
        ' The buttons do not change here. They change only if the session raises OnConnectionLost.
        Session.Disconnect()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Clearing the flag is what ends the loop in Wait.
        endTimer = 0
    End Sub
End Class
