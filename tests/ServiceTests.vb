''' <summary>
''' Tests the cosuserwebdesktop proxy against one StandIn listener shared by all tests, started on a
''' free loopback port when the shared URL field is first initialised. Each test gets a new proxy
''' from Service, aimed at that URL. The tests cover login row matching, the empty ValidateSystem
''' table, the Completed events of the async forms, and cancelling a call that never gets an answer.
''' </summary>
Public Class ServiceTests
    ' One stand-in for all the tests, on a free port of this machine.
    Private Shared ReadOnly StandInUrl As String = "http://localhost:" & StartStandIn() & "/cosuserwebdesktop.asmx"

    ''' <summary>
    ''' Binding to port 0 makes the system pick a free port. The probe is stopped so that
    ''' HttpListener can take that port.
    ''' </summary>
    Private Shared Function StartStandIn() As Integer
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        StandIn.Start("http://localhost:" & port & "/")
        Return port
    End Function

    ''' <summary>
    ''' A new proxy per call keeps event handlers and Url settings from carrying over between tests.
    ''' </summary>
    Private Shared Function Service() As cosuserwebdesktop
        Return New cosuserwebdesktop() With {.Url = StandInUrl}
    End Function

    <Fact>
    Public Sub UrlChangesNeverTouchCredentialsForTheRemoteDefault()
        Dim client As New cosuserwebdesktop()
        Assert.Equal("http://cos.braberel.com/cosuserwebdesktop.asmx", client.Url)
        ' The test asserts that changing Url, to the local address or back to the default, leaves
        ' UseDefaultCredentials as it was.
        client.Url = "http://localhost:8731/cosuserwebdesktop.asmx"
        Assert.False(client.UseDefaultCredentials)
        client.UseDefaultCredentials = True
        client.Url = "http://cos.braberel.com/cosuserwebdesktop.asmx"
        Assert.True(client.UseDefaultCredentials)
    End Sub

    <Fact>
    Public Sub validateloginReturnsOnlyTheMatchingUser()
        Dim rows As DataRowCollection = Service().validatelogin("bob", "bob-pw", "U-1002", "GP-9").Rows
        Assert.Equal(1, rows.Count)
        Assert.Equal("U-1002", rows(0)("Uniqueid"))
        ' MatchingUsers needs both UserId and Password to match, so bob with alice's password gets
        ' an empty table.
        Assert.Equal(0, Service().validatelogin("bob", "alice-pw", "U-1002", "GP-9").Rows.Count)
    End Sub

    <Fact>
    Public Sub ValidateSystemBringsBackTheRefusal()
        ' StandIn answers every operation other than validatelogin with an empty table, whatever
        ' the arguments.
        Assert.Equal(0, Service().ValidateSystem("U-1001", "G-1").Rows.Count)
    End Sub

    <Fact>
    Public Sub AsyncFormsRaiseCompletedWithTheResult()
        Dim client As cosuserwebdesktop = Service()
        Dim login As validateloginCompletedEventArgs = Nothing, system As ValidateSystemCompletedEventArgs = Nothing
        ' Set to two so that Wait returns only after both Completed events have signalled.
        Dim done As New CountdownEvent(2)
        AddHandler client.validateloginCompleted, Sub(sender, e)
                                                      login = e
                                                      done.Signal()
                                                  End Sub
        AddHandler client.ValidateSystemCompleted, Sub(sender, e)
                                                       system = e
                                                       done.Signal()
                                                   End Sub
        client.validateloginAsync("alice", "alice-pw", "U-1001", "GP-7", "login")
        client.ValidateSystemAsync("U-1001", "G-1", "system")
        Assert.True(done.Wait(10000))
        Assert.Equal("alice", login.Result.Rows(0)("UserId"))
        Assert.Equal(0, system.Result.Rows.Count)
    End Sub

    <Fact>
    Public Sub CancelAsyncEndsThePendingCallAsCancelled()
        ' A listener that never answers keeps the call pending.
        Dim silent As New TcpListener(IPAddress.Loopback, 0)
        silent.Start()
        ' Nothing ever reads from this listener, so no response comes back and the call stays
        ' pending until it is cancelled.
        Dim client As New cosuserwebdesktop() With {.Url = "http://localhost:" & CType(silent.LocalEndpoint, IPEndPoint).Port & "/"}
        Dim completed As validateloginCompletedEventArgs = Nothing
        Dim done As New ManualResetEvent(False)
        AddHandler client.validateloginCompleted, Sub(sender, e)
                                                      completed = e
                                                      done.Set()
                                                  End Sub
        client.validateloginAsync("alice", "alice-pw", "U-1001", "GP-7", "pending")
        ' The same userState given to validateloginAsync picks out which pending call to cancel.
        client.CancelAsync("pending")
        Assert.True(done.WaitOne(10000))
        Assert.True(completed.Cancelled)
        ' Reading Result on cancelled event args throws instead of returning a table.
        Assert.ThrowsAny(Of InvalidOperationException)(Function() completed.Result)
        silent.Stop()
    End Sub
End Class
