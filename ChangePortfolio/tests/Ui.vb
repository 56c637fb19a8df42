''' <summary>
''' Drives a real form on the test's thread against the trading-server stand-in started in-process.
''' </summary>
Public Module Ui

    ''' <summary>
    ''' Starts a server on a free loopback port with the stand-in's data, and lets the objects that
    ''' the form creates post their events to this thread, as under Application.Run.
    ''' </summary>
    Public Function StartServer() As PelnoLinServer.TradingServer
        Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Dim server As New PelnoLinServer.TradingServer(0, "data.txt")
        server.Start()
        Return server
    End Function

    Public Function Find(Of T As Control)(ByVal form As Form, ByVal name As String) As T
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>
    ''' Pumps the form's messages until the condition holds, for ten seconds at most.
    ''' </summary>
    Public Function WaitFor(ByVal condition As Func(Of Boolean)) As Boolean
        Dim until As DateTime = DateTime.Now.AddSeconds(10)
        Do Until condition() OrElse DateTime.Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Return condition()
    End Function

    Public Function Logged(ByVal log As ListBox, ByVal line As String) As Boolean
        Return log.Items.Cast(Of Object)().Any(Function(item) item.ToString().Contains(line))
    End Function

End Module
