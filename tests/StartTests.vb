Imports Xunit

' Starting the program and leaving it: the window, its saved layout.
Public Class StartTests
    ''' <summary>
    ''' Every test starts with no saved layout and no other windows open.
    ''' </summary>
    Public Sub New()
        ClearSettings()
    End Sub

    <Fact>
    Public Sub StartShowsMainWindow()
        Dim frm As Main = StartMain()
        Try
            ' The title is the entry assembly's: the test runner's here, the program's when it runs.
            Assert.Equal(ap203checkgui.My.MyProject.Application.Info.Title, frm.Text)
            ' The program's own title comes from the assembly attribute of the assembly that holds
            ' Main.
            Assert.Equal("AP203 Conformance Checker", GetType(Main).Assembly.GetCustomAttributes(GetType(Reflection.AssemblyTitleAttribute), False).Cast(Of Reflection.AssemblyTitleAttribute)().Single().Title)
            Assert.NotNull(frm.Icon)
            Assert.NotNull(frm.appicon.Image)
            Assert.Equal(ap203checkgui.My.Resources.FilePrompt, frm.txtFile.Text)
            Assert.Equal("Start", frm.btnStart.Text)
            Assert.True(frm.btnClear.Visible)
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ExitSavesLayoutThatNextStartRestores()
        Dim frm As Main = StartMain()
        ' The pumping lets the move and resize take effect before Exit saves the layout.
        frm.Bounds = New Rectangle(130, 95, 700, 520)
        Pump(100)
        frm.mnu_exit.PerformClick()
        Assert.True(frm.IsDisposed)

        frm = StartMain()
        Try
            Assert.Equal(New Rectangle(130, 95, 700, 520), frm.Bounds)
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub LayoutOffScreenOrTooSmallIsNotUsed()
        ' X and Y alone, both 0, are not used. The form keeps its CenterParent start.
        UserSettings.SaveDword("Forms\Main", "X", 0)
        UserSettings.SaveDword("Forms\Main", "Y", 0)
        Dim frm As Main = StartMain()
        Try
            Assert.Equal(FormStartPosition.CenterParent, frm.StartPosition)
            ' The stored position is applied, but a stored Width of 100 without a usable size is
            ' ignored, so the form keeps its current size.
            UserSettings.SaveDword("Forms\Main", "X", 50)
            UserSettings.SaveDword("Forms\Main", "Y", 60)
            UserSettings.SaveDword("Forms\Main", "Width", 100)
            Dim size As Size = frm.Size
            UserSettings.RestoreFormLayout(frm, "Main")
            Assert.Equal(New Rectangle(50, 60, size.Width, size.Height), frm.Bounds)
        Finally
            frm.Close()
        End Try
    End Sub
End Class
