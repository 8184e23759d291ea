Imports System.Drawing.Printing
Imports System.IO
Imports Xunit

' What is done with the results: save, print, preview; and the About box.
Public Class ResultsTests
    Public Sub New()
        ClearSettings()
    End Sub

    ''' <summary>
    ''' Returns a form whose output window already holds a finished check.
    ''' </summary>
    Private Function Checked() As Main
        Dim frm As Main = StartMain(WriteStep("results.stp"))
        RunCheck(frm)
        Return frm
    End Function

    <Fact>
    Public Sub SaveWritesOutputAsText()
        Dim frm As Main = Checked()
        Try
            ' The name is given without an extension. The test expects the dialog to add .txt from
            ' its filter, and it deletes any old file so that reading it proves a new write.
            Dim fn As String = Path.Combine(Work, "saved results")
            File.Delete(fn & ".txt")
            Dim title As String = Nothing
            AnswerFileDialog(frm, "dlgSave", fn, Sub(dlg) title = dlg.Text)
            frm.mnu_save.PerformClick()
            Assert.Equal("Save Results", title)
            Assert.Equal("Text Files (*.txt)|*.txt|All Files (*.*)|*.*", CType(Field(frm, "dlgSave"), SaveFileDialog).Filter)
            ' Trailing line breaks may differ, so both ends are trimmed.
            Assert.Equal(frm.procwin.Text.TrimEnd(), File.ReadAllText(fn & ".txt").TrimEnd())
        Finally
            frm.Close()
        End Try
    End Sub

    ' Counts the pages of each job; a job that would not end is cut at 20 pages.
    Private Function CountPages(ByVal frm As Main) As List(Of Integer)
        ' BeginPrint opens a new counter for each job, and PrintPage adds to the latest one. The
        ' cap of 20 pages ends a job that would otherwise never stop.
        Dim doc As PrintDocument = CType(Field(frm, "_PrintDoc"), PrintDocument)
        Dim pages As New List(Of Integer)
        AddHandler doc.BeginPrint, Sub() pages.Add(0)
        AddHandler doc.PrintPage, Sub(s, e)
                                      pages(pages.Count - 1) += 1
                                      If pages.Last() >= 20 Then e.HasMorePages = False
                                  End Sub
        Return pages
    End Function

    ' The jobs that CUPS holds.
    Private Function PrinterJobs() As Integer
        ' lpstat -W all -o lists one line per job, finished jobs included. The count therefore
        ' only grows as jobs are sent.
        Dim lpstat As Process = Process.Start(New ProcessStartInfo("lpstat", "-W all -o") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim jobs As String = lpstat.StandardOutput.ReadToEnd()
        lpstat.WaitForExit()
        Return jobs.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Length
    End Function

    <Fact>
    Public Sub PrintSendsPagedResultsToPrinterAfterPreview()
        Dim frm As Main = Checked()
        Try
            Dim pages As List(Of Integer) = CountPages(frm)
            ' The preview, closed at once, is the first job counted.
            OnDialog(Sub(dlg) dlg.Close())
            frm.mnu_preview.PerformClick()
            Dim jobs As Integer = PrinterJobs()
            ' Each Print click is answered with the print dialog's accept button, so each click
            ' sends one job. That makes three one-page jobs in all, counting the preview.
            For n As Integer = 1 To 2
                OnDialog(Sub(dlg) dlg.AcceptButton.PerformClick())
                frm.mnu_print.PerformClick()
            Next n
            Assert.Equal({1, 1, 1}, pages)
            Assert.Equal(jobs + 2, PrinterJobs())
            Assert.Equal("Checking Results", CType(Field(frm, "_PrintDoc"), PrintDocument).DocumentName)
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub PreviewShowsPagesAndCloses()
        Dim frm As Main = Checked()
        Try
            Dim pages As List(Of Integer) = CountPages(frm)
            Dim shown As Form = Nothing
            OnDialog(Sub(dlg)
                         shown = dlg
                         ' The callback waits up to 10 seconds for the preview to start rendering
                         ' before it closes the dialog, so that the page count is known.
                         WaitFor(Function() pages.Count > 0, 10)
                         dlg.Close()
                     End Sub)
            frm.mnu_preview.PerformClick()
            Assert.IsType(Of PrintPreviewDialog)(shown)
            Assert.Equal(1, pages.Single())
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AboutShowsTitleAndVersionAndCloses()
        Dim frm As Main = StartMain()
        Try
            ' The box is shown twice, which proves it can be opened again after it has been
            ' closed.
            For n As Integer = 1 To 2
                Dim about As DlgAbout = Nothing
                Dim shown As String = Nothing
                OnDialog(Sub(dlg)
                             about = CType(dlg, DlgAbout)
                             shown = about.lblTitle.Text & " " & about.lblVersion.Text
                             about.btnOK.PerformClick()
                         End Sub)
                frm.mnu_about.PerformClick()
                Dim info As ApplicationServices.AssemblyInfo = ap203checkgui.My.MyProject.Application.Info
                Assert.Equal(info.Title & " Version " & info.Version.ToString(), shown)
                ' OK closes the box and disposes it, so each showing uses a new instance.
                Assert.True(about.IsDisposed)
            Next n
        Finally
            frm.Close()
        End Try
    End Sub
End Class
