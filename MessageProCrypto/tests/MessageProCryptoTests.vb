''' <summary>
''' UI tests that run the MessageProCrypto form against an in-process TradingServer, with and
''' without crypto. Connect fills every field and clicks Connect. The tests then poll with WaitFor
''' until the dynamically built dgTable, the console or the journal file shows the server's reply. A
''' missing user certificate is refused before any table arrives. Disconnect and reconnect are
''' checked on the same form.
''' </summary>
Public Class MessageProCryptoTests

    ''' <summary>
    ''' Login, password and server certificate are fixed; the table, journal path and crypto flag
    ''' vary. The user certificate defaults to a non-empty value, so only callers that pass an empty
    ''' one get the refusal.
    ''' </summary>
    Private Function Connect(ByVal server As PelnoLinServer.TradingServer, ByVal crypto As Boolean, ByVal table As String, ByVal journal As String, Optional ByVal userCertificate As String = "user-cert") As Global.MessageProCrypto.MessageProCrypto
        Dim form As New Global.MessageProCrypto.MessageProCrypto()
        form.Show()
        Find(Of TextBox)(form, "tbServer").Text = "127.0.0.1"
        Find(Of TextBox)(form, "tbPort").Text = server.Port.ToString()
        Find(Of TextBox)(form, "tbLogin").Text = "trader"
        Find(Of TextBox)(form, "tbPassword").Text = "trader"
        Find(Of TextBox)(form, "tbTableName").Text = table
        Find(Of TextBox)(form, "tbJournal").Text = journal
        Find(Of TextBox)(form, "tbUserCerID").Text = userCertificate
        Find(Of TextBox)(form, "tbServerCerID").Text = "server-cert"
        ' Set after the text fields. Turning crypto off disables tbUserCerID, and the certificate
        ' is already filled by then either way.
        Find(Of CheckBox)(form, "cbCrypto").Checked = crypto
        Find(Of Button)(form, "btnConnect").PerformClick()
        Return form
    End Function

    ''' <summary>
    ''' Reads a cell of dgTable by column name and row index; the columns take the table's field
    ''' names.
    ''' </summary>
    Private Function Cell(ByVal form As Form, ByVal column As String, ByVal row As Integer) As Object
        Return Find(Of DataGridView)(form, "dgTable")(column, row).Value
    End Function

    <Fact>
    Public Sub ConnectWithCrypto_LogsIn_AndShowsTheTable()
        Using server As PelnoLinServer.TradingServer = StartServer(), form As Global.MessageProCrypto.MessageProCrypto = Connect(server, True, "CLIENTS", "")
            Dim table As DataGridView = Find(Of DataGridView)(form, "dgTable")
            ' Counts rows without the grid's new-row placeholder, so 3 means three data rows, and
            ' the two columns show the table layout arrived too.
            Assert.True(WaitFor(Function() table.ColumnCount = 2 AndAlso table.Rows.Cast(Of DataGridViewRow)().Count(Function(r) Not r.IsNewRow) = 3))
            Assert.True(Logged(Find(Of ListBox)(form, "lbConsole"), "Login with result 0"))
            Assert.Equal("C003", Cell(form, "CODE", 2))
            Assert.Equal("Сидорова Анна Сергеевна", Cell(form, "NAME", 2))
        End Using
    End Sub

    <Fact>
    Public Sub ConnectWithCrypto_AndNoCertificate_IsRefused()
        ' The empty user certificate makes the crypto login fail with result 2, after a status
        ' message naming what is missing.
        Using server As PelnoLinServer.TradingServer = StartServer(), form As Global.MessageProCrypto.MessageProCrypto = Connect(server, True, "CLIENTS", "", "")
            Dim console As ListBox = Find(Of ListBox)(form, "lbConsole")
            Assert.True(WaitFor(Function() Logged(console, "Connection lost")))
            Assert.True(Logged(console, " StatusMessage( [5], 2, Crypto needs the node and remote names)"))
            Assert.True(Logged(console, "Login with result 2"))
            ' No columns means no table data was ever applied after the refusal.
            Assert.Equal(0, Find(Of DataGridView)(form, "dgTable").ColumnCount)
            ' Trying again, Disconnect stays off even between the refused login and the lost connection.
            Dim disconnect As Button = Find(Of Button)(form, "btnDisconnect")
            Dim enabledOnce As Boolean = False
            ' Records whether Disconnect became enabled at any moment of the retry; OrElse keeps
            ' the first True.
            AddHandler disconnect.EnabledChanged, Sub() enabledOnce = enabledOnce OrElse disconnect.Enabled
            Find(Of Button)(form, "btnConnect").PerformClick()
            ' Exact matching on whole lines, and two of them: the first attempt's loss and the
            ' retry's.
            Assert.True(WaitFor(Function() console.Items.Cast(Of Object)().Count(Function(item) item.ToString() = "Connection lost") = 2))
            Assert.False(enabledOnce)
        End Using
    End Sub

    <Fact>
    Public Sub ConnectWithoutCrypto_ShowsAnotherTable()
        ' Without crypto the ACCOUNTS table arrives with three columns and four rows, and the
        ' certificate field is disabled.
        Using server As PelnoLinServer.TradingServer = StartServer(), form As Global.MessageProCrypto.MessageProCrypto = Connect(server, False, "ACCOUNTS", "")
            Dim table As DataGridView = Find(Of DataGridView)(form, "dgTable")
            Assert.False(Find(Of TextBox)(form, "tbUserCerID").Enabled)
            Assert.True(WaitFor(Function() table.ColumnCount = 3 AndAlso table.Rows.Cast(Of DataGridViewRow)().Count(Function(r) Not r.IsNewRow) = 4))
            Assert.Equal("BOARD", table.Columns(2).Name)
            Assert.Equal("SPBFUT00A01", Cell(form, "ACCOUNT", 1))
            Assert.Equal("PSFU", Cell(form, "BOARD", 1))
        End Using
    End Sub

    <Fact>
    Public Sub Journal_GetsTheSessionsEvents()
        ' GetTempFileName creates an empty file, which is handed to the form as the journal path.
        Dim journal As String = IO.Path.GetTempFileName()
        Using server As PelnoLinServer.TradingServer = StartServer(), form As Global.MessageProCrypto.MessageProCrypto = Connect(server, True, "CLIENTS", journal)
            Assert.True(WaitFor(Function() Find(Of DataGridView)(form, "dgTable").ColumnCount = 2))
            ' Disconnecting is what makes the connection-lost event reach the journal.
            Find(Of Button)(form, "btnDisconnect").PerformClick()
            Assert.True(WaitFor(Function() Logged(Find(Of ListBox)(form, "lbConsole"), "Connection lost")))
        End Using
        ' Read after the Using block, so the form and server are already disposed before the file
        ' is checked.
        Dim lines As String = IO.File.ReadAllText(journal)
        Assert.Contains("LOGIN 0", lines)
        ' One data row written to the journal as a single line: tag, two numbers, field names,
        ' then the first client code.
        Assert.Contains("DATA 1 2 I_CLIENT_NAME I_CLIENT_FULLNAME C001", lines)
        Assert.Contains("CONNECTION LOST", lines)
        IO.File.Delete(journal)
    End Sub

    <Fact>
    Public Sub Disconnect_LosesTheConnection_AndConnectWorksAgain()
        Using server As PelnoLinServer.TradingServer = StartServer(), form As Global.MessageProCrypto.MessageProCrypto = Connect(server, True, "CLIENTS", "")
            Dim console As ListBox = Find(Of ListBox)(form, "lbConsole")
            ' Waits for the login to finish before disconnecting.
            Assert.True(WaitFor(Function() Find(Of Button)(form, "btnDisconnect").Enabled))
            Find(Of Button)(form, "btnDisconnect").PerformClick()
            Assert.True(WaitFor(Function() Logged(console, "Connection lost")))
            Assert.True(Find(Of Button)(form, "btnConnect").Enabled)
            Assert.False(Find(Of Button)(form, "btnDisconnect").Enabled)
            Find(Of Button)(form, "btnConnect").PerformClick()
            ' Two exact login lines show the second Connect succeeded on a fresh connection.
            Assert.True(WaitFor(Function() console.Items.Cast(Of Object)().Count(Function(item) item.ToString() = "Login with result 0") = 2))
            Assert.True(Find(Of Button)(form, "btnDisconnect").Enabled)
        End Using
    End Sub

End Class
