' Converts surcharge, line-load and statistics records to and from delimited text, and detects or
' adapts the decimal separator. Each writer appends fields to a shared string, using DIVS between
' fields on a row and CRLF between rows. Each reader walks the same text from a start index and
' pulls tokens with GetTextToChar. After each token it advances the index by the token length plus
' one for DIVS or two for CRLF, so DIVS must be one character. Each reader returns the new index
' so the next reader can continue from there. MyVER thresholds gate optional fields, so a writer
' and its reader must test the same thresholds in the same order.
Option Explicit On



Imports System.Drawing.Drawing2D
Imports CBIOS4NET
Imports Microsoft.Office.Interop

Imports System.Drawing.Printing
Imports ZedGraph


Partial Module ModMain

    ''' <summary>
    ''' Writes one header row of flags, name and keep-back values, then the optional WallIndex row,
    ''' then the two upper bounds, then one block per section. A section block is its IsActive line
    ''' followed by mn+1 point rows; for example m=2 and mn=1 give 3 blocks of 3 lines.
    ''' </summary>
    Public Sub SurchargeToString(ByRef e As String, ByRef S As Surcharge, ByRef DIVS As String, ByRef MyVER As Double, ByRef nST As Integer)
        e = e & S.IsSurface & DIVS
        e = e & S.IsOnWall & DIVS
        e = e & S.IsElastic & DIVS
        e = e & S.IsAtLeft & DIVS
        ' Changes S itself through ByRef so that the name token is never empty text.
        If S.Name = "" Then S.Name = " "
        e = e & S.Name & DIVS
        e = e & S.KeepBehindWall & DIVS
        e = e & S.XkeepBack & vbCrLf
        If MyVER >= 6.01 Then e = e & S.WallIndex & vbCrLf

        Dim m As Integer, mn As Integer, i As Integer, j As Integer
        ' GetUpperBound throws when the arrays are not allocated. The catch then sizes them for
        ' nST sections with two points each, so mn becomes 1.
        Try
            m = S.IsActive.GetUpperBound(0)
            mn = S.qZ.GetUpperBound(0)
        Catch ex As Exception
            ReDim Preserve S.IsActive(nST), S.X(1), S.Z(1, nST), S.qX(1, nST), S.qZ(1, nST)
            m = nST
            mn = 1
        End Try
        ' Upper bounds are written, not counts, and StringToSurcharge passes them straight to
        ' ReDim.
        e = e & m & vbCrLf
        e = e & mn & vbCrLf
        For i = 0 To m
            e = e & S.IsActive(i) & vbCrLf
            For j = 0 To mn
                ' X is indexed by point only, so the same X values are repeated in every section
                ' block.
                e = e & S.X(j) & DIVS
                e = e & S.Z(j, i) & DIVS
                e = e & S.qZ(j, i) & DIVS
                e = e & S.qX(j, i) & vbCrLf
            Next j
        Next i
        If MyVER >= 8.08 Then
            e = e & S.IsPerm & vbCrLf
        End If
        If MyVER >= 8.118 Then
            e = e & S.IsFieldSurcharge & vbCrLf
        End If
        If MyVER >= 8.172 Then
            e = e & S.CutOffAboveElevation & vbCrLf
        End If

    End Sub
    ''' <summary>
    ''' Parses the layout written by SurchargeToString, starting at nST, and returns the index just
    ''' past the last consumed row.
    ''' </summary>
    Public Function StringToSurcharge(ByRef e As String, ByVal nST As Integer, ByRef S As Surcharge, ByRef DIVS As String, ByRef MyVER As Double) As Integer


        Dim st As String, st1 As String
        Dim le As Object = e.Length - 1
        Dim j As Integer, i As Integer
        Dim ns As Integer = nST ' statr index
        ' The token is converted implicitly to the field's type, and the field's ToString length
        ' sets the advance. This relies on that length matching the token text; for example "True"
        ' advances 4+1.
        S.IsSurface = GetTextToChar(e, ns, le, DIVS, True) : st = S.IsSurface.ToString : ns = ns + st.Length + 1
        S.IsOnWall = GetTextToChar(e, ns, le, DIVS, True) : st = S.IsOnWall.ToString : ns = ns + st.Length + 1
        S.IsElastic = GetTextToChar(e, ns, le, DIVS, True) : st = S.IsElastic.ToString : ns = ns + st.Length + 1
        S.IsAtLeft = GetTextToChar(e, ns, le, DIVS, True) : st = S.IsAtLeft.ToString : ns = ns + st.Length + 1
        If S.Name = "" Then S.Name = " "
        S.Name = GetTextToChar(e, ns, le, DIVS, True) : st = S.Name.ToString : ns = ns + st.Length + 1

        S.KeepBehindWall = GetTextToChar(e, ns, le, DIVS, True) : st = S.KeepBehindWall.ToString : ns = ns + st.Length + 1
        ' The parsed value is only used to advance the index and is then replaced with False.
        S.KeepBehindWall = False
        S.XkeepBack = GetTextToChar(e, ns, le, vbCrLf, True) : st = S.XkeepBack.ToString : ns = ns + st.Length + 2

        If MyVER >= 6.01 Then S.WallIndex = GetTextToChar(e, ns, le, vbCrLf, True) : st = S.WallIndex.ToString : ns = ns + st.Length + 2
        ' d0 is the section upper bound and d1 the point upper bound, matching m and mn as
        ' written.
        Dim d0 As Integer = GetTextToChar(e, ns, le, vbCrLf, True)
        Dim d1 As Integer
        st = d0.ToString : ns = ns + st.Length + 2
        d1 = GetTextToChar(e, ns, le, vbCrLf, True)
        st = d1.ToString : ns = ns + st.Length + 2

        ' Z, qZ and qX are indexed (point, section), the same way the writer reads them.
        ReDim Preserve S.Z(d1, d0), S.qZ(d1, d0), S.qX(d1, d0), S.IsActive(d0), S.X(d1)
        For i = 0 To d0
            st1 = GetTextToChar(e, ns, le, vbCrLf, True)
            ' If the flag text cannot be converted, its first character is dropped and the
            ' conversion is retried. The advance still uses the full original token st1.
            Try
                S.IsActive(i) = st1
            Catch ex As Exception
                ' VERSION WITH 3 SECTIONS 2003
                st = st1.Remove(0, 1)
                S.IsActive(i) = st
            End Try
            ns = ns + st1.Length + 2

            For j = 0 To d1

                ' Each point row holds X, Z, qZ and qX, the same order SurchargeToString writes.
                st1 = GetTextToChar(e, ns, le, DIVS, True) : S.X(j) = st1 : st = st1.ToString : ns = ns + st.Length + 1
                st1 = GetTextToChar(e, ns, le, DIVS, True) : S.Z(j, i) = st1 : st = st1.ToString : ns = ns + st.Length + 1
                st1 = GetTextToChar(e, ns, le, DIVS, True) : S.qZ(j, i) = st1 : st = st1.ToString : ns = ns + st.Length + 1
                st1 = GetTextToChar(e, ns, le, vbCrLf, True) : S.qX(j, i) = st1 : st = st1.ToString : ns = ns + st.Length + 2

            Next j
        Next i

        ' Data below each threshold has no such line, so the field defaults to False and nothing
        ' is consumed.
        If MyVER >= 8.08 Then
            st = GetTextToChar(e, ns, le, vbCrLf, True) : S.IsPerm = st : ns = ns + st.Length + 2
        Else
            S.IsPerm = False
        End If

        If MyVER >= 8.118 Then
            st = GetTextToChar(e, ns, le, vbCrLf, True) : S.IsFieldSurcharge = st : ns = ns + st.Length + 2
        Else
            S.IsFieldSurcharge = False
        End If

        If MyVER >= 8.172 Then
            st = GetTextToChar(e, ns, le, vbCrLf, True) : S.CutOffAboveElevation = st : ns = ns + st.Length + 2
        Else
            S.CutOffAboveElevation = False
        End If

        Return ns
    End Function
    ''' <summary>
    ''' Writes a header row, the optional WallIndex row, the Z upper bound, then one row per point.
    ''' The point count comes from Z, so IsActive, Px and Pz need at least as many entries; for
    ''' example Z(0 To 3) gives 4 rows.
    ''' </summary>
    Public Sub LineLoadToString(ByRef e As String, ByRef S As LineLoad, ByRef DIVS As String, ByRef MyVER As Double)
        e = e & S.IsSurface & DIVS
        e = e & S.IsOnWall & DIVS
        e = e & S.IsElastic & DIVS
        If S.name = "" Then S.name = " "
        e = e & S.name & DIVS
        e = e & S.X & DIVS
        e = e & S.KeepBehindWall & DIVS

        e = e & S.Xkeepback & vbCrLf
        Dim j As Integer = S.IsActive.GetUpperBound(0)

        If MyVER >= 6.01 Then e = e & S.WallIndex & vbCrLf

        Dim m As Integer = S.Z.GetUpperBound(0)

        e = e & m & vbCrLf
        Dim i As Integer


        For i = 0 To m

            e = e & S.IsActive(i) & DIVS
            e = e & S.Px(i) & DIVS
            e = e & S.Pz(i) & DIVS
            e = e & S.Z(i) & vbCrLf
        Next i
        If MyVER >= 8.08 Then
            e = e & S.IsPerm & vbCrLf
        End If
        ' Line loads have no IsFieldSurcharge line, so only the 8.08 and 8.172 fields follow the
        ' rows.
        If MyVER >= 8.172 Then
            e = e & S.CutOffAboveElevation & vbCrLf
        End If
    End Sub
    ''' <summary>
    ''' Parses the layout written by LineLoadToString from nST and returns the index after the last
    ''' consumed row.
    ''' </summary>
    Public Function StringToLineLoad(ByRef e As String, ByVal nST As Integer, ByRef S As LineLoad, ByRef DIVS As String, ByVal MyVER As Double) As Integer
        Dim st As String
        Dim le As Object = e.Length - 1
        Dim j As Integer, i As Integer
        Dim ns As Integer = nST ' statr index
        S.IsSurface = GetTextToChar(e, ns, le, DIVS, True) : st = S.IsSurface.ToString : ns = ns + st.Length + 1
        S.IsOnWall = GetTextToChar(e, ns, le, DIVS, True) : st = S.IsOnWall.ToString : ns = ns + st.Length + 1
        S.IsElastic = GetTextToChar(e, ns, le, DIVS, True) : st = S.IsElastic.ToString : ns = ns + st.Length + 1
        If S.name = "" Then S.name = " "
        S.name = GetTextToChar(e, ns, le, DIVS, True) : st = S.name.ToString : ns = ns + st.Length + 1
        S.X = GetTextToChar(e, ns, le, DIVS, True) : st = S.X.ToString : ns = ns + st.Length + 1

        S.KeepBehindWall = GetTextToChar(e, ns, le, DIVS, True) : st = S.KeepBehindWall.ToString : ns = ns + st.Length + 1
        S.KeepBehindWall = False
        S.Xkeepback = GetTextToChar(e, ns, le, vbCrLf, True) : st = S.Xkeepback.ToString : ns = ns + st.Length + 2

        If MyVER >= 6.01 Then S.WallIndex = GetTextToChar(e, ns, le, vbCrLf, True) : st = S.WallIndex.ToString : ns = ns + st.Length + 2

        Dim d As Integer
        st = GetTextToChar(e, ns, le, vbCrLf, True)
        ' The upper bound d is read as text and converted, and the index advances by the raw token
        ' length.
        d = st : ns = ns + st.Length + 2

        ReDim Preserve S.IsActive(d), S.Px(d), S.Pz(d), S.Z(d)
        For i = 0 To d
            ' From here on the advance uses the raw token length rather than a re-stringified
            ' field.
            st = GetTextToChar(e, ns, le, DIVS, True) : S.IsActive(i) = st : ns = ns + st.Length + 1
            st = GetTextToChar(e, ns, le, DIVS, True) : S.Px(i) = st : ns = ns + st.Length + 1
            st = GetTextToChar(e, ns, le, DIVS, True) : S.Pz(i) = st : ns = ns + st.Length + 1
            st = GetTextToChar(e, ns, le, vbCrLf, True) : S.Z(i) = st : ns = ns + st.Length + 2
        Next i

        If MyVER >= 8.08 Then
            st = GetTextToChar(e, ns, le, vbCrLf, True) : S.IsPerm = st : ns = ns + st.Length + 2
        Else
            S.IsPerm = False
        End If

        If MyVER >= 8.172 Then
            st = GetTextToChar(e, ns, le, vbCrLf, True) : S.CutOffAboveElevation = st : ns = ns + st.Length + 2
        Else
            S.CutOffAboveElevation = False
        End If

        Return ns
    End Function
    ''' <summary>
    ''' DS is not used; only the settings file is read, and UpdateUnitsB is passed through by
    ''' reference.
    ''' </summary>
    Public Sub OpenDefaultCompany(ByRef DS() As DesignSection, ByRef UpdateUnitsB As Boolean)
        ReadSettingsFromFile(UpdateUnitsB)
    End Sub

    ''' <summary>
    ''' Produces one CRLF-ended row with the fields Use, Confidence, nITER and AutoSTR, in the order
    ''' StringToStatistics reads them.
    ''' </summary>
    Public Function StatisticsToString(ByVal MyVER As Double, ByVal DIVS As String, ByRef DS As DesignSection) As String

        Dim S As String
        ' STATISTICS
        S = S & DS.STAT_Use & DIVS & DS.STAT_Confidence & DIVS & DS.STAT_nITER & DIVS & DS.STAT_AutoSTRconfidence & Chr(13) & Chr(10)

        StatisticsToString = S
    End Function

    ''' <summary>
    ''' Reads Use, Confidence, nITER and AutoSTR in the order StatisticsToString writes them.
    ''' </summary>
    Public Function StringToStatistics(ByRef e As String, ByVal nST As Integer, ByRef DIVS As String, ByRef MyVER As Double, ByRef STAT_USE1 As Boolean, ByRef STAT_nITER1 As Integer, ByRef STAT_Conf1 As Integer, ByRef STAT_AutoSTR1 As Boolean) As Integer

        Dim st As String
        Dim le As Object = e.Length - 1
        Dim d1 As Integer

        Dim ns As Integer = nST ' statr index


        ' Before 7.07 there is no statistics row, so defaults are set and nST is returned
        ' unchanged.
        If MyVER < 7.07 Then
            STAT_USE1 = False
            STAT_Conf1 = 95
            STAT_nITER1 = 400
            STAT_AutoSTR1 = False
        End If
        If MyVER >= 7.07 Then
            st = GetTextToChar(e, ns, le, DIVS, True) : STAT_USE1 = st : ns = ns + st.Length + 1
            st = GetTextToChar(e, ns, le, DIVS, True) : STAT_Conf1 = st : ns = ns + st.Length + 1
            st = GetTextToChar(e, ns, le, DIVS, True) : STAT_nITER1 = st : ns = ns + st.Length + 1
            st = GetTextToChar(e, ns, le, vbCrLf, True) : STAT_AutoSTR1 = st : ns = ns + st.Length + 2

        End If


        StringToStatistics = ns
    End Function

    ''' <summary>
    ''' Formatting 0.1 with the current culture gives "0.1" or "0,1", and index 1 holds the local
    ''' separator. If that differs from ExistDEC, every occurrence of ExistDEC in s is replaced, not
    ''' only those inside numbers.
    ''' </summary>
    Sub Smart_DecimalStringReplace(ByRef s As String, ByRef ExistDEC As String)
        Dim rr As Double = 0.1
        Dim st As String = rr.ToString
        st = st.Substring(1, 1) 'dec separator

        If st = ExistDEC Then Exit Sub

        s = s.Replace(ExistDEC, st)
        s = s

    End Sub

    ''' <summary>
    ''' Returns "." if the text has any dot, otherwise "," if it has a comma. With neither, it
    ''' returns S itself, because d starts as S; for example "12,5" gives "," and "125" gives "125".
    ''' </summary>
    Public Function Return_DecimalString(ByRef S As String) As String
        Dim OK As Boolean = False
        Dim p As Integer = -1
        Dim d As String = S

        Try
            p = S.IndexOf(".")
            If p >= 0 Then
                OK = True
                d = "."
                Return d
            End If
        Catch ex As Exception

        End Try

        Try

            p = -1
            p = S.IndexOf(",")
            If p >= 0 Then
                OK = False
                d = ","
            End If
        Catch ex As Exception

        End Try
        Return d

    End Function

    ''' <summary>
    ''' Uses the same 0.1 formatting trick as Smart_DecimalStringReplace to report the culture's
    ''' decimal separator.
    ''' </summary>
    Public Function Return_CurrentDecimal() As String
        Dim rr As Double = 0.1
        Dim st As String = rr.ToString
        st = st.Substring(1, 1) 'dec separator

        Return st

    End Function

End Module
