Public Class ServiceTests
    <Fact>
    Public Sub UrlChangesNeverTouchCredentialsForTheRemoteDefault()
        Dim client As New cosuserwebdesktop()
        Assert.Equal("http://cos.braberel.com/cosuserwebdesktop.asmx", client.Url)
        client.Url = "http://localhost:8731/cosuserwebdesktop.asmx"
        Assert.False(client.UseDefaultCredentials)
        client.UseDefaultCredentials = True
        client.Url = "http://cos.braberel.com/cosuserwebdesktop.asmx"
        Assert.True(client.UseDefaultCredentials)
    End Sub
End Class
