' Builds the support results as delimited text and appends it to the string passed in e, with the
' field delimiter passed in D. WriteSupportResults writes a heading and the supports' upper bound.
' For each support it builds a label from the type code and hands it to WriteSupportResultsTable.
' That method writes a row of column names, a row of units, one row per stage, and then a two-row
' block of maxima and reactions. Some calculation-string columns appear only when MyVER reaches a
' threshold, so any reader of this text must apply the same version tests.
Option Strict Off
Option Explicit On

Partial Module MOD_ResultsFile
    Partial Public Class ResultsFile


    Public Sub WriteSupportResults(ByRef MySP() As ModMain.Support, ByRef e As String, ByRef MyVER As Double, ByRef D As String)
            Dim I, n, count As Integer
            Dim st As String
            Try
                ' A missing array throws here and is reported as no supports. An empty array
                ' returns -1 without throwing, so the heading reads "(0)" and the loop below is
                ' skipped.
                n = MySP.GetUpperBound(0)
                e = e & "* RESULTS FOR SUPPORTS (" & n + 1 & ")" & vbCrLf
            Catch ex As Exception
                n = -1
                e = e & "* Supports do not exist, or results not available." & vbCrLf
            End Try
            'write number of points
            e = e & n & vbCrLf
            If n < 0 Then Exit Sub
            For I = 0 To n
                st = ""
                'brace or anchor
                Select Case MySP(I).Type
                    Case 0
                        st = "Ground anchor (tieback)"
                    Case 1
                        st = "Strut"
                    Case 2
                        st = "Raker"
                    Case 3
                        st = "Slab"
                    Case 4
                        st = "Fixed"
                    Case 5
                        st = "Spring"
                End Select
                ' For example, a support of type 1 at index 2 is labelled "Strut Number 2".
                st = st & " Number " & I
                WriteSupportResultsTable(MySP(I), e, MyVER, D, st)
            Next I
            Exit Sub
        End Sub

    Public Sub WriteSupportResultsTable(ByRef MySP As ModMain.Support, ByRef e As String, ByRef MyVER As Double, ByRef D As String, ByRef Name As String)
        Dim I, n, count As Integer
        Dim st As String
        Dim Fstr As String = MODprojectInfo.GeneralInfo.UnitF
        Dim Mstr As String = MODprojectInfo.GeneralInfo.UnitM
        Dim Dstr As String = MODprojectInfo.GeneralInfo.UnitD
        Dim Sstr As String = MODprojectInfo.GeneralInfo.UnitS
        Dim LoadStr As String = MODprojectInfo.GeneralInfo.UnitF & "/" & MODprojectInfo.GeneralInfo.UnitL
        Dim Lstr As String = MODprojectInfo.GeneralInfo.UnitL

        e = e & "* Support " & Name & ", at EL= " & MySP.Z & "x= " & MySP.X & ", table of results" & vbCrLf
        ' On failure the text is cut back to this length, so the heading line survives and is
        ' followed by -1.
        count = e.Length

        Try
            ' The length of Fx sets the stage count for every other per-stage array, and each of
            ' them needs at least n+1 entries. If one is shorter, the exception lands in the outer
            ' catch, which drops the part of the table already appended.
            n = MySP.Fx.GetUpperBound(0)
            ' An Fx array with no entries is forced into the catch, so it produces the same output
            ' as missing results.
            If n < 0 Then Throw New System.Exception
            ' As with the support list, this is the upper bound: n = 4 means five stage rows
            ' follow.
            e = e & n & vbCrLf
            e = e & "iStage" & D
            e = e & "MxALL" & D
            e = e & "MxULT" & D
            e = e & "MyALL" & D
            e = e & "MyULT" & D
            e = e & "IsFixedatWall" & D
            e = e & "IsFixedatEnd" & D
            e = e & "IsActive" & D
            e = e & "Fx" & D
            e = e & "Moment" & D
            e = e & "Flat" & D
            e = e & "FS_ULT" & D
            e = e & "FS_GEO" & D
            ' The two thresholds differ. At 9.049 only the GEOcalc column appears; from 9.05 both
            ' appear. The units row and every stage row repeat the same tests, so the column
            ' counts stay equal.
            If MyVER >= 9.048 Then e = e & "GEOcalc" & D
            If MyVER >= 9.05 Then e = e & "STRcalc" & D
            e = e & "Pall" & D
            e = e & "Pult" & D
            e = e & "PallSTR" & D
            e = e & "PallGEO" & D
            e = e & "PultSTR" & D
            e = e & "PultGEO" & D
            e = e & "ResultsExist" & D
            e = e & "RAT" & D
            e = e & "RATGEO" & D
            e = e & "RATSTR" & D
            e = e & "wL" & D
            e = e & "ML" & D
            e = e & "MR" & D
            e = e & "MCFactored" & D
            e = e & "MLfactored" & D
            e = e & "MRfactored" & D
            e = e & "MxULTtop" & D
            e = e & "VL" & D
            e = e & "VR" & D
            e = e & "VLfactored" & D
            e = e & "VRfactored" & D
            e = e & "VultL" & D
            e = e & "VultR" & vbCrLf
            'write descriptions
            e = e & "-" & D 'iStage
            e = e & Mstr & D 'mxall
            e = e & Mstr & D 'MxULT
            e = e & Mstr & D 'MyALL
            e = e & Mstr & D 'MyULT
            e = e & "T/F" & D 'IsFixedatWall
            e = e & "T/F" & D 'IsFixedatEnd
            e = e & "T/F" & D
            e = e & Fstr & D 'Fx
            e = e & Mstr & D 'Moment
            e = e & Fstr & D 'Flat
            e = e & "-" & D
            e = e & "-" & D
            If MyVER >= 9.048 Then e = e & "String" & D
            If MyVER >= 9.05 Then e = e & "String" & D
            e = e & Fstr & D
            e = e & Fstr & D
            e = e & Fstr & D
            e = e & Fstr & D
            e = e & Fstr & D
            e = e & Fstr & D
            e = e & "T/F" & D
            e = e & "0-1" & D
            e = e & "0-1" & D
            e = e & "0-1" & D
            e = e & "wL" & vbCrLf

            For I = 0 To n
                'write each element on its own line for each stage
                e = e & I & D
                e = e & MySP.MxALL(I) & D
                e = e & MySP.MxULT(I) & D
                e = e & MySP.MyALL(I) & D
                e = e & MySP.MyULT(I) & D
                e = e & MySP.IsFixedatWall(I) & D
                e = e & MySP.IsFixedatEnd(I) & D
                e = e & MySP.IsActive(I) & D
                e = e & MySP.Fx(I) & D
                ' FxST and FxEND may be absent or shorter than Fx. Both values are built in st
                ' before anything is appended, so a failure adds no half entry. The fallback
                ' writes Fx twice, keeping two fields in this position.
                Try
                    st = MySP.FxST(I) & D
                    st = st & MySP.FxEND(I) & D
                    e = e & st
                Catch ex As Exception
                    e = e & MySP.Fx(I) & D
                    e = e & MySP.Fx(I) & D
                End Try
                e = e & MySP.M(I) & D
                e = e & MySP.Flat(I) & D
                e = e & MySP.FS_ULT(I) & D
                e = e & MySP.FS_GEO(I) & D
                ' An empty calculation string is replaced by a single space in the support itself,
                ' not only in the output. This happens whatever the version, so the field between
                ' delimiters is never empty.
                If MySP.CapGEOcalc(I) = "" Then MySP.CapGEOcalc(I) = " "
                If MyVER >= 9.048 Then e = e & MySP.CapGEOcalc(I) & D
                If MySP.CapSTRcalc(I) = "" Then MySP.CapSTRcalc(I) = " "
                If MyVER >= 9.05 Then e = e & MySP.CapSTRcalc(I) & D
                e = e & MySP.Pall(I) & D
                e = e & MySP.Pult(I) & D
                e = e & MySP.PallSTR(I) & D
                e = e & MySP.PallGEO(I) & D
                e = e & MySP.PultSTR(I) & D
                e = e & MySP.PultGEO(I) & D
                e = e & MySP.ResultsExist(I) & D
                ' The StressCheck values fill the RAT, RATGEO and RATSTR columns named in the
                ' header.
                e = e & MySP.StressCheck(I) & D
                e = e & MySP.StressCheckGEO(I) & D
                e = e & MySP.StressCheckSTR(I) & D
                e = e & MySP.wL(I) & D
                e = e & MySP.ML(I) & D
                e = e & MySP.MR(I) & D
                e = e & MySP.MCFactored(I) & D
                e = e & MySP.MLfactored(I) & D
                e = e & MySP.MRfactored(I) & D
                e = e & MySP.MxULTtop(I) & D
                e = e & MySP.VL(I) & D
                e = e & MySP.VR(I) & D
                e = e & MySP.VLfactored(I) & D
                e = e & MySP.VRfactored(I) & D
                e = e & MySP.VultL(I) & D
                e = e & MySP.VultR(I) & vbCrLf

            Next I
            ' After the stage rows comes one names row and one values row. Together they hold the
            ' support's maximum ratios, local and global, and its reaction extremes.
            e = e & "RATMax" & D
            e = e & "RATMaxGEO" & D
            e = e & "RATMaxSTR" & D
            e = e & "RATMaxGlobal" & D
            e = e & "RATMaxGEOGlobal" & D
            e = e & "RATMaxSTRGlobal" & D
            e = e & "Rmax" & D
            e = e & "Rmin" & D
            e = e & "RmaxGlobal" & D
            e = e & "RminGlobal" & vbCrLf
            e = e & MySP.StressCheckMax & D
            e = e & MySP.StressCheckMaxGEO & D
            e = e & MySP.StressCheckMaxSTR & D
            e = e & MySP.StressCheckMaxGlobal & D
            e = e & MySP.StressCheckMaxGEOGlobal & D
            e = e & MySP.StressCheckMaxSTRGlobal & D
            e = e & MySP.Rmax & D
            e = e & MySP.Rmin & D
            e = e & MySP.RmaxGlobal & D
            e = e & MySP.RminGlobal & vbCrLf

        Catch ex As Exception
            ' The -1 stands where the stage upper bound would be, matching the -1 that
            ' WriteSupportResults writes when there are no supports.
            n = -1
            e = e.Substring(0, count)
            e = e & n & vbCrLf
            e = e & "* results for this wall do not exist." & vbCrLf
        End Try
        Exit Sub
    End Sub

    End Class
End Module
