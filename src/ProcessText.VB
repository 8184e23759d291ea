Imports System.Diagnostics
Imports System.Runtime.InteropServices
Imports System.Text

Public Class ProcessText
    Inherits RichTextBox

    Protected cmdproc As Process
    Protected done_stderr As Boolean
    Protected done_stdout As Boolean

    Protected WithEvents batch_timer As New System.Timers.Timer(250)
    Protected batch_stdout_sb As New StringBuilder
    Protected batch_stderr_sb As New StringBuilder
    Public ShowCommandLine As Boolean = False

    Public Sub New()
        MyBase.New()
        batch_timer.Enabled = False
        batch_timer.SynchronizingObject = Me
        AddHandler batch_timer.Elapsed, AddressOf BatchUpdate
    End Sub

    ReadOnly Property Running() As Boolean
        Get
            If cmdproc Is Nothing OrElse cmdproc.HasExited Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    Public Sub RunCommand(ByVal cmdline As String, ByVal args As String,
            Optional ByVal working_dir As String = Nothing)
        cmdproc = New Process()
        cmdproc.StartInfo.FileName = cmdline
        cmdproc.StartInfo.Arguments = args
        cmdproc.StartInfo.UseShellExecute = False
        cmdproc.StartInfo.CreateNoWindow = True
        cmdproc.StartInfo.RedirectStandardOutput = True
        cmdproc.StartInfo.RedirectStandardError = True
        cmdproc.EnableRaisingEvents = True

        If Not String.IsNullOrEmpty(working_dir) Then
            cmdproc.StartInfo.WorkingDirectory = working_dir
        End If

        AddHandler cmdproc.Exited, AddressOf Process_Exited
        AddHandler cmdproc.OutputDataReceived, AddressOf StdOutReceived
        AddHandler cmdproc.ErrorDataReceived, AddressOf StdErrReceived

        done_stderr = False
        done_stdout = False
        batch_stdout_sb.Length = 0
        batch_stderr_sb.Length = 0

        Clear()

        If cmdproc.Start Then
            If ShowCommandLine Then
                If Not String.IsNullOrEmpty(working_dir) Then
                    AppendText(String.Format("In directory {0}" & Environment.NewLine,
                        working_dir))
                End If
                AppendText(String.Format("{0} {1}" & Environment.NewLine,
                    cmdline, args))
                AppendText(Environment.NewLine)
            End If

            cmdproc.BeginOutputReadLine()
            cmdproc.BeginErrorReadLine()
            RaiseEvent ProcessRunChange(Me, True)
        End If
    End Sub

    Private Sub Process_Exited(ByVal sender As Object, ByVal e As EventArgs)
        If Me.InvokeRequired Then
            Dim d As New RunningCallback(AddressOf DoRunChanged)
            Me.Invoke(d, New Object() {False})
        Else
            DoRunChanged(False)
        End If
    End Sub

    Public Overridable Sub DoRunChanged(ByVal active As Boolean)
        RaiseEvent ProcessRunChange(Me, False)
    End Sub

    Private Sub StdOutReceived(ByVal sender As Object,
        ByVal e As DataReceivedEventArgs)
        AddText(e.Data)
    End Sub

    Private Sub StdErrReceived(ByVal sender As Object,
        ByVal e As DataReceivedEventArgs)
        AddErrorText(e.Data)
    End Sub

    Public Delegate Sub AddTextCallback(ByVal [text] As String)

    Public Overridable Sub AddText(ByVal [txt] As String)
        If Me.InvokeRequired Then
            Dim d As New AddTextCallback(AddressOf AddText)
            Me.Invoke(d, New Object() {[txt]})
        Else
            If txt Is Nothing Then
                done_stdout = True
            Else
                batch_stdout_sb.Append([txt])
                batch_stdout_sb.AppendLine()
            End If

            If Not batch_timer.Enabled Then batch_timer.Enabled = True
        End If
    End Sub

    Public Overridable Sub AddErrorText(ByVal [txt] As String)
        If Me.InvokeRequired Then
            Dim d As New AddTextCallback(AddressOf AddErrorText)
            Me.Invoke(d, New Object() {[txt]})
        Else
            If txt Is Nothing Then
                done_stderr = True
            Else
                batch_stderr_sb.Append([txt])
                batch_stderr_sb.AppendLine()
            End If
            If Not batch_timer.Enabled Then batch_timer.Enabled = True
        End If
    End Sub

    Private Sub BatchUpdate(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        AppendText(batch_stdout_sb.ToString())
        ScrollToCaret()
        batch_stdout_sb.Length = 0
        batch_timer.Enabled = False

        If done_stderr And done_stdout Then
            FinishOutput()
        End If
    End Sub

    Public Overridable Sub FinishOutput()
        If batch_stderr_sb.Length > 0 Then
            SelectionStart = Text.Length
            SelectionColor = Color.Red
            AppendText(batch_stderr_sb.ToString())
            SelectionColor = ForeColor
        End If
        AppendText("DONE - " & cmdproc.ExitTime.ToString())
        AppendText(Environment.NewLine)
        ScrollToCaret()
        RaiseEvent ProcessOutputFinished(Me)
    End Sub

    Public Event ProcessRunChange(ByVal sender As Object, ByVal running As Boolean)
    Public Event ProcessOutputFinished(ByVal sender As Object)

    Public Delegate Sub RunningCallback(ByVal active As Boolean)

    Public Sub KillCommand()
        Try
            If cmdproc IsNot Nothing Then
                cmdproc.Kill()
            End If
        Catch ex As Exception
        End Try
    End Sub

#Region "Printing"

    <StructLayout(LayoutKind.Sequential)> _
    Private Structure CHARRANGE
        Public cpMin As Integer
        Public cpMax As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential)> _
    Private Structure FORMATRANGE
        Public hdc As IntPtr
        Public hdcTarget As IntPtr
        Public rc As RECT
        Public rcPage As RECT
        Public chrg As CHARRANGE
    End Structure

    <StructLayout(LayoutKind.Sequential)> _
    Private Structure RECT
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure

    Private Const AnInch As Double = 14.4
    ' Convert from 1440 twips = 1 inch to 100ths of an inch
    '            1 inch (100ths of an in) x 1440 twips/inch x (1 in/100 100ths of an in) = 14.4 twips/hundreths
    Private Const WM_USER As Integer = &H400
    Private Const EM_FORMATRANGE As Integer = WM_USER + 57

    Private Declare Ansi Function SendMessage Lib "USER32" Alias "SendMessageA" (ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wp As IntPtr, ByVal lp As IntPtr) As IntPtr

    Public Function Print(ByVal charFrom As Integer, ByVal charTo As Integer, ByVal e As System.Drawing.Printing.PrintPageEventArgs) As Integer

        ' Specify which characters to print

        Dim cr As CHARRANGE
        cr.cpMin = charFrom
        cr.cpMax = charTo

        ' Specify the area inside page margins

        Dim rc As RECT
        rc.Top = CInt(e.MarginBounds.Top * AnInch)
        rc.Bottom = CInt(e.MarginBounds.Bottom * AnInch)
        rc.Left = CInt(e.MarginBounds.Left * AnInch)
        rc.Right = CInt(e.MarginBounds.Right * AnInch)

        ' Specify the page area

        Dim rcPage As RECT
        rcPage.Top = CInt(e.PageBounds.Top * AnInch)
        rcPage.Bottom = CInt(e.PageBounds.Bottom * AnInch)
        rcPage.Left = CInt(e.PageBounds.Left * AnInch)
        rcPage.Right = CInt(e.PageBounds.Right * AnInch)

        ' Get device context of output device

        Dim hdc As IntPtr
        hdc = e.Graphics.GetHdc()

        ' Fill in the FORMATRANGE structure

        Dim fr As FORMATRANGE
        fr.chrg = cr
        fr.hdc = hdc
        fr.hdcTarget = hdc
        fr.rc = rc
        fr.rcPage = rcPage

        ' Non-Zero wp forces rendering

        Dim wpar As New IntPtr(1)

        ' Allocate memory for the FORMATRANGE structure and
        ' copy the contents of the FORMATRANGE structure to
        ' the memory just allocated.
        ' Must be done because lParam must point
        ' to a FORMATRANGE structure

        Dim lpar As IntPtr = Marshal.AllocCoTaskMem(Marshal.SizeOf(fr))
        Marshal.StructureToPtr(fr, lpar, False)

        ' Send the actual Win32 message

        Dim res As IntPtr = SendMessage(Handle, EM_FORMATRANGE, wpar, lpar)

        ' Free allocated memory

        Marshal.FreeCoTaskMem(lpar)

        ' release device context of output device

        e.Graphics.ReleaseHdc(hdc)
        Return res.ToInt32

    End Function
#End Region

End Class
