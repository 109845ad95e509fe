' Starts FlashCardInator.exe with mono as a user does, and closes its message boxes with xdotool.
Public Class Module1Tests

    Private Const HelpFirstLine As String = "FlashCardInator v1.0  by Jordan Smith"

    ''' <summary>
    ''' Launches the program under mono with the path quoted, so a path containing spaces stays one
    ''' argument, and redirects standard input and output.
    ''' </summary>
    Private Shared Function Start(argument As String) As Process
        Dim exe = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "FlashCardInator.exe")
        Dim program = Process.Start(New ProcessStartInfo("mono", """" & exe & """ " & argument) With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True})
        ' Closing standard input means any read from it finds end of input instead of waiting for
        ' a key.
        program.StandardInput.Close()
        Return program
    End Function

    Private Shared Function Ended(program As Process) As Boolean
        ' Gives the program 20 seconds, then kills it so a hung run does not outlive the test.
        If program.WaitForExit(20000) Then Return True
        program.Kill()
        Return False
    End Function

    Private Shared Function Output(argument As String) As String
        Dim program = Start(argument)
        ' Reads output asynchronously before waiting, so a full output pipe cannot stall the
        ' program while WaitForExit blocks.
        Dim reading = program.StandardOutput.ReadToEndAsync()
        Assert.True(Ended(program))
        Return reading.Result.Trim()
    End Function

    Private Shared Function Boxes() As String()
        Dim search = Process.Start(New ProcessStartInfo("xdotool", "search --onlyvisible --name ^FlashCardInator$") With {
            .UseShellExecute = False, .RedirectStandardOutput = True})
        Dim ids = search.StandardOutput.ReadToEnd()
        search.WaitForExit()
        ' xdotool prints one window id per line; dropping empty entries removes the trailing
        ' newline, so no match gives an empty array.
        Return ids.Split({ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    <Fact>
    Public Sub NoArgumentPrintsHelpAndWaitsForAKey()
        Dim text = Output("")
        Assert.StartsWith(HelpFirstLine, text)
        Assert.EndsWith("press any key", text)
    End Sub

    <Fact>
    Public Sub OtherNamePrintsErrorThenHelp()
        ' The two newlines expect a blank line between the error and the help text.
        Assert.StartsWith("Error: Program can only read text files." & Environment.NewLine & Environment.NewLine & HelpFirstLine, Output("notes.doc"))
    End Sub

    ' The path has a space and the name ends in .TXT, as a dropped file may.
    <Theory>
    <InlineData(3)>
    <InlineData(0)>
    Public Sub TextFileShowsEachLineInItsOwnBox(lines As Integer)
        Dim folder = IO.Path.Combine(IO.Path.GetTempPath(), "flash cards " & Guid.NewGuid().ToString())
        Dim file = IO.Path.Combine(IO.Directory.CreateDirectory(folder).FullName, "CARDS.TXT")
        IO.File.WriteAllLines(file, Enumerable.Range(1, lines).Select(Function(n) "card " & n))
        Dim program = Start("""" & file & """")
        ' Starts empty, so the first box is accepted whatever its id.
        Dim closed = ""
        For box = 1 To lines
            Dim deadline = Date.Now.AddSeconds(20)
            Dim shown = Boxes()
            ' One box at a time: exactly one is shown, and it is not the one just closed.
            Do Until shown.Length = 1 AndAlso shown(0) <> closed
                ' Polls every 200 ms and fails after 20 seconds, reporting which box and how many
                ' were shown.
                Assert.True(Date.Now < deadline, $"box {box} of {lines}: {shown.Length} shown")
                Threading.Thread.Sleep(200)
                shown = Boxes()
            Loop
            closed = shown(0)
            Process.Start("xdotool", $"key --window {closed} Return").WaitForExit()
        Next
        ' With zero lines the loop is skipped, so the program must exit without showing any box.
        Assert.True(Ended(program))
        IO.Directory.Delete(folder, True)
    End Sub

End Class
