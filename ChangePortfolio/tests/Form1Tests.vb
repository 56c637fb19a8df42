''' <summary>
''' UI tests that drive a real Form1 against a TradingServer started in the same process, checking
''' grids, button states and console lines after each click. In each test, StartServer runs before
''' the form is built, because it installs the synchronization context that the form's objects post
''' their events through. Connect and OpenPortfolio only fill fields and click buttons. The results
''' arrive asynchronously, so every check that depends on the server polls with WaitFor, which pumps
''' the form's messages. Each Using block disposes the form first, then the server.
''' </summary>
Public Class Form1Tests

    ''' <summary>
    ''' Returns right after clicking Connect, without waiting for the login, so callers must WaitFor
    ''' whatever they expect next. The port is read from the server because StartServer binds it to
    ''' a free one.
    ''' </summary>
    Private Function Connect(ByVal server As PelnoLinServer.TradingServer, ByVal password As String) As ChangePortfolio.Form1
        Dim form As New ChangePortfolio.Form1()
        form.Show()
        Find(Of TextBox)(form, "tbServer").Text = "127.0.0.1"
        Find(Of TextBox)(form, "tbPort").Text = server.Port.ToString()
        Find(Of TextBox)(form, "tbLogin").Text = "tester"
        Find(Of TextBox)(form, "tbPassword").Text = password
        Find(Of Button)(form, "btnConnect").PerformClick()
        Return form
    End Function

    ''' <summary>
    ''' Connects, then asks for C001's accounts and its portfolio on the tradeboard given.
    ''' </summary>
    Private Function OpenPortfolio(ByVal server As PelnoLinServer.TradingServer, ByVal tradeboard As String) As ChangePortfolio.Form1
        Dim form As ChangePortfolio.Form1 = Connect(server, "secret")
        ' Fetched once, before the waits, so the lambda on the last wait polls the same grid
        ' object.
        Dim portfolio As DataGridView = Find(Of DataGridView)(form, "dgPortfolio")
        ' Accounts can only be asked for after login, and the three client rows are the sign that
        ' login finished.
        Assert.True(WaitFor(Function() Find(Of DataGridView)(form, "dgClients").RowCount = 3))
        Find(Of TextBox)(form, "tbCode").Text = "C001"
        Find(Of Button)(form, "btnAccounts").PerformClick()
        ' C001 has two accounts in the server's data, so the wait proves the accounts reply
        ' arrived before the portfolio is requested.
        Assert.True(WaitFor(Function() Find(Of DataGridView)(form, "dgAccount").RowCount = 2))
        Find(Of ComboBox)(form, "cbTradeboard").Text = tradeboard
        Find(Of Button)(form, "btnPortfolio").PerformClick()
        ' Only waits for some rows, because the count depends on the tradeboard; callers check the
        ' exact number.
        Assert.True(WaitFor(Function() portfolio.RowCount > 0))
        Return form
    End Function

    <Fact>
    Public Sub Connect_LogsIn_AndFillsClients()
        Using server As PelnoLinServer.TradingServer = StartServer(), form As ChangePortfolio.Form1 = Connect(server, "secret")
            Dim clients As DataGridView = Find(Of DataGridView)(form, "dgClients")
            ' The rows arrive after the login reply, so once they are there the login line can be
            ' checked without waiting.
            Assert.True(WaitFor(Function() clients.RowCount = 3))
            Assert.True(Logged(Find(Of ListBox)(form, "lbConsole"), "Login with result 0"))
            Assert.Equal("Иванов Иван Иванович", clients("clmnUsers", 0).Value)
            Assert.Equal("C002", clients("clmnCode", 1).Value)
            Assert.True(Find(Of Button)(form, "btnDisconnect").Enabled)
            Assert.True(Find(Of Button)(form, "btnAccounts").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub Connect_WithWrongPassword_IsRefused_AndTheConnectionLost()
        ' With a wrong password, the server refuses the login and then drops the connection.
        Using server As PelnoLinServer.TradingServer = StartServer(), form As ChangePortfolio.Form1 = Connect(server, "wrong")
            Dim log As ListBox = Find(Of ListBox)(form, "lbConsole")
            ' Waits for the later of the two lines; once it appears, the refusal line is already
            ' logged.
            Assert.True(WaitFor(Function() Logged(log, "Connection lost")))
            Assert.True(Logged(log, "Login with result 1"))
            Assert.Equal(0, Find(Of DataGridView)(form, "dgClients").RowCount)
            Assert.True(Find(Of Button)(form, "btnConnect").Enabled)
            Assert.False(Find(Of Button)(form, "btnAccounts").Enabled)
            ' Trying again, Accounts stays off even between the refused login and the lost connection.
            Dim accounts As Button = Find(Of Button)(form, "btnAccounts")
            ' Set to True if Accounts becomes enabled at any moment during the retry, even
            ' briefly; OrElse keeps it True once set.
            Dim enabledOnce As Boolean = False
            AddHandler accounts.EnabledChanged, Sub() enabledOnce = enabledOnce OrElse accounts.Enabled
            Find(Of Button)(form, "btnConnect").PerformClick()
            ' Matches whole lines rather than using Contains, and waits for exactly two: the first
            ' from the initial attempt, the second from the retry.
            Assert.True(WaitFor(Function() log.Items.Cast(Of Object)().Count(Function(item) item.ToString() = "Connection lost") = 2))
            Assert.False(enabledOnce)
        End Using
    End Sub

    <Fact>
    Public Sub Accounts_ShowTheClientsAccounts_AndNoneForAnUnknownCode()
        ' A known code fills the accounts grid, and an unknown one must empty it.
        Using server As PelnoLinServer.TradingServer = StartServer(), form As ChangePortfolio.Form1 = Connect(server, "secret")
            Dim accounts As DataGridView = Find(Of DataGridView)(form, "dgAccount")
            Assert.True(WaitFor(Function() Find(Of DataGridView)(form, "dgClients").RowCount = 3))
            Find(Of TextBox)(form, "tbCode").Text = "C002"
            Find(Of Button)(form, "btnAccounts").PerformClick()
            Assert.True(WaitFor(Function() accounts.RowCount = 2))
            ' Row 1 of C002's two accounts; cells are addressed by column name, then row index.
            Assert.Equal("MAIN", accounts("clmnTradeboard", 1).Value)
            Assert.Equal("L01-00000F02", accounts("clmnAccount", 1).Value)
            Assert.True(Find(Of Button)(form, "btnPortfolio").Enabled)
            Find(Of TextBox)(form, "tbCode").Text = "C999"
            Find(Of Button)(form, "btnAccounts").PerformClick()
            ' Waiting for zero rows after having two proves the grid was cleared for C999, not
            ' merely left unfilled.
            Assert.True(WaitFor(Function() accounts.RowCount = 0))
        End Using
    End Sub

    <Fact>
    Public Sub Portfolio_ShowsAllTradeboards_OrTheChosenOne()
        ' An empty tradeboard gives the portfolio of every tradeboard (three rows); naming one
        ' narrows it.
        Using server As PelnoLinServer.TradingServer = StartServer(), form As ChangePortfolio.Form1 = OpenPortfolio(server, "")
            Dim portfolio As DataGridView = Find(Of DataGridView)(form, "dgPortfolio")
            Assert.True(WaitFor(Function() portfolio.RowCount = 3))
            Assert.True(Find(Of Button)(form, "btnSend").Enabled)
            Find(Of ComboBox)(form, "cbTradeboard").Text = "PSFU"
            Find(Of Button)(form, "btnPortfolio").PerformClick()
            ' PSFU holds a single position, so the grid shrinks from 3 rows to 1.
            Assert.True(WaitFor(Function() portfolio.RowCount = 1))
            Assert.Equal("RIH7", portfolio("clmnInstrument", 0).Value)
        End Using
    End Sub

    <Fact>
    Public Sub SendQuery_ChangesTheHolding_InTheGrid()
        ' On EQBR the first row starts at 100000.
        Using server As PelnoLinServer.TradingServer = StartServer(), form As ChangePortfolio.Form1 = OpenPortfolio(server, "EQBR")
            Dim portfolio As DataGridView = Find(Of DataGridView)(form, "dgPortfolio")
            Dim log As ListBox = Find(Of ListBox)(form, "lbConsole")
            Assert.Equal("100000", portfolio("clmnPortfolio", 0).Value)
            ' With rbDecrease unchecked the amount is added: 100000 + 500 gives 100500.
            Find(Of NumericUpDown)(form, "numValue").Value = 500
            Find(Of Button)(form, "btnSend").PerformClick()
            ' The literal comes first, so a cell whose Value is still Nothing yields False instead
            ' of throwing.
            Assert.True(WaitFor(Function() "100500".Equals(portfolio("clmnPortfolio", 0).Value)))
            Assert.True(WaitFor(Function() Logged(log, " Message( [2], 0, 1)")))
            Find(Of RadioButton)(form, "rbDecrease").Checked = True
            ' The amount is now subtracted from the new holding: 100500 - 700 = 99800.
            Find(Of NumericUpDown)(form, "numValue").Value = 700
            Find(Of Button)(form, "btnSend").PerformClick()
            Assert.True(WaitFor(Function() "99800".Equals(portfolio("clmnPortfolio", 0).Value)))
        End Using
    End Sub

    <Fact>
    Public Sub SendQuery_WithNoInstrument_IsRefused()
        ' Clearing the instrument name makes the server answer with a status message instead of
        ' changing the holding.
        Using server As PelnoLinServer.TradingServer = StartServer(), form As ChangePortfolio.Form1 = OpenPortfolio(server, "EQBR")
            Find(Of TextBox)(form, "tbInstrumentName").Text = ""
            Find(Of Button)(form, "btnSend").PerformClick()
            Assert.True(WaitFor(Function() Logged(Find(Of ListBox)(form, "lbConsole"), " StatusMessage( [3], 1, No instrument given)")))
            ' The refusal must leave the first row at its starting value of 100000.
            Assert.Equal("100000", Find(Of DataGridView)(form, "dgPortfolio")("clmnPortfolio", 0).Value)
        End Using
    End Sub

    <Fact>
    Public Sub Disconnect_LosesTheConnection_AndConnectWorksAgain()
        Using server As PelnoLinServer.TradingServer = StartServer(), form As ChangePortfolio.Form1 = Connect(server, "secret")
            Dim log As ListBox = Find(Of ListBox)(form, "lbConsole")
            ' Disconnect becomes enabled only after the login completes, so clicking it earlier
            ' would race the login.
            Assert.True(WaitFor(Function() Find(Of Button)(form, "btnDisconnect").Enabled))
            Find(Of Button)(form, "btnDisconnect").PerformClick()
            Assert.True(WaitFor(Function() Logged(log, "Connection lost")))
            Assert.True(Find(Of Button)(form, "btnConnect").Enabled)
            Assert.False(Find(Of Button)(form, "btnDisconnect").Enabled)
            Assert.False(Find(Of Button)(form, "btnAccounts").Enabled)
            Find(Of Button)(form, "btnConnect").PerformClick()
            ' An exact count of two proves the second click logged in again over a new connection.
            Assert.True(WaitFor(Function() log.Items.Cast(Of Object)().Count(Function(item) item.ToString() = "Login with result 0") = 2))
            Assert.True(Find(Of Button)(form, "btnDisconnect").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ShowStatus_FromAnotherThread_WritesToTheLog()
        ' No server is needed; only the form's cross-thread status path is exercised.
        Using form As New ChangePortfolio.Form1()
            form.Show()
            ' The True argument makes the logged entry end with Environment.NewLine, as the wait
            ' below expects.
            Dim worker As New Threading.Thread(Sub() ChangePortfolio.ThreadSafeInvocation.ShowStatus(form, "Status from a worker", True))
            worker.Start()
            Assert.True(WaitFor(Function() Logged(Find(Of ListBox)(form, "lbConsole"), "Status from a worker" & Environment.NewLine)))
            ' Join comes only after WaitFor, because a call marshalled from the worker to the
            ' form's thread can only run while this thread pumps messages.
            worker.Join()
        End Using
    End Sub

End Class
