' Exercises the Service1 proxy: a synchronous hola() call, then holaAsync, whose completion
' handler prints either the result or the error.
Imports ReproductorUI.Variables

Module Program
    Sub Main()
        Dim proxy As New Service1()
        Console.WriteLine("Url: " & proxy.Url)
        Console.WriteLine("hola(): " & proxy.hola())
        Dim done As New Threading.ManualResetEvent(False)
        AddHandler proxy.holaCompleted,
            Sub(sender, e)
                If e.Error Is Nothing Then
                    Console.WriteLine("holaAsync: " & e.Result)
                Else
                    Console.WriteLine("holaAsync failed: " & e.Error.Message)
                End If
                ' Signals in both branches, because without it the WaitOne below would block
                ' forever.
                done.Set()
            End Sub
        proxy.holaAsync("example")
        done.WaitOne()
    End Sub
End Module
