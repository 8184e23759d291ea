' Holds the checker's input-file setting and raises change notifications that data binding
' follows. An empty or null input is stored as a prompt resource string, which IsEmptyInputFile
' treats as no file. The working directory and command line are derived from the stored path.
Imports System.ComponentModel
Imports System.Collections.Generic
Public Class ProcessOptions
    Implements INotifyPropertyChanged
    
    Public Event PropertyChanged(ByVal obj As Object, ByVal e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
    ' Mono's simple data binding follows this event rather than PropertyChanged.
    Public Event input_fileChanged As EventHandler
    
    Public execname As String = "ap203check"
    Public execdesc As String = "AP203 Conformance Checker"
    
    Private _changed As Boolean

    Sub Changed()
        _changed = True
    End Sub
    
    Private _infn As String
    Public Property input_file() As String
        Get
            Return _infn
        End Get
        Set(ByVal value As String)
            ' After construction the getter returns either a real path or the prompt text, never
            ' Nothing.
            If String.IsNullOrEmpty(value) Then
                _infn = My.Resources.FilePrompt
            Else
                _infn = value
            End If
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("input_file"))
            RaiseEvent input_fileChanged(Me, EventArgs.Empty)
        End Set
    End Property
    
    Public Function IsEmptyInputFile() As Boolean
        ' Matching the prompt text counts as empty, because the setter stores it in place of blank
        ' input.
        If String.IsNullOrEmpty(_infn) OrElse _infn = My.Resources.FilePrompt Then
            Return True
        End If
        Return False
    End Function
    
    Public Function GetWorkingDirFromInputFile() As String
        If Not IsEmptyInputFile() Then
            ' For example, "C:\data\part.stp" yields "C:\data".
            Return IO.Path.GetDirectoryName(Me.input_file)
        End If
        Return Nothing
    End Function
    
    Sub New()
        LoadDefaults()
    End Sub
    
    
    Sub LoadDefaults()
        Me.input_file = String.Empty
        ' Cleared after the setter runs, so a fresh default state counts as unchanged.
        _changed = False
    End Sub
    
    Sub LoadUserSettings()
        LoadDefaults()
        _changed = False
    End Sub
    
    Sub SaveUserSettings()
        If Not _changed Then Return
        _changed = False
    End Sub
    
    Public Overrides Function ToString() As String
        Dim sb As New List(Of String)
        sb.Add("Check STEP File")
        Return String.Join(", ", sb.ToArray())
    End Function
    
    Public Function CommandLine() As String
        Dim sb As New List(Of String)
        ' The single argument is the path passed through UserSettings.QuotePath, or the prompt
        ' text when no file was chosen.
        sb.Add(UserSettings.QuotePath(input_file))
        Return String.Join(" ", sb.ToArray())
    End Function
End Class
