''' <summary>
''' Logs a user into a PelnoLin server session, optionally encrypted, then loads one table into a
''' grid while writing session events to a console list. The connect handler starts the session and
''' blocks in Wait, which pumps window messages until Timer1 ticks, so Session_OnLogin can run
''' meanwhile and store its result in connresult. Only a zero result leads to opening the table,
''' whose rows arrive later through Table_OnData. Session and Table live in fields shared by all
''' handlers, and the login and connection-lost events swap which of the connect and disconnect
''' buttons is enabled.
''' </summary>
Public Class MessageProCrypto
    Private Session As PelnoLin.SrvrSession
    Private Table As PelnoLin.Table
    ''' <summary>
    ''' Late-bound fields: i and j are the loop counters of Table_OnData, endTimer is the Wait loop
    ''' flag, and connresult holds the last login result, or Nothing while none has arrived.
    ''' </summary>
    Private i, j, endTimer, connresult, disconn
    Private tableName As String
    Private FieldAcronym As String
    Private Item As String
    Private s As String

    Public Sub New()
        InitializeComponent()
        AddHandler btnConnect.Click, AddressOf btnConnect_Click
    End Sub

    ''' <summary>
    ''' Connects a new session, encrypted while cbCrypto is checked, waits a second for the login,
    ''' and then requests the table named in tbTableName.
    ''' </summary>
    Private Sub btnConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Session = CreateObject("PelnoLin.SrvrSession")
        AddHandler Session.OnLogin, AddressOf Session_OnLogin
        AddHandler Session.OnConnectionLost, AddressOf Session_OnConnectionLost
        AddHandler Session.OnMessage, AddressOf Session_OnMessage
        AddHandler Session.OnStatusMessage, AddressOf Session_OnStatusMessage
        If cbCrypto.Checked = True Then
            Session.CryptoStart("", tbStorage.Text, tbUserCerID.Text, tbServerCerID.Text)
        End If
        Session.ServerAddress = tbServer.Text
        Session.ServerPort = tbPort.Text
        Session.UserName = tbLogin.Text
        Session.Password = tbPassword.Text
        Session.JournalName = tbJournal.Text
        ' Cleared so that a result left from an earlier login cannot pass the check below; only
        ' Session_OnLogin, running during Wait, sets it again.
        connresult = Nothing
        Session.Connect()
        Wait(1)
        ' Nothing means no login event came within the one-second wait; zero is the result that
        ' Session_OnLogin also treats as success.
        If connresult IsNot Nothing AndAlso connresult = 0 Then
            tableName = tbTableName.Text
            Table = CreateObject("PelnoLin.Table")
            AddHandler Table.OnData, AddressOf Table_OnData
            Table.Open(Session, tableName, PelnoLin.ETableType.tabNoneAddr)
            Table.GetData()
        End If
    End Sub

    ''' <summary>
    ''' Shows the rows in dgTable, one column for each field of the table's structure, named by
    ''' the field's acronym.
    ''' </summary>
    Public Sub Table_OnData(ByVal Code As Integer, ByVal DataRowSet As Object, ByVal TableName As String)
        ' Columns are rebuilt from the table's current structure on each delivery, so the grid's
        ' column count equals the field count that the inner loop uses.
        dgTable.Columns.Clear()
        For i = 0 To Table.Structure.Count - 1
            FieldAcronym = Table.Structure.FieldAcronym(i)
            dgTable.Columns.Add(FieldAcronym, FieldAcronym)
        Next
        For j = 0 To DataRowSet.Count - 1
            ' The row is appended before its cells are written; the grid indexer takes the column
            ' first, so dgTable(i, j) is field i of row j.
            dgTable.Rows.Add()
            For i = 0 To dgTable.ColumnCount - 1
                Item = DataRowSet.GetRow(j).Item(i)
                dgTable(i, j).Value = Item
            Next
        Next
    End Sub


#Region "Sleep"

    Private Declare Function WaitMessage Lib "user32.dll" () As Long

    ''' <summary>
    ''' Blocks the caller without freezing the form: WaitMessage sleeps until a message arrives and
    ''' DoEvents dispatches it, which lets Tick and the session events run. With seconds = 1 the
    ''' interval is 1000 ms.
    ''' </summary>
    Public Sub Wait(ByVal seconds)
        Timer1.Start()
        endTimer = 1
        Timer1.Interval = 1000 * (seconds)
        Do While (endTimer = 1)
            WaitMessage()
            Application.DoEvents()
        Loop
        Timer1.Stop()
    End Sub
    Private Sub Timer1_Timer()
        Timer1.Interval = 0
    End Sub
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Ends the Wait loop on its next pass.
        endTimer = 0
    End Sub

#End Region


    Public Sub Session_OnLogin(ByVal LoginResult As Integer)
        lbConsole.Items.Add("Login with result " & LoginResult)
        lbConsole.SelectedIndex = lbConsole.Items.Count - 1
        ' Read by btnConnect_Click after Wait returns.
        connresult = LoginResult
        If LoginResult = 0 Then
            btnConnect.Enabled = False
            btnDisconnect.Enabled = True
        End If
    End Sub


    Public Sub Session_OnMessage(ByVal Message)
        lbConsole.Items.Add(" Message( [" & Message.Count & "], " & Message.Command & ", " & Message.Value(1) & ")")
        lbConsole.SelectedIndex = lbConsole.Items.Count - 1
    End Sub

    Public Sub Session_OnStatusMessage(ByVal Message)
        lbConsole.Items.Add(" StatusMessage( [" & Message.Code & "], " & Message.Class & ", " & Message.Description & ")")
        lbConsole.SelectedIndex = lbConsole.Items.Count - 1
    End Sub

    Public Sub Session_OnConnectionLost()
        lbConsole.Items.Add("Connection lost")
        lbConsole.SelectedIndex = lbConsole.Items.Count - 1
        btnConnect.Enabled = True
        btnDisconnect.Enabled = False
        ' Releases the session object, so a later connect needs a new one, which btnConnect_Click
        ' creates.
        CObj(Session).Dispose()
    End Sub


    Private Sub btnDisconnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisconnect.Click
        Session.Disconnect()
        Session.CryptoStop()

    End Sub

    Private Sub cbCrypto_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbCrypto.CheckedChanged
        ' The certificate fields are read only when encryption is on, so their enabled state
        ' follows the check box.
        If cbCrypto.Checked = True Then
            tbStorage.Enabled = True
            tbUserCerID.Enabled = True
            tbServerCerID.Enabled = True
        Else
            tbStorage.Enabled = False
            tbUserCerID.Enabled = False
            tbServerCerID.Enabled = False
        End If
    End Sub
End Class
