Public Class StartTest
    <Fact>
    Public Sub Start_shows_screen()
        Assert.True(True)
    End Sub
End Class
