Imports Xunit

Public Class StartTests
    Public Sub New()
        ClearSettings()
    End Sub

    <Fact>
    Public Sub StartShowsMainWindowAndRestoresLayout()
        UserSettings.SaveDword("Forms\Main", "X", 120)
        UserSettings.SaveDword("Forms\Main", "Y", 90)
        UserSettings.SaveDword("Forms\Main", "Width", 700)
        UserSettings.SaveDword("Forms\Main", "Height", 500)
        Dim frm As Main = StartMain()
        Try
            ' The title is the entry assembly's: the test runner's here, the program's when it runs.
            Assert.Equal(ap203checkgui.My.MyProject.Application.Info.Title, frm.Text)
            Assert.Equal("AP203 Conformance Checker", GetType(Main).Assembly.GetCustomAttributes(GetType(Reflection.AssemblyTitleAttribute), False).Cast(Of Reflection.AssemblyTitleAttribute)().Single().Title)
            Assert.NotNull(frm.Icon)
            Assert.NotNull(frm.appicon.Image)
            Assert.Equal(ap203checkgui.My.Resources.FilePrompt, frm.txtFile.Text)
            Assert.Equal("Start", frm.btnStart.Text)
            Assert.True(frm.btnClear.Visible)
            Assert.Equal(New Rectangle(120, 90, 700, 500), frm.DesktopBounds)
        Finally
            frm.Close()
        End Try
    End Sub
End Class
