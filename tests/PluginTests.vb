''' <summary>
''' Runs the built example host as a separate process under mono and checks the console lines it
''' prints. Every run prints the name line first, so most tests skip it. One test compares the
''' action listing with the plug-in's own GetActionList. Another checks the warning that redetect
''' gives when no player is found. A theory checks the messages that each posting action sends. One
''' test calls CatchAddinfo directly with an ID one past the end of the list.
''' </summary>
Public Class PluginTests

    ''' <summary>Starts the built example host with the given arguments and returns the lines it prints.</summary>
    Private Shared Function RunExample(ByVal args As String) As String()
        ' Swaps the tests/bin part of the test's base directory for example/bin, so
        ' ".../tests/bin/Debug/" becomes ".../example/bin/Debug/".
        Dim outDir = AppDomain.CurrentDomain.BaseDirectory.Replace(Path.Combine("tests", "bin"), Path.Combine("example", "bin"))
        ' The executable path is quoted so that spaces survive, but args is appended raw, so "0 1
        ' 2" reaches Main as three arguments.
        Dim start As New ProcessStartInfo("mono", """" & Path.Combine(outDir, "Example.exe") & """ " & args)
        start.UseShellExecute = False
        start.RedirectStandardOutput = True
        start.StandardOutputEncoding = Encoding.UTF8
        ' UTF-8 on both sides keeps names such as "Nächster Titel" equal to the expected strings.
        start.EnvironmentVariables("LANG") = "C.UTF-8"
        Using proc = Process.Start(start)
            ' Reading all output before WaitForExit keeps the child from blocking on a full output
            ' pipe.
            Dim output = proc.StandardOutput.ReadToEnd()
            proc.WaitForExit()
            Assert.Equal(0, proc.ExitCode)
            ' Splitting on LF with RemoveEmptyEntries drops the empty entry left after the final
            ' newline.
            Return output.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
        End Using
    End Function

    <Fact>
    Public Sub ExampleListsNameIdAndActionsInOrder()
        Dim lines = RunExample("")
        Assert.Equal("Windows Media Player (34)", lines(0))
        Dim names = New X10WMP.clsWMP().GetActionList()
        Assert.Equal(22, names.Length)
        ' Select's index argument rebuilds the "i: name" lines that Program prints, for example
        ' "0: WMP: Play/Pause".
        Assert.Equal(names.Select(Function(name, id) id & ": " & name), lines.Skip(1))
    End Sub

    <Fact>
    Public Sub RedetectWarnsWhenNoPlayerIsFound()
        ' Action 4 reports its failure through Info.Show, which puts the enum name "Warnung" in
        ' front of the text.
        Assert.Equal({"Windows Media Player (34)", "WMP: Neu erkennen", "Warnung: Der Mediaplayer konnte nicht erkannt werden"}, RunExample("4"))
    End Sub

    ''' <summary>
    ''' Each row is one posting job: its action IDs, then the lines expected after the name line.
    ''' "msg wParam" stands for the stand-in's PostMessageA line to window handle 0.
    ''' </summary>
    <Theory>
    <InlineData("0 1 2 3", "WMP: Play/Pause", "111 4978", "WMP: Stop", "111 4979", "WMP: Nächster Titel", "111 497A", "WMP: Voriger Titel", "111 497B")>
    <InlineData("5 6 7", "WMP: Leiser", "100 77", "101 77", "WMP: Lauter", "100 78", "101 78", "WMP: Mute", "100 76", "101 76")>
    <InlineData("8", "WMP: WMP schließen", "10 0")>
    <InlineData("9 10", "WMP: Shuffle an/aus", "111 1499A", "WMP: Repeat an/aus", "111 1499B")>
    <InlineData("11 12", "WMP: Schnelles Vorspulen an/aus", "111 1497D", "WMP: Schnelles Zurückspulen an/aus", "111 1497C")>
    <InlineData("13 14 15", "WMP: Abspielgeschwindigkeit schnell", "111 14992", "WMP: Abspielgeschwindigkeit normal", "111 14993", "WMP: Abspielgeschwindigkeit langsam", "111 14994")>
    <InlineData("16 17", "WMP: Zum Vollmodus wechseln", "111 1495C", "WMP: Zum Designmodus wechseln", "111 1495D")>
    <InlineData("18 19 20", "WMP: Videogröße 50%", "111 1496F", "WMP: Videogröße 100%", "111 14970", "WMP: Videogröße 200%", "111 14971")>
    <InlineData("21", "WMP: Vollbild", "keybd_event bVk=0xA4 bScan=0x0 dwFlags=0x0 dwExtraInfo=0x0", "100 D", "101 D", "keybd_event bVk=0xA4 bScan=0x0 dwFlags=0x2 dwExtraInfo=0x0")>
    Public Sub PostingActionsReachThePlayerWindow(ByVal ids As String, ByVal ParamArray expected() As String)
        ' Expands the shorthand, so "111 4978" becomes "PostMessageA hwnd=0x0 msg=0x111
        ' wParam=0x4978 lParam=0x0", while lines that start with WMP: or keybd_event are kept as
        ' they are.
        Dim lines = expected.Select(Function(line) If(line.StartsWith("WMP:") OrElse line.StartsWith("keybd_event"), line,
            "PostMessageA hwnd=0x0 msg=0x" & line.Replace(" ", " wParam=0x") & " lParam=0x0"))
        Assert.Equal(lines, RunExample(ids).Skip(1))
    End Sub

    <Fact>
    Public Sub CatchAddinfoThrowsForAnIdPastTheList()
        Dim action As New X10Interfaces.StrucAction
        action.ActionID = 22
        ' The list holds 22 names with indices 0 to 21, so ID 22 is the first index past the end.
        Assert.Throws(Of IndexOutOfRangeException)(Function() New X10WMP.clsWMP().CatchAddinfo(action, False))
    End Sub
End Class
