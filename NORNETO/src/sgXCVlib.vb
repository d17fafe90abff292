''' <summary>
''' Reads a DXF text file as pairs of lines, a group code and then a value, and keeps the LINE and
''' LWPOLYLINE entities found once an ENTITIES section has begun. importDxfFile fills local arrays
''' and only at its end publishes them to the lineArray, maxLine, polylineArray and maxPolyLine
''' fields, which every query method reads, so it has to run before them. Stored entities start at
''' index 1, and slot 0 stays empty. getTag supplies every pair and reports end of file or a failed
''' read as code "-666", which ends each entity loop. Layer names are compared without regard to
''' case throughout.
''' </summary>
Module sgXCVlib

    Public Class dxfImport
        Protected Friend polylineArray() As polylineType
        Protected Friend maxPolyLine As Integer
        Protected Friend lineArray() As lineType
        Protected Friend maxLine As Integer

        ''' <summary>
        ''' Counts polylines whose layer matches lname, ignoring case; empty slots, such as slot 1
        ''' after an import with no polylines, are skipped rather than raising.
        ''' </summary>
        Friend Function countPolylinesInLayer(ByVal lname As String) As Integer
            Dim n As Integer = 0
            For i As Integer = 1 To maxPolyLine
                If polylineArray(i) IsNot Nothing AndAlso polylineArray(i).layer.ToUpper = lname.ToUpper Then
                    n += 1
                End If
            Next i
            Return n
        End Function

        ''' <summary>
        ''' Copies the vertices of polyline n, an index into polylineArray, into x and y, each
        ''' resized to maxVertex+1 entries; a polyline of four vertices yields arrays running from 0
        ''' to 3.
        ''' </summary>
        Friend Function getPolylinesFromLayer(ByVal lname As String, ByVal n As Integer, _
                                              ByRef x() As Double, ByRef y() As Double) As String
            ReDim x(polylineArray(n).maxVertex)
            ReDim y(polylineArray(n).maxVertex)
            For i As Integer = 0 To polylineArray(n).maxVertex
                x(i) = polylineArray(n).vertex(i).x
                y(i) = polylineArray(n).vertex(i).y
            Next i
            Return "OK"
        End Function


        Friend Function countlinesInLayer(ByVal lname As String) As Integer
            'count number of lines in layer "lname"
            Dim n As Integer = 0

            ' An empty slot, as when no LINE was read and slot 1 is still Nothing, raises when its
            ' layer is read; skip then sets maxLine to 0 so later calls find nothing, and the
            ' count so far is returned.
            On Error GoTo skip
            For i As Integer = 1 To maxLine
                If (lineArray(i).layer.ToUpper = lname.ToUpper) Then
                    n += 1
                End If
            Next i
            Return n
