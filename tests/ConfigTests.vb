
''' <summary>
''' App's shared constructor loads AppConfig.xml once per process, so it is run the way the program
''' reaches it: App.exe started in a home of its own whose settings file cannot be read.
''' </summary>
Public Class ConfigTests

    <Fact>
    Public Sub UnreadableSettingsFileIsMovedAsideAndANewOneWritten()
        Dim home As String = NewTempFolder()
        Dim folder As String = Path.Combine(home, "Desktop", "CabineTRACK", "CabineTRACK Host App")
        Dim configFile As String = Path.Combine(folder, "AppConfig.xml")
        Directory.CreateDirectory(folder)
        File.WriteAllText(configFile, "<AppConfig><ListenPort>not xml")
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "App.exe") & """") With {.UseShellExecute = False}
        info.EnvironmentVariables("HOME") = home
        ' The program is single-instance: a second one hands over to the first through a pipe in TMPDIR.
        info.EnvironmentVariables("TMPDIR") = home
        Using program As Process = Process.Start(info)
            Try
                Assert.True(WaitFor(Function() File.Exists(configFile) AndAlso File.ReadAllText(configFile).Contains("</AppConfig>"), 30000))
                Dim backup As String = Assert.Single(Directory.GetFiles(folder, "AppConfig.backup.*"))
                Assert.Equal("<AppConfig><ListenPort>not xml", File.ReadAllText(backup))
                Assert.Contains("<ListenPort>14220</ListenPort>", File.ReadAllText(configFile))
                Assert.False(program.HasExited)
            Finally
                If Not program.HasExited Then program.Kill()
                program.WaitForExit()
            End Try
        End Using
        Directory.Delete(home, True)
    End Sub

End Class
