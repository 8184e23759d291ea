' Keeps per-user settings as values under one key in the current user's registry hive, builds
' file-dialog filter strings, and strips unwanted characters from names. Every save and query
' method finds its key through KeyName and AppRegPath, so all settings share one root and the
' program name is fixed on first use. Booleans are stored as DWORD 0 or 1, and form layouts reuse
' the DWORD helpers under a "Forms\" subsection. GetFilter feeds both ConfigDialog overloads,
' which join one filter per requested type and then add the all-files entry. The regexes are built
' on first call and kept in module fields.
Imports Microsoft.Win32
Imports System.IO
Imports System.Text.RegularExpressions

Module UserSettings
    ''' <summary>
    ''' No Select case in GetFilter matches any, so it falls to Case Else and yields the all-files
    ''' filter.
    ''' </summary>
    Public Enum FileType
        any
        ap203
        ap224
        avi
        dxf
        exp
        expg
        expws
        html
        ifc
        iges
        rose
        stp
        stpnc
        txt
        xml
    End Enum

    Public CompanyName As String = "DrabeTro, Inc."
    Public ProgramName As String

    ''' <summary>
    ''' Cached patterns, Nothing until the matching Clean or Quote function first runs and builds
    ''' them.
    ''' </summary>
    Private sanitize_file As Regex
    Private sanitize_path As Regex
    Private sanitize_entity As Regex

    Private has_whitespace As Regex

    ''' <summary>
    ''' Reading this has a side effect: an empty ProgramName is set once from the trimmed assembly
    ''' title, or "Application" if that is empty, and then kept. A title of "Viewer" gives
    ''' "Software\" &amp; CompanyName &amp; "\Viewer".
    ''' </summary>
    Public ReadOnly Property AppRegPath As String
        Get
            If String.IsNullOrEmpty(ProgramName) Then
                ProgramName = My.Application.Info.Title.Trim()
                If String.IsNullOrEmpty(ProgramName) Then
                    ProgramName = "Application"
                End If
            End If
            Return "Software\" & CompanyName & "\" & ProgramName
        End Get
    End Property

    ''' <summary>
    ''' An empty section returns the root itself. In VB, Nothing compares equal to "", so Nothing
    ''' does too. "Forms\Main" gives AppRegPath &amp; "\Forms\Main".
    ''' </summary>
    Public Function KeyName(Optional ByVal sSection As String = "") _
            As String
        If sSection <> "" Then
            Return AppRegPath & "\" & sSection
        Else
            Return AppRegPath
        End If
    End Function

    Public Sub SaveString(ByVal sSection As String,
            ByVal sValueName As String, ByVal sValue As String)
        Dim key_name As String = KeyName(sSection)
        Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey(key_name, True)

        ' A missing key is created here. CreateSubKey also builds any missing parent keys, such as
        ' the company and program levels.
        If key Is Nothing Then
            key = Registry.CurrentUser.CreateSubKey(key_name)
        End If
        ' A String argument is stored as a string value, so QueryDword can only read it back if
        ' the text converts to an Integer.
        key.SetValue(sValueName, sValue)
        key.Close()
    End Sub

    ''' <summary>
    ''' Stored as 1 or 0 so that QueryBoolean can read it back with a nonzero test.
    ''' </summary>
    Public Sub SaveBoolean(ByVal sSection As String,
            ByVal sValueName As String, ByVal bValue As Boolean)
        If bValue Then
            SaveDword(sSection, sValueName, 1)
        Else
            SaveDword(sSection, sValueName, 0)
        End If
    End Sub

    Public Sub SaveDword(ByVal sSection As String,
            ByVal sValueName As String, ByVal lValue As Integer)
        Dim key_name As String = KeyName(sSection)
        Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey(key_name, True)

        If key Is Nothing Then
            key = Registry.CurrentUser.CreateSubKey(key_name)
        End If
        ' An Integer argument is stored as a DWORD value.
        key.SetValue(sValueName, lValue)
        key.Close()
    End Sub

    Public Function QueryString(ByVal sSection As String,
            ByVal sValueName As String, Optional ByVal sDefault As String = "") _
            As String
        Dim key_name As String = KeyName(sSection)
        Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey(key_name, True)
        ' A missing key returns the default without creating anything. GetValue also returns the
        ' default when the key exists but the value name does not.
        If key Is Nothing Then Return sDefault
        Dim result As String = CStr(key.GetValue(sValueName, sDefault))
        key.Close()
        Return result
    End Function

    Public Function QueryBoolean(ByVal sSection As String,
            ByVal sValueName As String, Optional ByVal bDefault As Boolean = False) _
            As Boolean
        Dim key_name As String = KeyName(sSection)
        ' def is the Integer form of bDefault, used when the key exists but the value is absent.
        ' Any nonzero stored number reads as True, so a stored 5 gives True.
        Dim def As Integer = 0
        If bDefault Then def = 1
        Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey(key_name, True)
        If key Is Nothing Then Return bDefault
        Dim result As Integer = CInt(key.GetValue(sValueName, def))
        Dim answer As Boolean = (result <> 0)
        key.Close()
        Return answer
    End Function

    Public Function QueryDword(ByVal sSection As String,
            ByVal sValueName As String, Optional ByVal lDefault As Integer = 0) _
            As Integer
        Dim key_name As String = KeyName(sSection)
        Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey(key_name, True)
        If key Is Nothing Then Return lDefault
        ' CInt converts a stored string such as "42" to 42. A string that is not numeric makes
        ' CInt throw.
        Dim result As Integer = CInt(key.GetValue(sValueName, lDefault))
        key.Close()
        Return result
    End Function

    Public Sub RestoreFormLayout(ByRef frm As Form,
            Optional ByVal frm_name As String = "")
        ' Without a name, the form's caption becomes the subsection. Forms with the same caption
        ' therefore share one layout, and a changed caption starts fresh.
        If frm_name = "" Then frm_name = frm.Text
        ' -99 is returned when nothing is saved. Whether that position is used still depends on
        ' the screen check below.
        Dim x As Integer = QueryDword("Forms\" & frm_name, "X", -99)
        Dim y As Integer = QueryDword("Forms\" & frm_name, "Y", -99)
        Dim wid As Integer = QueryDword("Forms\" & frm_name, "Width", -99)
        Dim hgt As Integer = QueryDword("Forms\" & frm_name, "Height", -99)
        Dim center_it As Boolean = True
        ' The saved top-left corner is accepted only if it lies strictly inside some screen's
        ' working area and at least 10 pixels short of its right and bottom edges. With a working
        ' area of 0,0 to 1920,1040, x = 1915 fails (not < 1910), and so does x = 0 (not > 0), so
        ' the form is centered.
        For Each scrn As Screen In Screen.AllScreens
            If x > scrn.WorkingArea.X And x < scrn.WorkingArea.Right - 10 And
                    y > scrn.WorkingArea.Y And y < scrn.WorkingArea.Bottom - 10 Then
                center_it = False
            End If
        Next scrn
        ' A saved size under a quarter of the designed size is replaced by the designed size. With
        ' a width of 800, a saved 150 (< 200) becomes 800. This also covers the -99 default.
        If wid < frm.Width * 0.25 Then wid = frm.Width
        If hgt < frm.Height * 0.25 Then hgt = frm.Height

        ' When centering, the saved size is not applied. Position and size are set only in the
        ' Manual branch.
        If center_it Then
            frm.StartPosition = FormStartPosition.CenterParent
        Else
            frm.StartPosition = FormStartPosition.Manual
            frm.SetBounds(x, y, wid, hgt)
        End If
    End Sub

    ''' <summary>
    ''' Writes the four values that RestoreFormLayout reads back, so both calls must use the same
    ''' frm_name.
    ''' </summary>
    Public Sub SaveFormLayout(ByRef frm As Form,
            Optional ByVal frm_name As String = "")
        If frm_name = "" Then frm_name = frm.Text
        SaveDword("Forms\" & frm_name, "X", frm.Location.X)
        SaveDword("Forms\" & frm_name, "Y", frm.Location.Y)
        SaveDword("Forms\" & frm_name, "Width", frm.Width)
        SaveDword("Forms\" & frm_name, "Height", frm.Height)
    End Sub

    ''' <summary>
    ''' Convenience overload that discards the name and default extension.
    ''' </summary>
    Public Function GetFilter(ByVal fmt As FileType) As String
        Dim name As String = String.Empty
        Dim dflt As String = String.Empty
        Return GetFilter(fmt, name, dflt)
    End Function

    ''' <summary>
    ''' Returns a "description|pattern" pair and sets name and dflt through ByRef. Unmatched values,
    ''' including any, give the all-files filter with ".txt" and "Text".
    ''' </summary>
    Public Function GetFilter(ByVal fmt As FileType,
            ByRef name As String, ByRef dflt As String) As String
        Select Case fmt
            Case FileType.ap203
                dflt = ".203"
                name = "AP203"
                Return "STEP AP203 Files (*.203)|*.203"
            Case FileType.ap224
                dflt = ".224"
                name = "AP224"
                Return "STEP AP224 Files (*.224)|*.224"
            Case FileType.avi
                dflt = ".avi"
                name = "Movie"
                Return "Movie Files (*.avi)|*.avi"
            Case FileType.dxf
                dflt = ".dxf"
                name = "DXF"
                Return "DXF Files (*.dxf)|*.dxf"
            Case FileType.exp
                dflt = ".exp"
                name = "EXPRESS"
                Return "EXPRESS Schemas (*.exp)|*.exp"
            Case FileType.expg
                dflt = ".exg"
                name = "EXPRESS-G"
                Return "EXPRESS-G Diagrams (*.exg)|*.exg"
            Case FileType.expws
                dflt = ".ws"
                name = "Working Set"
                Return "Working Set Files (*.ws)|*.ws"
            Case FileType.html
                dflt = ".htm"
                name = "HTML"
                Return "HTML Files (*.htm;*.html)|*.htm;*.html"
            Case FileType.ifc
                dflt = ".ifc"
                name = "IFC"
                Return "IFC Files (*.ifc)|*.ifc"
            Case FileType.iges
                dflt = ".igs"
                name = "IGES"
                Return "IGES Files (*.igs;*.iges)|*.igs;*.iges"
            Case FileType.rose
                dflt = ".rose"
                name = "ROSE Compiled Schema"
                Return "ROSE Compiled Schema Files (*.rose;*.ros)|*.rose;*.ros"
            Case FileType.stp
                dflt = ".stp"
                name = "STEP"
                Return "STEP Files (*.stp;*.step;*.p21)|*.stp;*.step;*.p21"
            Case FileType.stpnc
                dflt = ".238"
                name = "STEP-NC"
                Return "STEP-NC AP238 Files (*.238)|*.238"
            Case FileType.txt
                dflt = ".txt"
                name = "Text"
                Return "Text Files (*.txt)|*.txt"
            Case FileType.xml
                dflt = ".xml"
                name = "XML"
                Return "XML Files (*.xml)|*.xml"
            Case Else
                dflt = ".txt"
                name = "Text"
                Return "All Files (*.*)|*.*"
        End Select
    End Function


    ''' <summary>
    ''' ConfigDialog(dlg, stp, xml) gives the stp filter, "|", the xml filter, "|", and then the
    ''' all-files filter. The title comes from the first type only.
    ''' </summary>
    Public Sub ConfigDialog(ByVal dlg As OpenFileDialog, ByVal ParamArray fmts() As FileType)
        dlg.CheckFileExists = True
        dlg.CheckPathExists = True
        dlg.AddExtension = True
        dlg.Multiselect = False
        dlg.ValidateNames = True

        Dim flt As String = String.Empty
        Dim nm As String = String.Empty
        Dim ext As String = String.Empty
        For ctr As Integer = 0 To fmts.Length - 1
            If ctr > 0 Then flt &= "|"
            flt &= GetFilter(fmts(ctr), nm, ext)
            If ctr = 0 Then
                dlg.Title = String.Format("Open {0} File", nm)
            End If
        Next ctr
        ' A separator is added only when a type filter comes before the all-files entry.
        If fmts.Length > 0 Then flt &= "|"
        flt &= GetFilter(FileType.any, nm, ext)
        dlg.Filter = flt
        ' With no types, nm holds "Text" from Case Else, so the title reads "Open Text File".
        If fmts.Length = 0 Then
            dlg.Title = String.Format("Open {0} File", nm)
        End If
    End Sub

    ''' <summary>
    ''' Unlike the open overload, this also sets DefaultExt from the first type, or ".txt" when no
    ''' type is given. The titles use the same "Open" wording.
    ''' </summary>
    Public Sub ConfigDialog(ByVal dlg As SaveFileDialog, ByVal ParamArray fmts() As FileType)
        dlg.AddExtension = True

        Dim flt As String = String.Empty
        Dim nm As String = String.Empty
        Dim ext As String = String.Empty
        For ctr As Integer = 0 To fmts.Length - 1
            If ctr > 0 Then flt &= "|"
            flt &= GetFilter(fmts(ctr), nm, ext)
            If ctr = 0 Then
                dlg.Title = String.Format("Open {0} File", nm)
                dlg.DefaultExt = ext
            End If
        Next ctr
        If fmts.Length > 0 Then flt &= "|"
        flt &= GetFilter(FileType.any, nm, ext)
        dlg.Filter = flt
        If fmts.Length = 0 Then
            dlg.Title = String.Format("Open {0} File", nm)
            dlg.DefaultExt = ext
        End If
    End Sub

    Public Function CleanFilename(ByVal fn As String) As String
        If sanitize_file Is Nothing Then
            ' Every invalid character is escaped and placed in one character class, so a single
            ' Replace strips them all. On Windows, "a:b?.txt" becomes "ab.txt".
            Dim invalids As String = New String(Path.GetInvalidFileNameChars())
            sanitize_file = New Regex(String.Format("[{0}]",
                Regex.Escape(invalids)))
        End If

        ' Nothing or empty input returns an empty string. Leading and trailing spaces left after
        ' removal are trimmed.
        If String.IsNullOrEmpty(fn) Then Return String.Empty
        Return sanitize_file.Replace(fn, String.Empty).Trim()
    End Function

    Public Function CleanPath(ByVal fn As String) As String
        If sanitize_path Is Nothing Then
            ' Path.GetInvalidPathChars is a smaller set than the file-name set, so separators such
            ' as "\" survive here but not in CleanFilename.
            Dim invalids As String = New String(Path.GetInvalidPathChars())
            sanitize_path = New Regex(String.Format("[{0}]",
                Regex.Escape(invalids)))
        End If

        If String.IsNullOrEmpty(fn) Then Return String.Empty
        Return sanitize_path.Replace(fn, String.Empty).Trim()
    End Function

    Public Function CleanEntityName(ByVal fn As String) As String
        If sanitize_entity Is Nothing Then
            ' Only ASCII letters and underscore survive, so digits and spaces go too: "Part_2 A"
            ' becomes "Part_A".
            sanitize_entity = New Regex("[^a-zA-Z_]")
        End If

        If String.IsNullOrEmpty(fn) Then Return String.Empty
        Return sanitize_entity.Replace(fn, String.Empty).Trim()
    End Function

    Public Function QuotePath(ByVal fn As String) As String
        If has_whitespace Is Nothing Then
            has_whitespace = New Regex("\s")
        End If

        ' Any whitespace makes the whole string get wrapped in double quotes. "C:\My Files\a.txt"
        ' becomes the same text in quotes, while a path without spaces is returned unchanged.
        If has_whitespace.IsMatch(fn) Then
            Return String.Format("""{0}""", fn)
        Else
            Return fn
        End If
    End Function

End Module