skip:
            maxLine = 0
            Return n
        End Function


        ''' <summary>
        ''' Returns the two end points of line n as two-element x and y arrays, with point p1 at
        ''' index 0 and p2 at index 1; z is dropped.
        ''' </summary>
        Friend Function getLinesFromLayer(ByVal lname As String, ByVal n As Integer, _
                                          ByRef x() As Double, ByRef y() As Double) As String

            ReDim x(1)
            ReDim y(1)
            'read coordinates of point p1
            x(0) = lineArray(n).p(0).x
            y(0) = lineArray(n).p(0).y
            'read coordinates of point p2
            x(1) = lineArray(n).p(1).x
            y(1) = lineArray(n).p(1).y

            Return "OK"
        End Function




        ''' <summary>
        ''' Builds the list of distinct layer names, lines first and then polylines, keeping the
        ''' first spelling seen of each name; a name that differs only in case counts as already
        ''' known.
        ''' </summary>
        Friend Function getLayers() As String()
            Dim n As Integer = 0
            Dim lay(100) As String
            Dim known As Boolean = False

            'count imported lines
            On Error GoTo skip
            ' An error in this loop jumps to skip, so the polylines are still scanned against the
            ' names gathered so far.
            For i As Integer = 1 To maxLine
                known = False
                For j As Integer = 1 To n
                    If (lay(j).ToUpper = lineArray(i).layer.ToUpper) Then
                        known = True
                    End If
                Next j
                If Not known Then
                    ' A line without a layer code keeps a Nothing layer and adds no entry.
                    If lineArray(i).layer IsNot Nothing Then
                        n += 1
                        lay(n) = lineArray(i).layer
                    End If
                End If
            Next i

skip:       'count imported polyline
            On Error GoTo skip2
            For i As Integer = 1 To maxPolyLine
                known = False
                For j As Integer = 1 To n
                    ' Guards the comparison in case a polyline with no layer code has stored
                    ' Nothing in the list.
                    If lay(j) IsNot Nothing Then
                        If (lay(j).ToUpper = polylineArray(i).layer.ToUpper) Then
                            known = True
                        End If
                    End If
                Next j
                If Not known Then
                    n += 1
                    lay(n) = polylineArray(i).layer
                End If
            Next i
' Cuts the list to index n, with index 0 left as Nothing; lines on "A" and "a" and a polyline on
' "B" give {Nothing, "A", "B"}.
skip2:      ReDim Preserve lay(0 To n)
            Return lay
        End Function

        ''' <summary>
        ''' Returns "OK" when the read ended normally or stopped on an error, and "Not OK" when the
        ''' file could not be opened or a vertex x was not followed by its y.
        ''' </summary>
        Friend Function importDxfFile(ByVal fname As String) As String
            ' A file that cannot be opened goes to nastavi2, which returns "Not OK".
            On Error GoTo nastavi2

            Dim inStream As New System.IO.StreamReader(fname)
            ' Any error from here on, such as a value line missing at the end of the file, goes to
            ' nastavi, which stores what was read and returns "OK".
            On Error GoTo nastavi

            'polines
            Dim nlines As Long = 1
            ' nplines and npline hold the index of the last stored line and polyline, and stay 1
            ' when none is read, so each published array has at least slots 0 and 1.
            Dim nplines As Long = 1

            ' This local shadows the field, which is replaced only at nastavi. Slots 1 to 100 are
            ' made first; a 101st line or polyline grows its array by one.
            Dim lineArray(100) As lineType
            Dim npline As Long = 1

            Dim imporsPolyline As Boolean = False
            Dim polylArray(100) As polylineType
            Dim npolyline As Long = 1

            Dim t As DXFelement
            Dim action As String = ""


            ' The first tag is handed to the loop ("-999"), so a file that opens with its ENTITIES
            ' section is read too.
            t = getTag(inStream)
            t.code = "-999"

            While Not inStream.EndOfStream
                ' Code "-999" marks a tag already held in t that must be examined before reading
                ' on. That is the first tag, or the code "0" tag that ended the previous entity,
                ' whose value names the next entity.
                If t.code <> "-999" Then
                    t = getTag(inStream)
                Else
                    t.code = "0"
                End If

                ' After SECTION, the next value is the section name; action is never cleared, so
                ' once ENTITIES is seen, entities in any later section are read too.
                If t.value.Trim = "SECTION" Then
                    t = getTag(inStream)
                    Dim text As String = t.value
                    Select Case text
                        Case "ENTITIES"
                            action = "ENTITIES"
                    End Select
                End If

                If action = "ENTITIES" Then
                    Dim text As String = t.value
                    ' getTag does not trim values, so the entity name must match LINE or
                    ' LWPOLYLINE exactly, unlike SECTION and layer names, which are trimmed.
                    Select Case text
                        Case "LINE"
                            Dim ln As New sgXCVlib.dxfImport.lineType   'new line
                            t = getTag(inStream)
                            ' Group codes 10, 20 and 30 fill the start point and 11, 21 and 31 the
                            ' end point; codes not listed are ignored and leave their field at 0.
                            While (t.code <> "0" AndAlso t.code <> "-666")
                                Select Case t.code
                                    Case "10"
                                        ln.p(0).x = Val(t.value)
                                    Case "20"
                                        ln.p(0).y = Val(t.value)
                                    Case "30"
                                        ln.p(0).z = Val(t.value)
                                    Case "11"
                                        ln.p(1).x = Val(t.value)
                                    Case "21"
                                        ln.p(1).y = Val(t.value)
                                    Case "31"
                                        ln.p(1).z = Val(t.value)
                                    Case "8"
                                        ln.layer = t.value.Trim
                                End Select
                                t = getTag(inStream)
                            End While
                            If nlines > lineArray.GetUpperBound(0) Then ReDim Preserve lineArray(nlines)
                            lineArray(nlines) = ln
                            ' nplines now equals the slot just filled, so after three lines it is
                            ' 3 and the published array runs from 0 to 3.
                            nplines = nlines
                            nlines += 1
                            t.code = "-999"
                        Case "LWPOLYLINE"
                            'read polyline properties and vertexes
                            Dim pl As New polylineType
                            Dim v As vertexType
                            Dim c As Integer

                            t = getTag(inStream)
                            While (t.code <> "0" AndAlso t.code <> "-666")
                                Select Case t.code
                                    Case "10"
                                        'vertex
                                        v = New vertexType
                                        v.x = Val(t.value)
                                        t = getTag(inStream)
                                        ' A vertex y must arrive as the very next tag after its x;
                                        ' otherwise the whole import is abandoned, including
                                        ' entities already read.
                                        If (t.code = "20") Then
                                            v.y = Val(t.value)
                                            pl.addVertex(v)     'insert next vertex
                                        Else
                                            GoTo nastavi2
                                        End If
                                    Case "8"
                                        'layer name
                                        pl.layer = t.value.Trim
                                    Case "70"
                                        c = Val(t.value)
                                        ' Only bit 1 of the code 70 flags is tested: a value of
                                        ' 129 gives 129 And 1 = 1, so the polyline is closed,
                                        ' while 128 leaves it open.
                                        If (c And 1) = 0 Then
                                            pl.closed = False
                                        Else
                                            pl.closed = True
                                        End If
                                End Select
                                t = getTag(inStream)    'next tag
                            End While

                            'store read polyline
                            If npolyline > polylArray.GetUpperBound(0) Then ReDim Preserve polylArray(npolyline)
                            polylArray(npolyline) = pl
                            npline = npolyline
                            npolyline += 1
                            t.code = "-999"
                            imporsPolyline = True
                    End Select
                End If
            End While

' Reached both when the loop ends and on any error after the file opened; the local arrays are
' trimmed to the last stored index and then replace the fields.
nastavi:
            If inStream IsNot Nothing Then inStream.Close()
            'redim polines
            ReDim Preserve lineArray(0 To nplines)
            Me.lineArray = lineArray
            Me.maxLine = nplines
            ReDim Preserve polylArray(0 To npline)
            Me.polylineArray = polylArray
            Me.maxPolyLine = npline

            Return "OK"

nastavi2:    'file not opened, or error while reading the tags of a polyline
            If inStream IsNot Nothing Then inStream.Close()
            Return "Not OK"

        End Function

        Protected Friend Function getTag(ByRef inStream As System.IO.StreamReader) As DXFelement
            Dim t As New DXFelement
            On Error GoTo konec

            ' At end of file ReadLine returns Nothing and Trim raises, which jumps to konec; the
            ' value line is left untrimmed.
            t.code = inStream.ReadLine.Trim
            t.value = inStream.ReadLine
            Return t


konec:   'end of dxf file
            ' "-666" is set as both code and value; the entity loops stop on the code.
            t.code = "-666"
            t.value = "-666"
            Return t

        End Function


        ''' <summary>
        ''' One group code and its value, read from two consecutive file lines.
        ''' </summary>
        Protected Friend Structure DXFelement
            Dim code As String
            Dim value As String
        End Structure

        ''' <summary>
        ''' z is set only for LINE end points; polyline vertices keep z at 0.
        ''' </summary>
        Protected Friend Structure vertexType
            Friend x, y, z As Double
        End Structure

        Protected Friend Class DXFattributes
            Friend layer As String
            Friend color As String
            Friend linetype As String
        End Class

        Protected Friend Class lineType
            Inherits DXFattributes
            ''' <summary>
            ''' Holds two end points; fields never given in the file stay 0.
            ''' </summary>
            Friend p(1) As vertexType
        End Class

        Protected Friend Class polylineType
            Inherits DXFattributes
            Friend vertex() As vertexType
            Friend closed As Boolean
            ''' <summary>
            ''' maxVertex is the highest filled index of vertex, and -1 while vertex is still
            ''' Nothing.
            ''' </summary>
            Friend maxVertex As Integer

            Public Sub New()
                maxVertex = -1
            End Sub

            ''' <summary>
            ''' Grows vertex by one element per call through ReDim Preserve, so n vertices cost n
            ''' array copies.
            ''' </summary>
            Public Sub addVertex(ByVal ver As vertexType)
                If Me.maxVertex = -1 Then
                    'first vertex
                    Dim vert(0) As vertexType
                    vert(0) = ver
                    vertex = vert
                    maxVertex = 0
                Else
                    'next vertex
                    maxVertex += 1
                    ReDim Preserve vertex(0 To maxVertex)
                    vertex(maxVertex) = ver
                End If
            End Sub

            ''' <summary>
            ''' Narrows each x and y to Single for PointF; with no vertices, maxVertex is -1 and an
            ''' empty array is returned.
            ''' </summary>
            Public Function getPointArray() As PointF()
                Dim pa(maxVertex) As PointF, p As PointF
                For i As Integer = 0 To maxVertex
                    p = New PointF(vertex(i).x, vertex(i).y)
                    pa(i) = p
                Next i
                Return pa
            End Function

        End Class

    End Class

End Module
