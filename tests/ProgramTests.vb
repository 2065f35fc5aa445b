' Each program is started as a user starts it, and Run is clicked on its form as the program joins it.
' The tests share one display, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class ProgramTests

    ' Starts the built exe under mono, waits for its window and presses Quit through its mnemonic.
    Private Shared Sub ShowsWindowAndQuits(program As Type, title As String)
        Using process = Diagnostics.Process.Start("mono", """" & program.Assembly.Location & """")
            Dim window = ""
            ' Polls up to 60 times at 500 ms intervals, so the window has about 30 seconds to
            ' appear.
            For attempt = 1 To 60
                ' xdotool prints one window id per line and prints nothing while no visible window
                ' has this title.
                window = Xdotool("search --onlyvisible --name """ & title & """")
                If window <> "" Then Exit For
                Threading.Thread.Sleep(500)
            Next
            Assert.NotEqual("", window)
            ' Only the first matching id is used, and the pointer is moved into that window before
            ' the key press.
            Xdotool("mousemove --window " & window.Split(vbLf)(0) & " 20 20 key alt+q")
            Assert.True(process.WaitForExit(20000), "Quit did not end the program")
        End Using
    End Sub

    Private Shared Function Xdotool(arguments As String) As String
        ' Standard output can only be redirected when UseShellExecute is False.
        Dim info As New Diagnostics.ProcessStartInfo("xdotool", arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using process = Diagnostics.Process.Start(info)
            ' Reading to the end before WaitForExit keeps a full output pipe from blocking xdotool
            ' while the test waits on it.
            Dim output = process.StandardOutput.ReadToEnd().Trim()
            process.WaitForExit()
            Return output
        End Using
    End Function

    ' Writes the input file, clicks Run on the shown form and returns the output file and the status.
    Private Shared Function RunOn(form As Form, inputFile As String, records As String(), outputFile As String) As String()
        File.WriteAllLines(Path.Combine(Application.StartupPath, inputFile), records)
        ' PerformClick only fires on a control that can be selected, so the form must be shown
        ' first.
        form.Show()
        CType(form.Controls("cmdRun"), Button).PerformClick()
        Dim output = File.ReadAllText(Path.Combine(Application.StartupPath, outputFile))
        ' Both files are deleted so the next test starts without leftovers in the startup folder.
        File.Delete(Path.Combine(Application.StartupPath, inputFile))
        File.Delete(Path.Combine(Application.StartupPath, outputFile))
        Return {output, form.Controls("lblStatus").Text}
    End Function

    <Fact>
    Public Sub ConverterShowsItsWindowAndQuitEndsIt()
        ShowsWindowAndQuits(GetType(DemoRUGVersionConverter_NET.frmDemoRugVersionConverter), "RUGs Version Converter Test Program")
    End Sub

    <Fact>
    Public Sub RugIVShowsItsWindowAndQuitEndsIt()
        ShowsWindowAndQuits(GetType(DemoRUGIV_NET.Form1), "Rug-IV DLL Test Program")
    End Sub

    <Fact>
    Public Sub ConverterRunWritesEveryRecordAt1812CharactersAndCountsEmptyOnesAsErrors()
        Using form As New DemoRUGVersionConverter_NET.frmDemoRugVersionConverter
            ' The 1900-character record should be cut to 1812 characters, while the empty and
            ' short records should be padded with spaces to 1812.
            Dim result = RunOn(form, "mds3_test_recs_v7.txt", {New String("A"c, 1900), "", "short record"}, "demo_net.txt")
            Assert.Equal(New String("A"c, 1812) & vbCrLf & Space(1812) & vbCrLf & "short record".PadRight(1812) & vbCrLf, result(0))
            ' Of the three records, only the empty one is expected to count as an error.
            Assert.Equal("3 records processed." & vbLf & "1 errors encountered." & vbLf & "DLL version: STUB ", result(1))
        End Using
    End Sub

    <Fact>
    Public Sub RugIVRunCountsRecordsWhoseExpectedCodesDiffer()
        Dim matching = Space(3571)
        ' This record is 3570 characters long, with AB1 and CD2 as its last text.
        Dim differing = Space(3561) & "AB1   CD2"
        Using form As New DemoRUGIV_NET.Form1
            Dim result = RunOn(form, "Gp66_Reh_Other_Test_v3.txt", {matching, differing, ""}, "Gp66_Reh_Other_Test_v3_Out.txt")
            ' Joining with a trailing empty string makes the expected output end with a newline.
            Assert.Equal(String.Join(Environment.NewLine,
                                     "1,""   "",""   "",0,0,0,""      "",""STUB  "",0,""   "",""   """,
                                     "2,""   "",""   "",0,0,0,""      "",""STUB  "",0,""AB1"",""CD2""",
                                     "3,""   "",""   "",0,0,0,""      "",""STUB  "",1,"""",""""",
                                     ""), result(0))
            ' Two errors are expected, from the differing record and the empty record; the third
            ' output row carries a 1 for the empty one.
            Assert.Equal("3 records processed." & vbLf & "2 errors encountered." & vbLf & "DLL version: STUB  ", result(1))
        End Using
    End Sub

End Class
