Public Class MessageProCrypto
    Private Session As PelnoLin.SrvrSession
    Private Table As PelnoLin.Table
    Private i, j, endTimer, connresult, disconn
    Private tableName As String
    Private FieldAcronym As String
    Private Item As String
    Private s As String

    Public Sub New()
        InitializeComponent()
        AddHandler btnConnect.Click, AddressOf btnConnect_Click
    End Sub


#Region "Sleep"

    Private Declare Function WaitMessage Lib "user32.dll" () As Long

    ''' <summary>
    ''' Blocks for the given number of seconds while still pumping window messages; for 2 seconds
    ''' the timer interval is 2000 ms. Timer1_Tick ends the loop by clearing endTimer.
    ''' </summary>
    Public Sub Wait(ByVal seconds)
        Timer1.Start()
        endTimer = 1
        Timer1.Interval = 1000 * (seconds)
        Do While (endTimer = 1)
            WaitMessage()
            ' DoEvents lets other handlers run inside this loop, including ones that call Wait
            ' again.
            Application.DoEvents()
        Loop
        Timer1.Stop()
    End Sub
    Private Sub Timer1_Timer()
        Timer1.Interval = 0
    End Sub
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        endTimer = 0
    End Sub

#End Region


    Public Sub Session_OnLogin(ByVal LoginResult As Integer)
        lbConsole.Items.Add("Login with result " & LoginResult)
        ' Selecting the last item scrolls the log to the newest line.
        lbConsole.SelectedIndex = lbConsole.Items.Count - 1
        connresult = LoginResult
        btnConnect.Enabled = False
        btnDisconnect.Enabled = True
    End Sub


    ''' <summary>
    ''' Message is late-bound, so Count, Command and Value are resolved at run time.
    ''' </summary>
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
        CObj(Session).Dispose()
    End Sub


    Private Sub btnDisconnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisconnect.Click
        Session.Disconnect()
        Session.CryptoStop()

    End Sub

    Private Sub cbCrypto_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbCrypto.CheckedChanged
        ' Certificate fields are editable only while encryption is checked; the box starts
        ' checked.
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
