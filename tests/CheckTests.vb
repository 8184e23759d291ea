Imports System.IO
Imports Xunit

' Starting and stopping a check of ap203check, and how its output shows.
Public Class CheckTests
    ''' <summary>
    ''' xUnit makes a new instance for each test, so every test starts without the program's
    ''' registry key, without open forms and without pending dialog answers.
    ''' </summary>
    Public Sub New()
        ClearSettings()
    End Sub

    <Fact>
    Public Sub StartRunsCheckerAndStreamsOutput()
        ' The file's two instances, #1 and #2, refer only to each other, so the checker finds no
        ' undefined reference. The space in the name tests the quoting of the path.
        Dim fn As String = WriteStep("good part.stp")
        Dim frm As Main = StartMain(fn)
        Try
            ' While the check runs, the Start button becomes Stop and the controls that change the
            ' file are disabled.
            frm.btnStart.PerformClick()
            Assert.Equal("Stop", frm.btnStart.Text)
            Assert.False(frm.txtFile.Enabled)
            Assert.False(frm.btnFile.Enabled)
            Assert.False(frm.btnClear.Enabled)
            ' WaitFor pumps messages for up to 20 seconds and returns False when time runs out, so
            ' a stuck check fails the test instead of hanging it.
            Assert.True(WaitFor(Function() frm.RunState = Main.RunStateEnum.Idle))
            ' The path has a space, so it reaches the checker whole only when quoted.
            Assert.StartsWith("Checking " & fn & vbLf & "Schema: CONFIG_CONTROL_DESIGN" & vbLf & "2 entity instances" & vbLf & "DONE - ", frm.procwin.Text)
            ' Once the form is back to Idle, the controls are as they were before the start.
            Assert.Equal("Start", frm.btnStart.Text)
            Assert.True(frm.txtFile.Enabled)
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ErrorOutputFollowsInRed()
        ' The extra instance refers to #1, which exists, and to #99, which does not. The checker
        ' therefore counts 3 instances and reports one undefined reference on its error output.
        Dim frm As Main = StartMain(WriteStep("dangling.stp", extra:="#3=PRODUCT('p','p','',(#1,#99));" & vbLf))
        Try
            RunCheck(frm)
            Dim text As String = frm.procwin.Text
            ' The error line must sit after the count line and before DONE. Output from both
            ' streams has to appear in the order the checker wrote it.
            Dim at As Integer = text.IndexOf("#3 refers to #99, which is not defined")
            Assert.True(at > text.IndexOf("3 entity instances"))
            Assert.True(at < text.IndexOf("DONE - "))
            ' SelectionColor of a selection shows the color of the text there. The error line must
            ' be red, and the start of the Checking line must not be.
            frm.procwin.Select(at, 10)
            Assert.Equal(Color.Red.ToArgb(), frm.procwin.SelectionColor.ToArgb())
            frm.procwin.Select(0, 5)
            Assert.NotEqual(Color.Red.ToArgb(), frm.procwin.SelectionColor.ToArgb())
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub StartWithNoFileAsksForOne()
        Dim frm As Main = StartMain()
        Try
            ' The dialog that Start shows is closed without an answer. No check may start, and the
            ' output window stays empty.
            OnDialog(Sub(dlg) dlg.Close())
            frm.btnStart.PerformClick()
            Assert.Equal(Main.RunStateEnum.Idle, frm.RunState)
            Assert.Equal("", frm.procwin.Text)

            Dim fn As String = WriteStep("asked.stp")
            ' This time the Open dialog that Start raises is answered with a file, so the same
            ' click goes on to run the check.
            AnswerFileDialog(frm, "dlgOpen", fn)
            RunCheck(frm)
            Assert.Contains("Checking " & fn, frm.procwin.Text)
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub MissingCheckerSaysProgramNotFound()
        Dim frm As Main = StartMain(WriteStep("lost.stp"))
        ' PATH is changed for the whole test process, so it is put back in Finally. Otherwise
        ' later tests could not find the checker either.
        Dim path As String = Environment.GetEnvironmentVariable("PATH")
        Try
            ' With PATH naming only a folder that does not exist, the checker cannot be found. The
            ' callback records the title of the message box that follows.
            Environment.SetEnvironmentVariable("PATH", "/nowhere")
            Dim title As String = Nothing
            OnDialog(Sub(dlg)
                         title = dlg.Text
                         dlg.Close()
                     End Sub)
            frm.btnStart.PerformClick()
            Assert.Equal("Program Not Found", title)
            Assert.Equal(Main.RunStateEnum.Idle, frm.RunState)
            Assert.Equal("Start", frm.btnStart.Text)
            Assert.True(frm.btnFile.Enabled)
            ' A check that never started must not add its file to Recent Files.
            Assert.Equal(0, frm.mnu_file.DropDownItems.Cast(Of ToolStripItem)().Count(Function(i) i.Text.EndsWith("lost.stp")))
        Finally
            Environment.SetEnvironmentVariable("PATH", path)
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub StopKillsCheckThatDoesNotEnd()
        Dim fifo As String = Path.Combine(Work, "never.stp")
        ' mkfifo fails when the path already exists, so a pipe left by an earlier run is removed
        ' first.
        File.Delete(fifo)
        ' Opening a named pipe for reading blocks until a writer opens it. The checker therefore
        ' prints its Checking line and then never ends.
        Process.Start("mkfifo", """" & fifo & """").WaitForExit()
        Dim frm As Main = StartMain(fifo)
        Try
            frm.btnStart.PerformClick()
            Pump(1500)
            Assert.Equal(Main.RunStateEnum.Running, frm.RunState)
            Assert.Contains("Checking " & fifo, frm.procwin.Text)
            ' A second click asks the check to stop. Start stays disabled in Stopping until the
            ' process has ended.
            frm.btnStart.PerformClick()
            Assert.Equal(Main.RunStateEnum.Stopping, frm.RunState)
            Assert.False(frm.btnStart.Enabled)
            Assert.True(WaitFor(Function() frm.RunState = Main.RunStateEnum.Idle))
            Assert.Equal("Start", frm.btnStart.Text)
            Assert.True(frm.btnStart.Enabled)
            Assert.Contains("DONE - ", frm.procwin.Text)
        Finally
            frm.Close()
        End Try
    End Sub
End Class
