Public Class SmokeTests
    <Fact>
    Public Sub Smoke()
        TestHost.Run(Sub()
                         Assert.NotNull(TestHost.Host.Ribbon)
                         Assert.True(Synchro.LoginIfNotLogged(True))
                         MessageBox.Show("hello world", "caption")
                         Console.WriteLine(String.Join(vbLf, TestHost.Shown))
                     End Sub)
    End Sub
End Class
