' Starts the programs as a user does (mono, stdin closed) and reads what they print and
' what the Excel stand-in then lists in its file under the application-data folder.
Public Class ProgramTests
    Private ReadOnly Here As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c)
    Private ReadOnly ConfigHome As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    Private ReadOnly ListPath As String = Path.Combine(ConfigHome, "Excel", "AddIns.txt")

    Private Function Run(exe As String) As String
        Dim info As New ProcessStartInfo("mono", """" & exe & """") With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True,
            .StandardOutputEncoding = Text.Encoding.UTF8}
        ' Lets Mono resolve backslash paths such as the add-in's.
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        info.EnvironmentVariables("LANG") = "C.UTF-8"
        info.EnvironmentVariables("XDG_CONFIG_HOME") = ConfigHome
        Using child = Process.Start(info)
            ' With input closed, any read for a key press ends at once instead of blocking.
            child.StandardInput.Close()
            ' Reading all output before waiting avoids a stall on a full pipe.
            Dim output = child.StandardOutput.ReadToEnd()
            child.WaitForExit()
            Return output
        End Using
    End Function

    Private Function Listed() As String()
        ' No file means nothing was listed.
        Return If(File.Exists(ListPath), File.ReadAllLines(ListPath), New String() {})
    End Function

    <Fact>
    Public Sub InstallRegistersTheAddInBesideTheExeAndTurnsItOn()
        Assert.Contains("Плагин успешно установлен.", Run(Path.Combine(Here, "ExcelInstall.exe")))
        Assert.Equal({"True" & vbTab & Here & "\DigitToWords.xll"}, Listed())
    End Sub

    <Fact>
    Public Sub InstallWithoutTheAddInFileReportsTheErrorAndListsNothing()
        ' Only the exe and Excel.dll are copied, so AddIns.Add finds no add-in file and throws.
        Dim bare = Directory.CreateDirectory(Path.Combine(ConfigHome, "bare")).FullName
        For Each name In {"ExcelInstall.exe", "Excel.dll"}
            File.Copy(Path.Combine(Here, name), Path.Combine(bare, name))
        Next
        Assert.Matches("Ошибка установки плагина: .*DigitToWords\.xll", Run(Path.Combine(bare, "ExcelInstall.exe")))
        Assert.Empty(Listed())
    End Sub

    <Fact>
    Public Sub UninstallTurnsOffOnlyTheAddIn()
        Directory.CreateDirectory(Path.GetDirectoryName(ListPath))
        ' Two installed entries, so the test can show that only DigitToWords.xll is switched off.
        File.WriteAllLines(ListPath, {"True" & vbTab & "/addins\DigitToWords.xll", "True" & vbTab & "/addins\Other.xll"})
        Assert.Contains("Удаление завершено.", Run(Path.Combine(Here, "ExcelUninstall.exe")))
        Assert.Equal({"False" & vbTab & "/addins\DigitToWords.xll", "True" & vbTab & "/addins\Other.xll"}, Listed())
    End Sub
End Class
