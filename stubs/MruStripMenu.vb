' Stand-in for the outside MRU menu library (namespace MRU) behind File > Recent Files. It is a
' small working replacement with only the members Main calls: the list of recent files, kept as
' the values File1, File2, ... of a key under HKEY_CURRENT_USER, shown in the menu.
Imports Microsoft.Win32
Imports System.IO

Namespace MRU

    Public MustInherit Class MruStripMenu
        Public Delegate Sub ClickedHandler(ByVal number As Integer, ByVal filename As String)

        Protected recentFileMenuItem As ToolStripMenuItem
        Protected onClick As ClickedHandler
        Protected registryKeyName As String
        Protected maxEntries As Integer
        Protected files As New List(Of String)
        Private maxShortenLength As Integer = 96

        Protected Sub New(ByVal recentFileMenuItem As ToolStripMenuItem, ByVal onClick As ClickedHandler,
                ByVal registryKeyName As String, ByVal maxEntries As Integer)
            Me.recentFileMenuItem = recentFileMenuItem
            Me.onClick = onClick
            Me.registryKeyName = registryKeyName
            Me.maxEntries = maxEntries
            Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey(registryKeyName)
            If key Is Nothing Then Return
            For n As Integer = 1 To maxEntries
                Dim fn As String = CStr(key.GetValue("File" & n, String.Empty))
                If fn <> String.Empty AndAlso Not files.Contains(fn) Then files.Add(fn)
            Next n
            key.Close()
        End Sub

        ' An entry's text is its path shortened to at most this many characters.
        Public Property MaxShortenPathLength() As Integer
            Get
                Return maxShortenLength
            End Get
            Set(ByVal value As Integer)
                maxShortenLength = value
                ShowEntries()
            End Set
        End Property

        Protected MustOverride Sub ShowEntries()

        ' Keeps the root and the end of a long path: /home/.../parts/bracket.stp
        Protected Function ShortenPath(ByVal fn As String) As String
            If fn.Length <= maxShortenLength Then Return fn
            Dim root As String = Path.GetPathRoot(fn)
            Dim tail As Integer = maxShortenLength - root.Length - 3
            If tail < 1 Then Return "..." & fn.Substring(fn.Length - (maxShortenLength - 3))
            Return root & "..." & fn.Substring(fn.Length - tail)
        End Function

        Public Sub AddFile(ByVal filename As String)
            files.Remove(filename)
            files.Insert(0, filename)
            If files.Count > maxEntries Then files.RemoveRange(maxEntries, files.Count - maxEntries)
            ShowEntries()
        End Sub

        Public Sub SetFirstFile(ByVal number As Integer)
            If number <= 0 OrElse number >= files.Count Then Return
            Dim fn As String = files(number)
            files.RemoveAt(number)
            files.Insert(0, fn)
            ShowEntries()
        End Sub

        Public Sub SaveToRegistry()
            Dim key As RegistryKey = Registry.CurrentUser.CreateSubKey(registryKeyName)
            For n As Integer = 1 To maxEntries
                If n <= files.Count Then
                    key.SetValue("File" & n, files(n - 1))
                Else
                    key.DeleteValue("File" & n, False)
                End If
            Next n
            key.Close()
        End Sub
    End Class

    ' The entries stand in the owning menu itself, at the place of the Recent Files item, which
    ' shows only while the list is empty.
    Public Class MruStripMenuInline
        Inherits MruStripMenu

        Protected owningMenu As ToolStripMenuItem
        Protected entries As New List(Of ToolStripMenuItem)

        Public Sub New(ByVal owningMenu As ToolStripMenuItem, ByVal recentFileMenuItem As ToolStripMenuItem,
                ByVal onClick As ClickedHandler, ByVal registryKeyName As String, ByVal maxEntries As Integer)
            MyBase.New(recentFileMenuItem, onClick, registryKeyName, maxEntries)
            Me.owningMenu = owningMenu
            ShowEntries()
        End Sub

        Protected Overrides Sub ShowEntries()
            If owningMenu Is Nothing Then Return
            For Each item As ToolStripMenuItem In entries
                owningMenu.DropDownItems.Remove(item)
            Next item
            entries.Clear()
            Dim at As Integer = owningMenu.DropDownItems.IndexOf(recentFileMenuItem)
            For n As Integer = 0 To files.Count - 1
                Dim number As Integer = n
                Dim fn As String = files(n)
                Dim item As New ToolStripMenuItem(ShortenPath(fn))
                AddHandler item.Click, Sub() onClick(number, fn)
                owningMenu.DropDownItems.Insert(at + 1 + n, item)
                entries.Add(item)
            Next n
            recentFileMenuItem.Enabled = False
            recentFileMenuItem.Visible = (files.Count = 0)
        End Sub
    End Class

End Namespace
