' Stand-in for Microsoft.Office.Interop.Word: RTF reading and merging used by Range.InsertFile and Document.SaveAs.
Namespace Microsoft.Office.Interop.Word

    ''' <summary>Splits an RTF file into its font table, colour table and body, and renumbers bodies.</summary>
    Friend Module Rtf

        Public ReadOnly Latin1 As System.Text.Encoding = System.Text.Encoding.GetEncoding(28591)

        Public Class Piece
            ''' <summary>Font number → the rest of its table entry (e.g. "\fswiss Arial;").</summary>
            Public ReadOnly Fonts As New List(Of KeyValuePair(Of Integer, String))
            ''' <summary>Colour entries 1..n (entry 0, "auto", is left out), without the ';'.</summary>
            Public ReadOnly Colors As New List(Of String)
            Public Body As String = ""
        End Class

        ' Header groups of the file that do not belong in the body.
        Private ReadOnly headerGroups As String() = {"\fonttbl", "\colortbl", "\stylesheet", "\info", "\*\generator",
            "\listtable", "\*\listtable", "\listoverridetable", "\*\listoverridetable", "\*\rsidtbl", "\*\xmlnstbl",
            "\*\latentstyles", "\*\themedata", "\*\colorschememapping", "\*\datastore", "\*\defchp", "\*\defpap", "\filetbl"}

        Public Function Read(ByVal text As String) As Piece
            Dim p As New Piece()
            Dim start As Integer = text.IndexOf("{")
            If start < 0 OrElse String.CompareOrdinal(text, start, "{\rtf", 0, 5) <> 0 Then
                Throw New System.FormatException("Not an RTF file.")
            End If
            Dim finish As Integer = GroupEnd(text, start)
            Dim body As New System.Text.StringBuilder()
            Dim i As Integer = start + 1
            While i < finish
                Dim ch As Char = text(i)
                If ch = "\"c AndAlso i + 1 < finish Then
                    body.Append(ch).Append(text(i + 1))
                    i += 2
                ElseIf ch = "{"c Then
                    Dim e As Integer = GroupEnd(text, i)
                    Dim g As String = text.Substring(i, e - i + 1)
                    Dim kind As String = Nothing
                    For Each h As String In headerGroups
                        If String.CompareOrdinal(g, 1, h, 0, h.Length) = 0 AndAlso (g.Length = h.Length + 1 OrElse Not Char.IsLetter(g(h.Length + 1))) Then kind = h : Exit For
                    Next
                    ' Groups matched in headerGroups, other than the font and colour tables, are
                    ' dropped here. This means the inserted file's styles, list definitions and
                    ' document info are lost. Word's Range.InsertFile brings an RTF file's styles
                    ' and list formatting into the document.
                    If kind = "\fonttbl" Then
                        ReadFonts(g.Substring(1 + kind.Length, g.Length - 2 - kind.Length), p)
                    ElseIf kind = "\colortbl" Then
                        ReadColors(g.Substring(1 + kind.Length, g.Length - 2 - kind.Length), p)
                    ElseIf kind Is Nothing Then
                        body.Append(g)
                    End If
                    i = e + 1
                Else
                    body.Append(ch)
                    i += 1
                End If
            End While
            ' Document-level words of the file header would only reset the merged document.
            p.Body = System.Text.RegularExpressions.Regex.Replace(body.ToString(), "\\(rtf\d+|ansicpg\d+|ansi|deff\d+)(?![a-z])", "")
            Return p
        End Function

        ''' <summary>Index of the '}' that closes the group opened at 'open'.</summary>
        Private Function GroupEnd(ByVal text As String, ByVal open As Integer) As Integer
            Dim depth As Integer = 0
            Dim i As Integer = open
            While i < text.Length
                Select Case text(i)
                    Case "\"c : i += 1
                    Case "{"c : depth += 1
                    Case "}"c
                        depth -= 1
                        If depth = 0 Then Return i
                End Select
                i += 1
            End While
            Throw New System.FormatException("Unbalanced RTF group.")
        End Function

        Private Sub ReadFonts(ByVal table As String, ByVal p As Piece)
            Dim entries As New List(Of String)
            If table.Contains("{") Then
                Dim i As Integer = table.IndexOf("{")
                While i >= 0 AndAlso i < table.Length
                    Dim e As Integer = GroupEnd(table, i)
                    entries.Add(table.Substring(i + 1, e - i - 1))
                    i = table.IndexOf("{", e + 1)
                End While
            Else
                For Each s As String In table.Split(";"c)
                    If s.Trim().Length > 0 Then entries.Add(s.Trim() & ";")
                Next
            End If
            For Each s As String In entries
                Dim m As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(s, "^\s*\\f(\d+)")
                If m.Success Then p.Fonts.Add(New KeyValuePair(Of Integer, String)(CInt(m.Groups(1).Value), s.Substring(m.Length)))
            Next
        End Sub

        Private Sub ReadColors(ByVal table As String, ByVal p As Piece)
            Dim parts As String() = table.Split(";"c)
            ' parts(0) is the auto colour; the text after the last ';' is not an entry.
            For k As Integer = 1 To parts.Length - 2
                p.Colors.Add(parts(k).Trim())
            Next
        End Sub

        ''' <summary>Moves the body's font and colour numbers to the merged tables' numbers.</summary>
        Public Function Renumber(ByVal body As String, ByVal fontMap As Dictionary(Of Integer, Integer), ByVal colorOffset As Integer) As String
            ' Only font and colour numbers are moved to the merged tables. Style and list
            ' references in the body keep the inserted file's numbers, even though those tables
            ' were dropped by Read.
            body = System.Text.RegularExpressions.Regex.Replace(body, "(?<!\\)\\(a?f)(\d+)",
                Function(m) If(fontMap.ContainsKey(CInt(m.Groups(2).Value)), "\" & m.Groups(1).Value & fontMap(CInt(m.Groups(2).Value)), m.Value))
            If colorOffset > 0 Then
                body = System.Text.RegularExpressions.Regex.Replace(body, "(?<!\\)\\(cf|cb|highlight|chcbpat|chcfpat|clcbpatraw|clcfpatraw|clcbpat|clcfpat|brdrcf|trcbpat|trcfpat|cbpat|cfpat)(\d+)",
                    Function(m) If(CInt(m.Groups(2).Value) = 0, m.Value, "\" & m.Groups(1).Value & (CInt(m.Groups(2).Value) + colorOffset)))
            End If
            Return body
        End Function

        ''' <summary>Plain text as RTF text.</summary>
        Public Function Escape(ByVal s As String) As String
            Dim sb As New System.Text.StringBuilder()
            For Each ch As Char In s
                Select Case ch
                    Case "\"c, "{"c, "}"c : sb.Append("\"c).Append(ch)
                    Case ControlChars.Cr : sb.Append("\par ")
                    Case ControlChars.Lf
                    Case Else
                        If AscW(ch) > 127 Then sb.Append("\u" & CShort(AscW(ch) - If(AscW(ch) > 32767, 65536, 0)) & "?") Else sb.Append(ch)
                End Select
            Next
            Return sb.ToString()
        End Function

    End Module

End Namespace
