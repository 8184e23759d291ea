' Stand-in for the command-line checker ap203check, which can't be had here. It reads the STEP
' (ISO-10303-21) file it is given and reports what it finds there: the schema that the header
' names, the number of entity instances in the DATA section and each reference to an instance
' that the file does not define. It checks none of AP203's own rules.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Module Program

    Function Main(ByVal args() As String) As Integer
        If args.Length = 0 Then
            Console.Error.WriteLine("ap203check: no STEP file given")
            Return 2
        End If
        Dim fn As String = args(0)
        Console.WriteLine("Checking " & fn)
        Dim rd As TextReader
        Try
            rd = New StreamReader(fn)
        Catch ex As Exception
            Console.Error.WriteLine("ap203check: cannot read " & fn & ": " & ex.Message)
            Return 2
        End Try

        Dim code As New StringBuilder
        Dim strings As New List(Of String)
        If Not NextStatement(rd, code, strings) OrElse code.ToString().Trim() <> "ISO-10303-21" Then
            Console.Error.WriteLine("ap203check: " & fn & " is not ISO-10303-21 text")
            Return 1
        End If

        Dim section As String = String.Empty
        Dim schema As String = Nothing
        Dim count As Integer = 0
        Dim defined As New HashSet(Of Integer)
        Dim refs As New List(Of (From As Integer, [To] As Integer))
        While NextStatement(rd, code, strings)
            Dim stmt As String = code.ToString().Trim()
            If stmt = "HEADER" OrElse stmt = "DATA" Then
                section = stmt
                If section = "DATA" AndAlso schema Is Nothing Then
                    Console.Error.WriteLine("ap203check: the header names no FILE_SCHEMA")
                    Return 1
                End If
            ElseIf section = "HEADER" AndAlso stmt.StartsWith("FILE_SCHEMA") Then
                schema = If(strings.Count > 0, strings(0).Trim().Split(" "c)(0), String.Empty)
                Console.WriteLine("Schema: " & schema)
                If Not schema.Equals("CONFIG_CONTROL_DESIGN", StringComparison.OrdinalIgnoreCase) Then
                    Console.Error.WriteLine("ap203check: schema " & schema & " is not AP203's CONFIG_CONTROL_DESIGN")
                    Return 1
                End If
            ElseIf section = "DATA" Then
                Dim m As Match = Regex.Match(stmt, "^#(\d+)\s*=")
                If m.Success Then
                    Dim id As Integer = CInt(m.Groups(1).Value)
                    defined.Add(id)
                    count += 1
                    For Each r As Match In Regex.Matches(stmt.Substring(m.Length), "#(\d+)")
                        refs.Add((id, CInt(r.Groups(1).Value)))
                    Next r
                End If
            End If
        End While
        rd.Close()

        Console.WriteLine(count & " entity instances")
        Dim undefined As Integer = 0
        For Each r In refs
            If Not defined.Contains(r.To) Then
                Console.Error.WriteLine(String.Format("#{0} refers to #{1}, which is not defined", r.From, r.To))
                undefined += 1
            End If
        Next r
        Return If(undefined > 0, 1, 0)
    End Function

    ' Reads one statement up to its ';'. Comments are dropped; each string literal is handed back
    ' in strings and stands in code as '', so that a '#' inside it is no reference.
    Function NextStatement(ByVal rd As TextReader, ByVal code As StringBuilder, ByVal strings As List(Of String)) As Boolean
        code.Length = 0
        strings.Clear()
        Do
            Dim c As Integer = rd.Read()
            If c < 0 Then Return False
            If c = AscW(";"c) Then Return True
            If c = AscW("'"c) Then
                Dim lit As New StringBuilder
                Do
                    c = rd.Read()
                    If c < 0 Then Return False
                    If c = AscW("'"c) Then
                        If rd.Peek() <> AscW("'"c) Then Exit Do
                        rd.Read()
                    End If
                    lit.Append(ChrW(c))
                Loop
                strings.Add(lit.ToString())
                code.Append("''")
            ElseIf c = AscW("/"c) AndAlso rd.Peek() = AscW("*"c) Then
                rd.Read()
                Dim prev As Integer = 0
                Do
                    c = rd.Read()
                    If c < 0 Then Return False
                    If prev = AscW("*"c) AndAlso c = AscW("/"c) Then Exit Do
                    prev = c
                Loop
            Else
                code.Append(ChrW(c))
            End If
        Loop
    End Function

End Module
