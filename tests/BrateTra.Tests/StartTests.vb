''' <summary>
''' Tests the BrateTra program in two ways: its download form is built in process so that its single
''' control and window settings can be checked, and the built executable is started twice under
''' mono. The second start must exit by itself with code zero within a minute, while the first keeps
''' running.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub DownloadFormOpensWithItsBrowserAndIcon()
        Using form As New BrateTra.DownloadForm()
            form.Show()
            ' Assert.Single fails unless the form holds exactly one control, and that control must
            ' be the browser.
            Dim browser = Assert.IsType(Of WebBrowser)(Assert.Single(form.Controls))
            Assert.Equal(DockStyle.Fill, browser.Dock)
            Assert.Equal(FormBorderStyle.FixedSingle, form.FormBorderStyle)
            Assert.Equal("BrateTra", form.Text)
            Assert.Equal(16, form.Icon.Width)
        End Using
    End Sub

    <Fact>
    Public Sub SecondStartHandsOverAndEnds()
        Dim exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "BrateTra.exe")
        ' The pipe file name ends with the first ten of the 32 hex digits of the assembly's module
        ' version id, so it changes with each build.
        Dim pipe = Path.Combine(Path.GetTempPath(), "CoreFxPipe_" & Environment.UserName &
            GetType(BrateTra.DownloadForm).Assembly.ManifestModule.ModuleVersionId.ToString("N").Substring(0, 10))
        Dim traced As New ProcessStartInfo("mono", "--trace=T:Mono.NullBrowser.DOM.Navigation """ & exe & """") With {
            .UseShellExecute = False, .RedirectStandardOutput = True}
        Using first = Process.Start(traced)
            Try
                ' The first start is the server once its window navigates to the vendor's page.
                Dim line = first.StandardOutput.ReadLine()
                ' The loop also stops at the end of output; the line is then Nothing and the check
                ' below fails.
                While line IsNot Nothing AndAlso Not line.Contains("Go (string)")
                    line = first.StandardOutput.ReadLine()
                End While
                Assert.Contains("http://www.vendor.example/DownloadProduct.html", line)
                Using second = Process.Start("mono", """" & exe & """")
                    Assert.True(second.WaitForExit(60000), "the second start did not end by itself")
                    Assert.Equal(0, second.ExitCode)
                End Using
                Assert.False(first.HasExited)
            Finally
                ' Killed, the first start leaves its pipe behind; later starts of this build would miss each other.
                If Not first.HasExited Then first.Kill()
                first.WaitForExit()
                File.Delete(pipe)
            End Try
        End Using
    End Sub

End Class
