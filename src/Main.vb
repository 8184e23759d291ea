' Main window of a tool that runs an external program on one input file, shows its output in
' procwin, and lets the user save, print or preview that output. The input path lives in
' opts.input_file and is bound to txtFile. It can be set from the open dialog, the recent-files
' menu, drag and drop, the command line or by typing. RunState moves between Idle, Running and
' Stopping and enables or disables the controls to match. Start_Click begins and kills runs, and
' procwin_ProcessOutputFinished brings the state back to Idle.
Imports ap203checkgui.UserSettings
Imports System.ComponentModel

Public Class Main

    ''' <summary>
    ''' Recent-files list placed in the File menu at mnu_mru_files; choosing an entry calls
    ''' OnOpenMru, and the list is written to the registry when the form closes.
    ''' </summary>
    Private MruMenu As MRU.MruStripMenu
    Private WithEvents PrintDoc As System.Drawing.Printing.PrintDocument
    Private dlgPrintPreview As PrintPreviewDialog
    Private dlgPrintSetup As PageSetupDialog
    Private dlgPrint As PrintDialog

    ''' <summary>
    ''' Character offset into procwin's text where the next printed page begins; BeginPrint resets
    ''' it and each PrintPage advances it.
    ''' </summary>
    Private checkPrint As Integer

    Private dlgOpen As OpenFileDialog
    Private dlgSave As SaveFileDialog

    ''' <summary>
    ''' Backing field for RunState; only the property setter assigns it, after its transition checks
    ''' pass.
    ''' </summary>
    Private proc_rs As RunStateEnum

    Private opts As ProcessOptions
    
    ''' <summary>
    ''' True once the whole path has been selected on entering txtFile; Leave clears it, so a mouse
    ''' entry selects all on the first MouseUp only.
    ''' </summary>
    Private txtFileFocused As Boolean

    Public Sub New()
        InitializeComponent()
        If DesignMode Then Return

        Me.Text = My.Application.Info.Title

        ' One PrintDocument is shared by the preview, page setup and print dialogs, so settings
        ' chosen in one carry over to the others.
        PrintDoc = New System.Drawing.Printing.PrintDocument
        dlgPrintPreview = New PrintPreviewDialog
        dlgPrintPreview.Document = PrintDoc
        dlgPrintSetup = New PageSetupDialog
        dlgPrintSetup.Document = PrintDoc
        dlgPrint = New PrintDialog
        dlgPrint.Document = PrintDoc
        dlgPrint.UseEXDialog = True

        dlgOpen = New OpenFileDialog
        dlgSave = New SaveFileDialog

        MruMenu = New MRU.MruStripMenuInline(mnu_file, mnu_mru_files, AddressOf OnOpenMru, KeyName("Recent"), 5)
        MruMenu.MaxShortenPathLength = 48

        RestoreFormLayout(Me, "Main")

        ' Setting Idle only touches controls, so it can run before opts exists.
        RunState = RunStateEnum.Idle

        ' Settings are loaded before the binding is added, so txtFile starts with the saved path;
        ' other methods change the path only through opts.input_file.
        opts = New ProcessOptions
        opts.LoadUserSettings()
        txtFile.DataBindings.Add(New Binding("Text", opts, "input_file"))
    End Sub

    Private Sub Main_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Drops on the form itself and on the output pane both go to File_DragDrop.
        Me.AllowDrop = True
        AddHandler Me.DragDrop, AddressOf File_DragDrop
        AddHandler Me.DragEnter, AddressOf File_DragEnter

        procwin.AllowDrop = True
        AddHandler procwin.DragDrop, AddressOf File_DragDrop
        AddHandler procwin.DragEnter, AddressOf File_DragEnter
    End Sub

    Private Sub Main_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If DesignMode Then Return

        'Get "Open with..."
        If My.Application.CommandLineArgs.Count > 0 Then
            opts.input_file = My.Application.CommandLineArgs.Item(0)
        End If
        btnStart.Select()
    End Sub

    Private Sub Main_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If DesignMode Then Return
        ' Layout and the recent-files list are persisted on every close, including closes through
        ' Exit_Click.
        SaveFormLayout(Me, "Main")
        MruMenu.SaveToRegistry()
    End Sub

    Private Sub About_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_about.Click
        Dim dlg As New DlgAbout
        dlg.ShowDialog(Me.FindForm())
        dlg.Dispose()
    End Sub

    Public Enum RunStateEnum
        Idle
        Stopping
        Running
    End Enum

    ' Run State property.  Use this to safely update
    ' the button and checkboxes to reflect the
    ' program state.
    Public Property RunState() As RunStateEnum
        Get
            Return proc_rs
        End Get
        Set(ByVal rstate As RunStateEnum)
            ' Running is accepted only from Idle and Stopping only from Running; any other request
            ' returns before proc_rs is assigned, so the state is unchanged. Idle is accepted from
            ' every state.
            Select Case rstate
                Case RunStateEnum.Idle
                    btnStart.Text = My.Resources.StartLabel
                    btnStart.Enabled = True
                    EnableOptions(True)

                Case RunStateEnum.Running
                    If proc_rs <> RunStateEnum.Idle Then Return
                    btnStart.Text = My.Resources.StopLabel
                    btnStart.Enabled = True
                    EnableOptions(False)

                Case RunStateEnum.Stopping
                    If proc_rs <> RunStateEnum.Running Then Return
                    btnStart.Text = My.Resources.StopLabel
                    btnStart.Enabled = False
                    EnableOptions(False)
            End Select
            proc_rs = rstate
        End Set
    End Property

    ' Private function (only accessible from this class) to tidy up
    ' enabled states so they are always in sync.  
    Private Sub EnableOptions(ByVal yn As Boolean)
        txtFile.Enabled = yn
        btnFile.Enabled = yn
        btnClear.Enabled = yn

        mnu_open.Enabled = yn

        mnu_options.Enabled = yn
    End Sub

    Private Sub Start_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        Try
            Select Case RunState
                Case RunStateEnum.Stopping
                    Return
                Case RunStateEnum.Running
                    ' The process is killed and the button disabled, but the state reaches Idle
                    ' only when procwin raises ProcessOutputFinished.
                    procwin.KillCommand()
                    RunState = RunStateEnum.Stopping
                Case RunStateEnum.Idle
                    ' With no input file, the user is prompted; cancelling the dialog returns
                    ' without starting anything.
                    If opts.IsEmptyInputFile() Then
                        If dlgOpen.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            Me.Refresh()
                            opts.input_file = dlgOpen.FileName
                        Else
                            Return
                        End If
                    End If
                    procwin.RunCommand(opts.execname, opts.CommandLine(), Nothing)
                    ' The state, the recent-files entry and the saved settings change only if
                    ' RunCommand returned without throwing.
                    RunState = RunStateEnum.Running
                    MruMenu.AddFile(opts.input_file)
                    opts.SaveUserSettings()
            End Select
        Catch ex As ComponentModel.Win32Exception
            ' Both this handler and the next report the program as not found and reset to Idle so
            ' the Start button works again.
            Dim msg As String = "Could not find the " & opts.execname & " program.  "
            msg &= "Check your search path or move " & _
                    "the program to the same directory as this application."
            MsgBox(msg, MsgBoxStyle.Critical, "Program Not Found")
            RunState = RunStateEnum.Idle
        Catch ex As System.IO.FileNotFoundException
            Dim msg As String = "Could not find the " & opts.execname & " program.  "
            msg &= "May be caused by quotes in your search path.  "
            msg &= "Check your path or move the program to the same directory as this application."
            MsgBox(msg, MsgBoxStyle.Critical, "Program Not Found")
            RunState = RunStateEnum.Idle
        Catch ex As Exception
            MsgBox(ex.ToString(), MsgBoxStyle.Critical, "Application Error")
            RunState = RunStateEnum.Idle
        End Try
    End Sub

    Private Sub procwin_ProcessOutputFinished(ByVal sender As Object) Handles procwin.ProcessOutputFinished
        ' Going through Stopping keeps the setter's checks satisfied. After a normal finish the
        ' state goes Running, Stopping, Idle. If the user already pressed Stop, the Stopping
        ' request is ignored and Idle still applies.
        RunState = RunStateEnum.Stopping
        RunState = RunStateEnum.Idle
    End Sub

    Private Sub Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_save.Click
        ConfigDialog(dlgSave, FileType.txt)
        dlgSave.Title = "Save Results"
        If dlgSave.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me.Refresh()
            ' The output is saved as plain text, without rich-text formatting.
            procwin.SaveFile(dlgSave.FileName, RichTextBoxStreamType.PlainText)
        End If
    End Sub

    Private Sub Exit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_exit.Click
        Me.Close()
    End Sub

    Private Sub DocBeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDoc.BeginPrint
        ' Each print job, or preview rendering, starts again from the first character.
        checkPrint = 0
    End Sub

    Private Sub DocPrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDoc.PrintPage
        ' procwin.Print draws text from the current offset and returns the offset after the last
        ' character that fit. For example, with 10000 characters and 3500 fitting per page, the
        ' returned offsets are 3500, 7000 and 10000, and the last one ends the job.
        checkPrint = procwin.Print(checkPrint, procwin.TextLength, e)
        e.HasMorePages = checkPrint < procwin.TextLength
    End Sub

    Private Sub Print_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_print.Click
        If dlgPrint.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' Mono's preview leaves its own controller on the shared PrintDoc, which would keep
            ' the job from the printer.
            PrintDoc.PrintController = New System.Drawing.Printing.StandardPrintController
            PrintDoc.DocumentName = "Checking Results"
            PrintDoc.Print()
        End If
    End Sub

    Private Sub PrintPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_preview.Click
        ' The preview goes through the same BeginPrint and PrintPage handlers as a real print.
        dlgPrintPreview.ShowDialog()
    End Sub

    Private Sub Open_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFile.Click, mnu_open.Click
        ' The Browse button and the File menu both use this handler.
        ConfigDialog(dlgOpen, FileType.stp)
        If dlgOpen.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me.Refresh()
            opts.input_file = dlgOpen.FileName
            btnStart.Select()
        End If
    End Sub

    Private Sub OnOpenMru(ByVal number As Integer, ByVal filename As String)
        Me.Refresh()
        opts.input_file = filename
        btnStart.Select()
        ' number identifies the chosen entry, which is moved to the top of the list.
        MruMenu.SetFirstFile(number)
    End Sub

    Private Sub txtFile_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFile.Leave
        txtFileFocused = False
    End Sub

    Private Sub txtFile_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFile.GotFocus
        ' Focus gained by keyboard selects the whole path at once. Focus gained by a click is left
        ' to MouseUp, since the click would reset the selection.
        If Control.MouseButtons = Windows.Forms.MouseButtons.None Then
            txtFile.SelectAll()
            txtFileFocused = True
        End If
    End Sub

    Private Sub txtFile_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtFile.MouseUp
        ' The whole path is selected only on the first mouse-up after entering, and only if the
        ' user did not drag out a selection of their own.
        If Not txtFileFocused And txtFile.SelectionLength = 0 Then
            txtFile.SelectAll()
            txtFileFocused = True
        End If
    End Sub

    ' Handle drag and drop
    Private Sub File_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' Drags without file data keep the default effect, so the drop is refused.
            e.Effect = DragDropEffects.All
        End If
    End Sub

    Private Sub File_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        If e.Data.GetDataPresent(DataFormats.FileDrop, False) Then
            Dim filenames() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())
            ' When several files are dropped, only the first one is used.
            opts.input_file = filenames(0)
            btnStart.Select()
        End If
    End Sub

    Private Sub Clear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        ' With the path empty, the next Start goes through the IsEmptyInputFile branch before
        ' running.
        opts.input_file = String.Empty
    End Sub

End Class
