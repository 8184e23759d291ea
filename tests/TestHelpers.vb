Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.Win32

' Drives the program as its user would: Main made by My.Application, dialogs answered while they
' are shown, and the registry key of the program emptied before each test.
Module TestHelpers
    Private Const Hidden As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance

    Public ReadOnly Work As String = Path.Combine(Path.GetTempPath(), "ap203checkgui tests")

    ' Makes the main form the way My.Application does at start, with the given command line.
    Public Function StartMain(ParamArray args() As String) As Main
        Dim app As ap203checkgui.My.MyApplication = ap203checkgui.My.MyProject.Application
        GetType(ConsoleApplicationBase).GetProperty("InternalCommandLine", Hidden).SetValue(app, New ReadOnlyCollection(Of String)(args), Nothing)
        GetType(ap203checkgui.My.MyApplication).GetMethod("OnCreateMainForm", Hidden).Invoke(app, Nothing)
        Dim frm As Main = CType(GetType(WindowsFormsApplicationBase).GetProperty("MainForm", Hidden).GetValue(app, Nothing), Main)
        frm.Show()
        Pump(200)
        Return frm
    End Function

    Private pending As New List(Of Windows.Forms.Timer)

    ' Each test starts with no settings, and with no window or dialog answer left by another.
    Public Sub ClearSettings()
        pending.ForEach(Sub(t) t.Dispose())
        pending.Clear()
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            f.Close()
        Next f
        Registry.CurrentUser.DeleteSubKeyTree(UserSettings.AppRegPath, False)
        Directory.CreateDirectory(Work)
    End Sub

    Public Function Field(ByVal obj As Object, ByVal name As String) As Object
        Return obj.GetType().GetField(name, Hidden).GetValue(obj)
    End Function

    Public Sub Pump(ByVal ms As Integer)
        Dim till As Date = Date.Now.AddMilliseconds(ms)
        While Date.Now < till
            Application.DoEvents()
            Thread.Sleep(10)
        End While
    End Sub

    Public Function WaitFor(ByVal cond As Func(Of Boolean), Optional ByVal seconds As Integer = 20) As Boolean
        Dim till As Date = Date.Now.AddSeconds(seconds)
        While Not cond()
            If Date.Now > till Then Return False
            Application.DoEvents()
            Thread.Sleep(10)
        End While
        Return True
    End Function

    ' Runs act on the next modal dialog from inside its ShowDialog.
    Public Sub OnDialog(ByVal act As Action(Of Form))
        Dim t As New Windows.Forms.Timer With {.Interval = 100}
        pending.Add(t)
        AddHandler t.Tick, Sub()
                               Dim dlg As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Modal AndAlso f.Visible)
                               If dlg Is Nothing Then Return
                               t.Stop()
                               t.Dispose()
                               act(dlg)
                           End Sub
        t.Start()
    End Sub

    ' Answers a file dialog of Main (its field name) with a file name.
    Public Sub AnswerFileDialog(ByVal frm As Main, ByVal dialog As String, ByVal fn As String, Optional ByVal seen As Action(Of Form) = Nothing)
        Dim fd As FileDialog = CType(Field(frm, dialog), FileDialog)
        OnDialog(Sub(dlg)
                     If seen IsNot Nothing Then seen(dlg)
                     CType(GetType(FileDialog).GetField("fileNameComboBox", Hidden).GetValue(fd), ComboBox).Text = fn
                     CType(GetType(FileDialog).GetField("openSaveButton", Hidden).GetValue(fd), Button).PerformClick()
                 End Sub)
    End Sub

    Public Function WriteStep(ByVal name As String, Optional ByVal extra As String = "") As String
        Dim fn As String = Path.Combine(Work, name)
        File.WriteAllText(fn, "ISO-10303-21;" & vbLf & "HEADER;" & vbLf &
            "FILE_SCHEMA(('CONFIG_CONTROL_DESIGN'));" & vbLf & "ENDSEC;" & vbLf & "DATA;" & vbLf &
            "#1=PRODUCT_CONTEXT('',#2,'mechanical');" & vbLf &
            "#2=APPLICATION_CONTEXT('configuration controlled 3D designs');" & vbLf & extra &
            "ENDSEC;" & vbLf & "END-ISO-10303-21;" & vbLf)
        Return fn
    End Function

    ' Starts a check through the Start button and waits until the form is back to Idle.
    Public Sub RunCheck(ByVal frm As Main)
        frm.btnStart.PerformClick()
        WaitFor(Function() frm.RunState = Main.RunStateEnum.Idle AndAlso frm.procwin.Text.Contains("DONE - "))
    End Sub
End Module
