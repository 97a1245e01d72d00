''' <summary>
''' Checks how the program starts, both in-process through RunProgram and as its own mono process
''' driven by xdotool keystrokes. The in-process test reads the dialog caption and expects the
''' screen definition file to exist afterwards. The process tests cover a normal start, an
''' unreadable screen definition and an unreachable database. Files are read and written in
''' Shift-JIS through the shared paths from ProgramTest.
''' </summary>
Public Class StartTests
    Inherits ProgramTest

    <Fact>
    Public Sub StartShowsHeaderAndKeys_AndWritesDefaultScreenDefinition()
        Dim strCaption As String = Nothing
        RunProgram(Sub(dlg) strCaption = dlg.Text)
        Assert.Equal("MT2222客層別売上詳細表", strCaption)
        Assert.True(IO.File.Exists(ScreenDefinitionFile))
    End Sub
End Class

''' <summary>
''' The program started as a user starts it: its own process, under the test run's display.
''' </summary>
Public Class ProcessStartTests
    Inherits ProgramTest

    Private Shared Function fncStart(ByVal strFolder As String) As Process
        ' Mono resolves MT2222.exe against the working directory, so the folder chosen here
        ' decides which executable and INI files are used.
        Return Process.Start(New ProcessStartInfo("mono", "MT2222.exe") With {.UseShellExecute = False, .WorkingDirectory = strFolder})
    End Function

    <Fact>
    Public Sub StartedProgramOpensDialog_AndF1EndsIt()
        Using p As Process = fncStart(Application.StartupPath)
            ' The pattern needs a character other than a space after MT2222, so it matches the
            ' main caption and not a window titled exactly MT2222; the search can list several
            ' ids, one per line.
            Dim strWindow As String = fncXdotool("search --sync --onlyvisible --name ""^MT2222[^ ]""")
            fncXdotool("windowfocus --sync " & strWindow.Split(CChar(vbLf))(0))
            fncXdotool("key F1")
            Assert.True(p.WaitForExit(30000))
        End Using
        ' Checks the settings file after the process has ended.
        Assert.Contains("<Xml担当者>00001</Xml担当者>", IO.File.ReadAllText(SettingsFile, ShiftJis))
    End Sub

    <Fact>
    Public Sub UnreadableScreenDefinition_ShowsMessage90AndEnds()
        ' The file is left as truncated XML so that reading it fails.
        IO.File.WriteAllText(ScreenDefinitionFile, "<XmlData><Xml名称>", ShiftJis)
        Using p As Process = fncStart(Application.StartupPath)
            ' Message 90 is the only window; the program ends cleanly once it is answered.
            Dim strWindow As String = fncXdotool("search --sync --onlyvisible --name ""^MT2222$""")
            fncXdotool("windowfocus --sync " & strWindow.Split(CChar(vbLf))(0))
            fncXdotool("key Return")
            Assert.True(p.WaitForExit(30000))
            Assert.Equal(0, p.ExitCode)
        End Using
        ' The broken file must be left exactly as it was written.
        Assert.Equal("<XmlData><Xml名称>", IO.File.ReadAllText(ScreenDefinitionFile, ShiftJis))
    End Sub

    <Fact>
    Public Sub WithoutDatabase_ShowsMessageAndEnds()
        Dim strFolder As String = IO.Path.Combine(IO.Path.GetTempPath(), "mt2222-nodb")
        If IO.Directory.Exists(strFolder) Then IO.Directory.Delete(strFolder, True)
        ' Only top-level files are copied, so the fresh INI folder holds just the rewritten
        ' settings file.
        IO.Directory.CreateDirectory(IO.Path.Combine(strFolder, "INI"))
        For Each strFile As String In IO.Directory.GetFiles(Application.StartupPath)
            IO.File.Copy(strFile, IO.Path.Combine(strFolder, IO.Path.GetFileName(strFile)))
        Next
        IO.File.WriteAllText(IO.Path.Combine(strFolder, "INI", "初期設定.xml"),
                             IO.File.ReadAllText(SettingsFile, ShiftJis).Replace("Port=54329", "Port=1"), ShiftJis)
        Using p As Process = fncStart(strFolder)
            Dim strWindow As String = fncXdotool("search --sync --onlyvisible --name ""^MT2222$""")
            fncXdotool("windowfocus --sync " & strWindow.Split(CChar(vbLf))(0))
            fncXdotool("key Return")
            Assert.True(p.WaitForExit(30000))
        End Using
        ' No screen definition should be written when startup ends without a database.
        Assert.False(IO.File.Exists(IO.Path.Combine(strFolder, "INI", "MT2222_客層売上詳細表.xml")))
    End Sub
End Class
