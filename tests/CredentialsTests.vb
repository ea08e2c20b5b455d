' Checks how the Service1 proxy sets UseDefaultCredentials: it is on for a new proxy, it depends
' on the Url assigned, and a caller's explicit setting survives a later Url change.
Imports ReproductorUI.Variables
Imports Xunit

Public Class CredentialsTests
    <Fact>
    Public Sub NewService1TakesTheSettingAndLocalCredentials()
        Dim proxy As New Service1()
        Assert.Equal("http://localhost:36813/Service1.asmx", proxy.Url)
        Assert.True(proxy.UseDefaultCredentials)
    End Sub

    ''' <summary>
    ''' The LOCALHOST case shows host matching ignores case, and the localhost:80 case shows the
    ''' host alone does not decide.
    ''' </summary>
    <Theory>
    <InlineData("http://otherhost:36813/Service1.asmx", False)>
    <InlineData("http://localhost:80/Service1.asmx", False)>
    <InlineData("http://LOCALHOST:1024/Service1.asmx", True)>
    Public Sub UrlChangeKeepsAutomaticCredentialsOnlyWhileLocal(url As String, expected As Boolean)
        Dim proxy As New Service1()
        proxy.Url = url
        Assert.Equal(expected, proxy.UseDefaultCredentials)
    End Sub

    <Fact>
    Public Sub UrlChangeLeavesCredentialsTheCallerSet()
        Dim proxy As New Service1()
        proxy.UseDefaultCredentials = True
        proxy.Url = "http://otherhost/Service1.asmx"
        Assert.True(proxy.UseDefaultCredentials)
    End Sub
End Class
