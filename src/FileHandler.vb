' Loads a text file into an in-memory list of lines and queries it for brace-delimited sections
' written as {key ...}, which may nest and span several lines. ReadFile fills the line list that
' every other method shares. The Find methods locate a key's opening brace and pass its position
' to getBraceText, which reaches the matching closing brace through findEndBrace and
' findNextBrace. WriteFile rewrites the same file from that list, reordering the lines around the
' block0, block1 and block2 markers.
Option Strict On
Option Explicit On

Imports System.IO

Friend Class FileHandler


    ''' <summary>
    ''' Holds one entry per line, without line terminators; the queries and WriteFile address it by
    ''' line index and column.
    ''' </summary>
    Protected _filearray As New ArrayList
    Private _filename As String


    Public Sub New(ByVal filename As String)

        _filename = filename

    End Sub


    '*****************************************
    '       FILE HANDLING
    '*****************************************

    Protected Function ReadFile() As Boolean

        ' Read the file line by line.
        If File.Exists(_filename) Then
            ' Lines are appended to whatever the list already holds, so a second call duplicates
            ' the content; returns False without touching the list when the file does not exist.
            Dim Line As String

            Dim file As TextReader = New StreamReader(_filename)
            Line = file.ReadLine
            Do While Not Line Is Nothing
                _filearray.Add(Line)
                Line = file.ReadLine
            Loop
            file.Close()

            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Lines before the first line containing block0 are written as they are. If that marker
    ''' exists, the lines between block1 and block2 come next, then those between block0 and block1,
    ''' then everything after block2; the three marker lines are dropped. For example A, block0, B,
    ''' block1, C, block2, D is written as A, C, B, D.
    ''' </summary>
    Public Sub WriteFile()

        Dim i As Integer
        Dim l1, l2 As Integer
        Dim stop_ As Boolean

        ' Open the file to write.

        Dim file2 As TextWriter = New StreamWriter(_filename)

        stop_ = False
        ' Write all lines before "block0"
        For i = 0 To _filearray.Count - 1
            If _filearray.Item(i).ToString.Contains("block0") Then
                stop_ = True
                Exit For
            Else
                file2.WriteLine(_filearray.Item(i).ToString)
            End If
        Next

        If stop_ Then
            ' Find the line of "block1"
            For l1 = i + 1 To _filearray.Count - 1
                ' With no block1 line, l1 ends at Count, the next loop writes nothing, and the
                ' first copy loop below writes every line after block0 in order.
                If _filearray.Item(l1).ToString.Contains("block1") Then Exit For
            Next

            ' Write all lines after END of "block1" and before "block2"
            For l2 = l1 + 1 To _filearray.Count - 1
                If _filearray.Item(l2).ToString.Contains("block2") Then
                    Exit For
                Else
                    file2.WriteLine(_filearray.Item(l2).ToString)
                End If
            Next
            For c As Integer = i + 1 To l1 - 1
                file2.WriteLine(_filearray.Item(c).ToString)
            Next
            For c As Integer = l2 + 1 To _filearray.Count - 1
                file2.WriteLine(_filearray.Item(c).ToString)
            Next
        End If

        file2.Close()


    End Sub

    Public Function FindData(ByVal key As String) As String

        Dim start As New Brace(0, 0, False)
        Return FindData(key, start)

    End Function

    ''' <summary>
    ''' Scans from line start.linea, using start.posiz as the first column on every line scanned,
    ''' and stops at the first hit. The section runs from that brace to its matching closing brace
    ''' and is returned without the matched prefix and the final brace: {name Tiger} gives Tiger,
    ''' {name} gives an empty string. Returns Nothing if the key is absent or its brace never
    ''' closes.
    ''' </summary>
    Public Function FindData(ByVal key As String, ByVal start As Brace) As String

        Dim c, p As Integer, s, s2 As String, b As Brace
        For c = start.linea To _filearray.Count - 1
            s = _filearray.Item(c).ToString
            s2 = "{" & key & " "
            p = s.IndexOf(s2, start.posiz)
            ' This fallback also matches longer keys that begin with key, such as {names when key
            ' is name.
            If p = -1 Then
                s2 = "{" & key
                p = s.IndexOf(s2, start.posiz)
            End If
            If p > -1 Then
                b = New Brace(c, p, True)
                Dim temp As String = getBraceText(b)
                If temp Is Nothing Then Return Nothing
                Return temp.Substring(s2.Length, temp.Length - (1 + s2.Length))
            End If
        Next

        Return Nothing

    End Function

    ''' <summary>
    ''' Uses the same search as FindData from the first line, but returns the whole section
    ''' including its {key prefix and closing brace.
    ''' </summary>
    Public Function findSection(ByVal key As String) As String

        Dim c, p As Integer, s, s2 As String, b As Brace
        For c = 0 To _filearray.Count - 1
            s = _filearray.Item(c).ToString
            s2 = "{" & key & " "
            p = s.IndexOf(s2)
            If p = -1 Then
                s2 = "{" & key
                p = s.IndexOf(s2)
            End If
            If p > -1 Then
                b = New Brace(c, p, True)
                Return getBraceText(b)
            End If
        Next

        Return Nothing

    End Function

    ''' <summary>
    ''' Collects the first section of key on each line, in line order, joined by between, and cuts
    ''' off the trailing separator: {a 1} and {a 2} joined with ", " give "{a 1}, {a 2}". Unclosed
    ''' sections are skipped; Nothing comes back when none is found.
    ''' </summary>
    Public Function FindSectionSet(ByVal key As String, ByVal between As String) As String

        Dim r As String = Nothing
        Dim s, s2 As String, c, p As Integer, b As Brace

        For c = 0 To _filearray.Count - 1
            s = _filearray.Item(c).ToString
            s2 = "{" & key & " "
            p = s.IndexOf(s2, 0)
            If p = -1 Then
                s2 = "{" & key
                p = s.IndexOf(s2, 0)
            End If
            If p > -1 Then
                b = New Brace(c, p, True)
                Dim temp As String = getBraceText(b)
                If temp IsNot Nothing Then
                    r = r & temp & between
                End If
            End If
        Next

        If r IsNot Nothing Then
            If r.Length > between.Length Then
                r = r.Substring(0, r.Length - between.Length)
            End If
        End If
        Return r

    End Function

    '*****************************************
    '       UTILITY BRACES
    '*****************************************

    Public Function getBraceText(ByVal start As Brace) As String

        ' Returns the text from the opening brace at start through its matching closing brace,
        ' both included, or Nothing when it never closes. A multi-line section keeps the rest of
        ' the first line, each middle line whole, and the last line up to the brace, joined with
        ' Environment.NewLine.
        Dim s As String = Nothing, b As Brace, c As Integer

        ' find ending brace
        b = findEndBrace(start)
        If b.linea <> -1 Then
            Dim a As String = _filearray.Item(start.linea).ToString
            If start.linea = b.linea Then
                Return a.Substring(start.posiz, b.posiz + 1 - start.posiz)
            End If
            s = s & a.Substring(start.posiz) & System.Environment.NewLine
            For c = start.linea + 1 To b.linea - 1
                s = s & _filearray.Item(c).ToString & System.Environment.NewLine
            Next
            ' Here c equals b.linea: the For counter stops one past b.linea - 1, and with no
            ' middle lines it starts at start.linea + 1, which is b.linea.
            s = s & _filearray.Item(c).ToString.Substring(0, b.posiz + 1)
        End If

        Return s

    End Function

    ''' <summary>
    ''' Counts depth from 1 for the brace at start; each later opening brace adds one, each closing
    ''' brace subtracts one, and the brace that brings the depth to 0 is the match. In {a {b} c}
    ''' from column 0 the depth becomes 2 at column 3, 1 at column 5 and 0 at column 8, which is
    ''' returned. Line -1 means the text ran out first.
    ''' </summary>
    Protected Function findEndBrace(ByVal start As Brace) As Brace

        Dim f As Integer = 1, r As Brace

        r = start

        Do While f > 0

            r = findNextBrace(r)

            If r.linea = -1 Then
                ' no se ha encontrado brace
                Return r
            End If

            If r.aperto Then
                f += 1
            Else
                f -= 1
            End If

        Loop

        Return r

    End Function

    ''' <summary>
    ''' Finds the first brace of either kind after column start.posiz, moving to later lines while
    ''' the current one has none, and records whether it opens; past the last line it returns line
    ''' and column -1.
    ''' </summary>
    Protected Function findNextBrace(ByVal start As Brace) As Brace

        Dim a, c As Integer, l As String, s As Brace
        s = start
        Do While s.linea < _filearray.Count
            l = _filearray.Item(s.linea).ToString
            a = l.IndexOf("{", s.posiz + 1)
            c = l.IndexOf("}", s.posiz + 1)
            ' When both braces occur on the line the smaller index wins; a and c are equal only
            ' when both are -1, which falls through to the next line.
            If a = -1 AndAlso c > -1 Then
                s.posiz = c
                s.aperto = False
                Return s
            ElseIf a > -1 AndAlso c = -1 Then
                s.posiz = a
                s.aperto = True
                Return s
            ElseIf a > c Then
                s.posiz = c
                s.aperto = False
                Return s
            ElseIf a < c Then
                s.posiz = a
                s.aperto = True
                Return s
            Else
                ' -1 lets the search on the next line start at its first column.
                s.posiz = -1
                s.linea += 1
            End If
        Loop

        s.linea = -1 : s.posiz = -1

        Return s

    End Function


    '*****************************************
    '       GET/SET
    '*****************************************

    Public Property FileArray() As ArrayList
        Get
            ' Returns the list itself, so changes made through it are seen by the queries and by
            ' WriteFile.
            Return _filearray
        End Get
        Set(ByVal Value As ArrayList)
            _filearray = Value
        End Set
    End Property


End Class 'FileHandler
