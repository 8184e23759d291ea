Imports Xunit

' Giving the file to check: the Open dialog, typing, dropping, the command line, and Clear.
Public Class FileTests
    ''' <summary>
    ''' Every test starts with no saved settings and no leftover forms or dialog answers.
    ''' </summary>
    Public Sub New()
        ClearSettings()
    End Sub

    <Fact>
    Public Sub OpenDialogShowsStepFilterAndChosenFile()
        Dim fn As String = WriteStep("open me.stp")
        Dim frm As Main = StartMain()
        Try
            Dim title As String = Nothing
            ' From inside ShowDialog, AnswerFileDialog types the name into the dialog's own name
            ' box and clicks its Open button. The seen callback first records the dialog's title.
            AnswerFileDialog(frm, "dlgOpen", fn, Sub(dlg) title = dlg.Text)
            frm.btnFile.PerformClick()
            Assert.Equal("Open STEP File", title)
            ' The dialog is a private field of Main and is read by reflection.
            Assert.Equal("STEP Files (*.stp;*.step;*.p21)|*.stp;*.step;*.p21|All Files (*.*)|*.*", CType(Field(frm, "dlgOpen"), OpenFileDialog).Filter)
            Assert.Equal(fn, frm.txtFile.Text)

            ' File > Open asks the same way.
            Dim other As String = WriteStep("other.stp")
            AnswerFileDialog(frm, "dlgOpen", other)
            frm.mnu_open.PerformClick()
            Assert.Equal(other, frm.txtFile.Text)
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub TypedFileIsCheckedAndEntrySelectsAll()
        Dim fn As String = WriteStep("typed.stp")
        Dim frm As Main = StartMain()
        Try
            ' When the file box gets focus, all of its text is selected. The pumping lets the
            ' focus events run before the check.
            frm.Activate()
            frm.txtFile.Focus()
            Pump(100)
            Assert.Equal(frm.txtFile.Text.Length, frm.txtFile.SelectionLength)
            ' A typed path is taken when focus leaves the box, and Start then checks that path.
            frm.txtFile.Text = fn
            frm.btnStart.Focus()
            Pump(100)
            RunCheck(frm)
            Assert.Contains("Checking " & fn, frm.procwin.Text)
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub DroppedFileShowsFirstOfSeveral()
        Dim frm As Main = StartMain()
        Try
            Dim text As New DataObject(DataFormats.Text, "not a file")
            ' The drag holds plain text, not files, so entering with it must be refused with the
            ' effect None.
            Dim refused As New DragEventArgs(text, 0, 0, 0, DragDropEffects.All, DragDropEffects.None)
            Drag(frm, "OnDragEnter", refused)
            Assert.Equal(DragDropEffects.None, refused.Effect)

            ' Two files are dropped on the output window. Only the first one goes into the file
            ' box.
            Dim files As New DataObject(DataFormats.FileDrop, New String() {"/data/first.stp", "/data/second.stp"})
            Dim drop As New DragEventArgs(files, 0, 0, 0, DragDropEffects.All, DragDropEffects.None)
            Drag(frm.procwin, "OnDragEnter", drop)
            Assert.Equal(DragDropEffects.All, drop.Effect)
            Drag(frm.procwin, "OnDragDrop", drop)
            Assert.Equal("/data/first.stp", frm.txtFile.Text)

            ' A drop on the window itself is taken too.
            Drag(frm, "OnDragDrop", New DragEventArgs(New DataObject(DataFormats.FileDrop, New String() {"/data/on window.stp"}), 0, 0, 0, DragDropEffects.All, DragDropEffects.All))
            Assert.Equal("/data/on window.stp", frm.txtFile.Text)
        Finally
            frm.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Calls a control's protected OnDragEnter or OnDragDrop by reflection. This raises the event
    ''' with the given arguments as a real drag would.
    ''' </summary>
    Private Sub Drag(ByVal target As Control, ByVal handler As String, ByVal e As DragEventArgs)
        GetType(Control).GetMethod(handler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(target, New Object() {e})
    End Sub

    <Fact>
    Public Sub CommandLineFileShowsAndClearBringsPromptBack()
        ' Only the first argument on the command line is used.
        Dim frm As Main = StartMain("/data/given.stp", "/data/ignored.stp")
        Try
            Assert.Equal("/data/given.stp", frm.txtFile.Text)
            frm.btnClear.PerformClick()
            ' Clear puts back the prompt text from the resources.
            Assert.Equal(ap203checkgui.My.Resources.FilePrompt, frm.txtFile.Text)
        Finally
            frm.Close()
        End Try
    End Sub
End Class
