Imports Xunit

' File > Recent Files: the entries that stand between the File menu's separators.
Public Class MruTests
    Public Sub New()
        ClearSettings()
    End Sub

    ''' <summary>
    ''' Returns the items between the separators sep2 and sep3 without the placeholder item. For
    ''' example, with sep2 at 3 and sep3 at 7, GetRange(4, 3) takes items 4 to 6.
    ''' </summary>
    Private Function Entries(ByVal frm As Main) As List(Of ToolStripItem)
        Dim items As List(Of ToolStripItem) = frm.mnu_file.DropDownItems.Cast(Of ToolStripItem)().ToList()
        Dim first As Integer = items.IndexOf(frm.sep2) + 1
        Return items.GetRange(first, items.IndexOf(frm.sep3) - first).Where(Function(i) i IsNot frm.mnu_mru_files).ToList()
    End Function

    ''' <summary>
    ''' Opening the file and running the check adds the file to the front of the recent list.
    ''' </summary>
    Private Sub Check(ByVal frm As Main, ByVal fn As String)
        AnswerFileDialog(frm, "dlgOpen", fn)
        frm.mnu_open.PerformClick()
        RunCheck(frm)
    End Sub

    <Fact>
    Public Sub StartedFilesGoFirstAndLastAcrossRestarts()
        Dim a As String = WriteStep("a.stp")
        Dim b As String = WriteStep("b.stp")
        Dim frm As Main = StartMain()
        ' The placeholder is available only while the list is empty.
        Assert.True(frm.mnu_mru_files.Available)
        Check(frm, a)
        Check(frm, b)
        Assert.Equal({b, a}, Entries(frm).Select(Function(i) i.Text))
        Assert.False(frm.mnu_mru_files.Available)
        ' Exit saves the list in the registry, and the next start reads it back in the same order.
        frm.mnu_exit.PerformClick()

        frm = StartMain()
        Try
            Assert.Equal({b, a}, Entries(frm).Select(Function(i) i.Text))
            ' Clicking the older entry loads its file and moves that entry to the front.
            Entries(frm)(1).PerformClick()
            Assert.Equal(a, frm.txtFile.Text)
            Assert.Equal({a, b}, Entries(frm).Select(Function(i) i.Text))
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub KeepsFiveAndShortensLongPaths()
        Dim deep As String = IO.Path.Combine(Work, "a folder with a rather long name", "and another one below it")
        IO.Directory.CreateDirectory(deep)
        Dim frm As Main = StartMain()
        Try
            Dim files As New List(Of String)
            ' The list keeps five entries. Six checks push part1 off the end, so part2 is last.
            For n As Integer = 1 To 6
                files.Add(WriteStep(IO.Path.Combine(deep, "part" & n & ".stp")))
                Check(frm, files.Last())
            Next n
            Dim shown As List(Of ToolStripItem) = Entries(frm)
            Assert.Equal(5, shown.Count)
            ' The long path keeps its root "/", then "...", then its last 44 characters: 1 + 3 +
            ' 44 = 48 characters in all.
            Assert.Equal("/..." & files(5).Substring(files(5).Length - 44), shown(0).Text)
            Assert.EndsWith("part2.stp", shown(4).Text)
            shown(4).PerformClick()
            Assert.Equal(files(1), frm.txtFile.Text)
        Finally
            frm.Close()
        End Try
    End Sub
End Class
