Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Threading
Imports ReproductorUI.Variables
Imports Stubs
Imports Xunit

Public Class CallTests
    Implements IDisposable

    ''' <summary>
    ''' Contains &amp; and &lt; so that the equality checks also prove the server's XML escaping
    ''' round-trips through the proxy.
    ''' </summary>
    Private Const Greeting As String = "Hola & <amigo>"
    Private ReadOnly server As HttpListener = Service1Server.Start(Service1Server.DefaultPrefix, Greeting)

    Public Sub Dispose() Implements IDisposable.Dispose
        server.Close()
    End Sub

    ' Starts holaAsync(state), runs afterStart, and waits a bounded time for holaCompleted.
    Private Shared Async Function CompleteHolaAsync(proxy As Service1, state As Object, Optional afterStart As Action = Nothing) As Task(Of holaCompletedEventArgs)
        ' Counts handler runs so the helper can assert that the event fired exactly once for this
        ' call.
        Dim raised As Integer = 0
        Dim completed As New TaskCompletionSource(Of holaCompletedEventArgs)()
        AddHandler proxy.holaCompleted, Sub(sender, e)
                                            Interlocked.Increment(raised)
                                            ' TrySetResult ignores a second raise, which leaves
                                            ' the count to reveal it.
                                            completed.TrySetResult(e)
                                        End Sub
        proxy.holaAsync(state)
        afterStart?.Invoke()
        ' WhenAny returns whichever task ends first, so if the 10-second delay wins, the test
        ' fails here instead of hanging.
        Assert.Same(completed.Task, Await Task.WhenAny(completed.Task, Task.Delay(10000)))
        Assert.Equal(1, raised)
        Return completed.Task.Result
    End Function

    <Fact>
    Public Sub HolaReturnsTheGreeting()
        Assert.Equal(Greeting, New Service1().hola())
    End Sub

    <Fact>
    Public Async Function HolaAsyncCompletesWithTheGreetingAndState() As Task
        Dim state As New Object()
        Dim e = Await CompleteHolaAsync(New Service1(), state)
        Assert.Null(e.Error)
        Assert.Same(state, e.UserState)
        Assert.Equal(Greeting, e.Result)
    End Function

    <Fact>
    Public Async Function CancelAsyncCancelsTheWaitingCall() As Task
        ' Port 0 picks a free port, and connections to it are accepted but never answered, so the
        ' call stays pending until it is cancelled.
        Dim silent As New TcpListener(IPAddress.Loopback, 0)
        silent.Start()
        Try
            Dim proxy As New Service1() With {.Url = "http://localhost:" & CType(silent.LocalEndpoint, IPEndPoint).Port & "/Service1.asmx"}
            Dim state As New Object()
            ' Cancels after holaAsync has started, passing the same state object that identifies
            ' the pending call.
            Dim e = Await CompleteHolaAsync(proxy, state, Sub() proxy.CancelAsync(state))
            Assert.True(e.Cancelled)
            Assert.Throws(Of InvalidOperationException)(Function() e.Result)
        Finally
            silent.Stop()
        End Try
    End Function

    <Fact>
    Public Async Function CallsFailWithNothingListening() As Task
        ' Expects nothing to listen on port 1, so both the synchronous call and the asynchronous
        ' call fail to connect.
        Dim proxy As New Service1() With {.Url = "http://localhost:1/Service1.asmx"}
        Assert.Throws(Of WebException)(Function() proxy.hola())
        Dim e = Await CompleteHolaAsync(proxy, Nothing)
        Assert.NotNull(e.Error)
        ' Reading Result rethrows the stored Error wrapped in TargetInvocationException.
        Assert.Throws(Of TargetInvocationException)(Function() e.Result)
    End Function
End Class
