Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Module ModMain
    Public Sub WallUnbraced(ByVal MyN As Integer, ByRef MyW As Wall, ByRef MyST As Stage, ByRef MySP() As Support, ByRef LuX() As Double, ByRef Lb() As Double, ByRef LuY() As Double, ByRef LbBasic As Double, ByRef Windex As Integer)
        'Target : to obtain Lux, Lb, and Luy for MyW
        'Currently Lb= Luy is a function of MyW.LX at each segment and is not sensitive to MyW.PointConnect
        '   in cases where wall has moment connections or may be unbraced
        Dim iDX As Integer = -1
        Dim NDX() As Integer
        Dim iSUP() As Integer

        Dim TotalNumberOfPoints As Integer
        TotalNumberOfPoints = MyW.Nd
        ReDim LuX(TotalNumberOfPoints)
        ReDim Lb(TotalNumberOfPoints)
        ReDim LuY(TotalNumberOfPoints)
        Dim I As Integer, J As Integer, ll As Integer
        Dim K As Integer
        Dim Ypos As Double
        '
        'segmented ldeform
        '
        Dim LatDeform1 As Double = 0.0# ' SubGrade Unbraced length value below excavation
        Select Case MyW.WallType
            Case WallTypeEnum.ConcreteSection, WallTypeEnum.VariableCopingBeam, WallTypeEnum.Steel, WallTypeEnum.DiaphragmWall
                If (MyW.UseReinforcement) Then
                    'automatic reinformcent is adjusting for L value so don't need to addmore L
                Else
                    ' e.g. W 0.6 and LxUnbraced_Subgrade 2 give 1.2 extra length. It stays 0 for
                    ' wall types not listed and when reinforcement is used.
                    LatDeform1 = MyW.W * MyW.LxUnbraced_Subgrade
                End If
            Case WallTypeEnum.ConcreteWall
                LatDeform1 = MyW.W * MyW.LxUnbraced_Subgrade
        End Select
        'Build Array of Support Index that is at This Wall - 20141222
        Try
            For I = 0 To MySP.GetUpperBound(0)
                If MySP(I).IsActive(MyN) Then
                    ' A support is taken when either its start or its end wall index matches this
                    ' wall.
                    If Not MySP(I).WallIndex = Windex And Not MySP(I).WallIndexEnd = Windex Then
                        Continue For
                    End If
                    iDX = iDX + 1
                    ReDim Preserve NDX(iDX)
                    ReDim Preserve iSUP(iDX)
                    NDX(iDX) = Find_iAtEL(MyW, MySP(I).Z)
                    iSUP(iDX) = I
                End If
            Next I
        Catch
            ' Any failure while collecting supports, such as a missing support array, falls back
            ' to the cantilever case.
            iDX = -1
        End Try
        '
        'Cantilever walls
        '
        Try
            If iDX < 0 Then
                J = MyST.SurfaceL.GetUpperBound(0)
                ' Excavation level is the lower of the last left surface point and the first right
                ' surface point.
                Ypos = Math.Min(MyST.SurfaceL(J).Y, MyST.SurfaceR(0).Y)
                For I = 0 To MyW.Nd
                    If MyW.EL(I) >= Ypos Then  'above excavation  
                        ' Every point above excavation gets the full height from the top to
                        ' excavation plus the subgrade length, never less than 1.0.
                        LuX(I) = Math.Max(LatDeform1 + MyW.Top - Ypos, 1.0)
                        Lb(I) = LbBasic
                    Else
                        LuX(I) = 1.0
                        Lb(I) = 1
                    End If
                Next
                GoTo SkipLenForBraces
            End If
        Catch
        End Try
        '
        'Wall Braced
        '/////////////////

        'sort value
        For I = 0 To iDX                            'sort values form high (top) to low
            For K = I To iDX
                ' Ascending wall point index, with the support numbers kept in step; lower indices
                ' lie higher on the wall.
                If NDX(I) > NDX(K) Then
                    J = NDX(I)        'swap values
                    ll = iSUP(I)
                    NDX(I) = NDX(K)
                    iSUP(I) = iSUP(K)
                    NDX(K) = J
                    iSUP(K) = ll
                End If
            Next
        Next

        Dim iExcavation As Integer = MyW.iExc(MyN) 'value above the iDX
        For I = 0 To iDX
            ' Supports below the excavation are dropped; if the first one is already below, NDX
            ' becomes empty before the excavation index is appended.
            If NDX(I) > iExcavation Then   'first branch below excavation
                iDX = I - 1
                ReDim Preserve NDX(iDX)
                ReDim Preserve iSUP(iDX)
                Exit For
            End If
        Next I
        iDX = iDX + 1
        ReDim Preserve NDX(iDX)
        ' The excavation point always closes the list, so the last span ends there.
        NDX(iDX) = MyW.iExc(MyN)
        Dim Len1 As Double
        '
        'use program default from surface excavation to reinforcing (!!case 1) 
        '
        J = MyST.SurfaceL.GetUpperBound(0)
        Ypos = Math.Min(MyST.SurfaceL(J).Y, MyST.SurfaceR(0).Y)
        Try
            Len1 = MyW.EL(0) - MyW.EL(NDX(0))
            I = 0
            For J = 0 To MyW.Nd
                If J <= MyW.iExc(MyN) Then
                    'above the excavation
                    LuX(J) = Len1
                    Lb(J) = LbBasic
                    ' Len1 changes only after it is written, so the point at a support still takes
                    ' the span above it.
                    If J > NDX(I) And iDX > 0 Then
                        I = I + 1
                        Len1 = MyW.EL(NDX(I - 1)) - MyW.EL(NDX(I))
                    End If
                    If J >= NDX(iDX) And iDX > 0 Then
                        If J < NDX(iDX - 1) Then
                            Len1 = MyW.EL(NDX(iDX - 1)) - MyW.EL(NDX(iDX)) + LatDeform1
                        End If
                    End If
                    '******
                Else
                    LuX(J) = 1
                    Lb(J) = 1
                End If
            Next J
        Catch
            ' On any failure each point above excavation gets the whole height from EL(0) to the
            ' excavation plus the subgrade length.
            Len1 = LatDeform1 + MyW.EL(0) - MyW.EL(MyW.iExc(MyN))
            For J = 0 To MyW.Nd
                If J <= MyW.iExc(MyN) Then
                    'above the excavation
                    LuX(J) = Len1
                    Lb(J) = LbBasic
                Else
                    LuX(J) = 1
                    Lb(J) = 1
                End If
            Next J
        End Try
SkipLenForBraces:
        For J = 0 To MyW.Nd
            LuY(J) = Lb(J)
        Next J
    End Sub
    Public Sub WallUnbracedLengths(ByVal MyN As Integer, ByRef MyW As Wall, ByRef MyST As Stage, ByRef MySP() As Support, ByRef LuX() As Double, ByRef Lb() As Double, ByRef LuY() As Double, ByRef LbBasic As Double, ByRef LbSubgrade As Double, ByRef Windex As Integer, ByRef ELVX() As Double, ByRef POS() As Double, ByRef TYPE() As Integer, ByRef BCODE() As String, ByRef BETAX() As Double, ByRef BETAY() As Double, ByRef BETAT() As Double, ByRef tempECHO() As String)
        'Target : to obtain Lux, Lb, and Luy for MyW
        '
        'used for .DEX (20181016)
        'Also Lb= Luy is a function of MyW.LX at each segment and is not sensitive to MyW.PointConnect
        '   in cases where wall has moment connections or may be unbraced
        Dim iDX As Integer = -1
        Dim NDX() As Integer
        Dim ELVA() As Double 'Y- EL location for points at end of segment
        Dim iSUP() As Integer
        Dim TotalNumberOfPoints As Integer
        Dim I As Integer, J As Integer, ll As Integer, Ic As Integer, nc As Integer, mc As Integer
        Dim K As Integer
        Dim Ypos As Double
        Dim ItopSEG As Integer
        '
        TotalNumberOfPoints = MyW.Nd
        Dim ytop As Double
        Dim LatDeform1 As Double = 0.0# 'SubGrade Unbraced length value below excavation
        Select Case MyW.WallType
            Case WallTypeEnum.ConcreteSection, WallTypeEnum.VariableCopingBeam, WallTypeEnum.Steel, WallTypeEnum.DiaphragmWall
                If (MyW.UseReinforcement) Then
                    'automatic reinformcent is adjusting for L value so don't need to addmore L
                Else
                    ' e.g. W 0.6 and LxUnbraced_Subgrade 2 give 1.2 extra length. It stays 0 for
                    ' wall types not listed and when reinforcement is used.
                    LatDeform1 = MyW.W * MyW.LxUnbraced_Subgrade
                End If
            Case WallTypeEnum.ConcreteWall
                LatDeform1 = MyW.W * MyW.LxUnbraced_Subgrade
        End Select

        Dim MyECHO As String
        If LatDeform1 > 0.0# Then
            MyECHO = "* Additional unbraced length below excavation considered by user option as: " + vbCrLf
            MyECHO = MyECHO + "*      LxUnbracedAdditional= " & MyW.LxUnbraced_Subgrade & " x Wall Width = " & MyW.LxUnbraced_Subgrade & " x " & Math.Round(MyW.W, 3) & "=  " & Math.Round(LatDeform1, 5) & " " & GeneralInfo.UnitL + vbCrLf
        End If

        Try
            iDX = iDX + 1
            ReDim Preserve NDX(iDX)
            ReDim Preserve ELVA(iDX)
            ReDim Preserve iSUP(iDX)
            ELVA(iDX) = MyW.Top
            NDX(iDX) = -3
            iSUP(iDX) = 0
        Catch
        End Try
        Try
            For I = 0 To MySP.GetUpperBound(0)
                If MySP(I).IsActive(MyN) Then
                    If Not MySP(I).WallIndex = Windex And Not MySP(I).WallIndexEnd = Windex Then
                        Continue For
                    End If
                    iDX = iDX + 1
                    ReDim Preserve NDX(iDX)
                    ReDim Preserve ELVA(iDX)
                    ReDim Preserve iSUP(iDX)
                    ' In this routine the roles are swapped compared with WallUnbraced. iSUP holds
                    ' the wall point index and NDX holds a code: the support number when 0 or
                    ' more, -3 for the top, -1 for the excavation and -2 for the bottom.
                    iSUP(iDX) = Find_iAtEL(MyW, MySP(I).Z)
                    NDX(iDX) = I
                    ELVA(iDX) = MySP(I).Z
                End If
            Next I
        Catch
        End Try
        'is there subgrade availble
        Try
            J = MyST.SurfaceL.GetUpperBound(0)
            Ypos = Math.Min(MyST.SurfaceL(J).Y, MyST.SurfaceR(0).Y)
            ' The excavation point is added only strictly inside the wall; at or beyond the top or
            ' the toe no subgrade break is made.
            If Ypos < MyW.Top And Ypos > MyW.Top - MyW.L Then
                'Subgrade support available due to soil in wall design to use
                iDX = iDX + 1
                ReDim Preserve NDX(iDX)
                ReDim Preserve ELVA(iDX)
                ReDim Preserve iSUP(iDX)
                ELVA(iDX) = Ypos
                NDX(iDX) = -1
                iSUP(iDX) = Find_iAtEL(MyW, Ypos)
            End If
        Catch
        End Try
        Try
            iDX = iDX + 1
            ReDim Preserve NDX(iDX)
            ReDim Preserve ELVA(iDX)
            ReDim Preserve iSUP(iDX)
            ELVA(iDX) = MyW.EL(MyW.EL.GetUpperBound(0))
            NDX(iDX) = -2

            iSUP(iDX) = MyW.Nd
        Catch
        End Try
        ' Top and bottom are normally present by now; these fallbacks run only when the steps
        ' above failed before adding them.
        If iDX < 1 Then  'then is at least 2 values
            'there is no information in the array for top and bottom
            'therefore build this information; so topslope and last slope shows the unbraced length
            If iDX < 0 Then
                'no info is known build
                iDX = 1
                ReDim Preserve NDX(iDX)
                ReDim Preserve ELVA(iDX)
                ReDim Preserve iSUP(iDX)
                'top
                iDX = 0
                ELVA(iDX) = MyW.Top
                NDX(iDX) = -3
                iSUP(iDX) = 0
                'add bottom
                iDX = 1
                ELVA(iDX) = MyW.Top - MyW.L
                NDX(iDX) = -2
                iSUP(iDX) = MyW.Nd
            End If
            If iDX = 0 Then
                'only one value known; must be at the bottom
                If ELVA(0) > (MyW.Top - MyW.L) Then
                    'at bottom number known (not top);assume the top is bottom
                    iDX = 1
                    ReDim Preserve NDX(iDX)
                    ReDim Preserve ELVA(iDX)
                    ReDim Preserve iSUP(iDX)
                    'add bottom
                    ELVA(iDX) = MyW.Top - MyW.L
                    NDX(iDX) = -2
                    iSUP(iDX) = MyW.Nd
                End If
            End If
        End If
        'is top existing
        If MyW.Top < MyW.EL(0) Then
            ' Top lies below the first wall point, so an extra top entry at EL(0) is put ahead of
            ' the list.
            iDX = iDX + 1
            Mod_Math.Array_InsertPoint(iSUP, 0, 0)
            Mod_Math.Array_InsertPoint(NDX, -3, 0)
            Mod_Math.Array_InsertPoint(ELVA, MyW.EL(0), 0)
            Dim NEWtop As Integer = Find_iAtEL(MyW, MyW.Top)
            Dim uBoundCheck As Integer = iSUP.GetUpperBound(0)
            For J = 1 To uBoundCheck
                ' The earlier top marker keeps code -3 but is moved to the wall point found at
                ' MyW.Top.
                If NDX(J) = -3 Then
                    iSUP(J) = NEWtop
                    Exit For
                End If
            Next
        End If
        Dim DL As Double
        For J = 0 To (iDX - 1)
            For K = (J + 1) To iDX
                ' Exchange sort by elevation, highest first, moving the three parallel arrays
                ' together.
                If ELVA(J) < ELVA(K) Then
                    Mod_Math.SwapValues(NDX(J), NDX(K))
                    Mod_Math.SwapValues(iSUP(J), iSUP(K))
                    Mod_Math.SwapValues(ELVA(J), ELVA(K))
                End If
            Next K
        Next J
        'remove common duplicate join points b values
SkipCheckForDuplicatePoints:
        ' Skipped when there are two points or fewer, so two entries at the same elevation stay
        ' and give a zero-length segment.
        If iDX > 1 Then 'only one or less point
            For I = 0 To (iDX - 1)
                For J = (I + 1) To iDX
                    If ELVA(I) = ELVA(J) Then
                        'find which one to remove
                        If NDX(I) < NDX(J) Then
                            mc = I
                        Else
                            mc = J
                        End If
                        Try
                            Mod_Math.Array_RemoveItem(NDX, mc)
                        Catch
                        End Try
                        Try
                            Mod_Math.Array_RemoveItem(iSUP, mc)
                        Catch
                        End Try
                        Try
                            Mod_Math.Array_RemoveItem(ELVA, mc)
                        Catch
                        End Try
                        iDX = ELVA.GetUpperBound(0)
                        ' The arrays have shrunk, so the scan restarts from the beginning rather
                        ' than continuing with shifted indices.
                        GoTo SkipCheckForDuplicatePoints
                    End If
                Next J
            Next I
        End If
        '
        'NEXT MEMORY AND REDUCE k Loop AS NEEDED
        '
        ReDim LuX(iDX)
        ReDim LuY(iDX)
        ReDim Lb(iDX)
        ReDim POS(iDX)
        ReDim TYPE(iDX)
        ReDim ELVX(iDX)
        ReDim BCODE(iDX)
        ReDim BETAX(iDX)
        ReDim BETAY(iDX)
        ReDim BETAT(iDX)
        ReDim tempECHO(iDX)
        'reuse parameters ELVX and POS
        ytop = MyW.Top
        Try
            If MyW.EL(0) > ytop Then
                ytop = MyW.EL(0)
            End If
        Catch
        End Try
        For K = 0 To iDX
            ELVX(K) = ELVA(K)
            ' Depth is measured from the higher of MyW.Top and EL(0).
            POS(K) = ytop - ELVA(K)
            TYPE(K) = NDX(K)
        Next K
        For K = 0 To (iDX - 1)
            ' Entry K holds the segment from point K down to point K+1; the last point has no
            ' segment below it, hence 0.
            LuX(K) = Math.Abs(ELVA(K) - ELVA(K + 1))
            BETAX(K) = 1.0#
        Next
        LuX(iDX) = 0.0
        '
        'determine eays of each point
        '
        If iDX = 1 Then
            ' Single segment: LuX is replaced by the basic or subgrade length chosen by the upper
            ' point, and the lower point copies it.
            K = 0
            If ELVA(K) > Ypos Then
                LuX(K) = LbBasic
                LuY(K) = LbBasic
                Lb(K) = LbBasic
                BCODE(K) = "SUPP"
            Else
                LuX(K) = LbSubgrade
                LuY(K) = LbSubgrade
                Lb(K) = LbSubgrade
                BCODE(K) = "SUPP"
            End If
            LuX(1) = LuX(0)
            LuY(1) = LuY(0)
            Lb(1) = Lb(0)
            BCODE(1) = "SUPP"
        End If

        If iDX > 1 Then
            For K = 0 To (iDX - 1)
                ' A segment counts as above excavation only if its upper end is strictly above
                ' Ypos and its lower end is at or above it.
                If ELVA(K) > Ypos And ELVA(K + 1) >= Ypos Then 'from next increase
                    LuY(K) = LbBasic
                    Lb(K) = LbBasic
                Else
                    LuY(K) = LbSubgrade
                    Lb(K) = LbSubgrade
                End If
                BCODE(K) = "SUPP"
            Next
            K = iDX
            BCODE(K) = "SUPP"
            ' Distance from the last point to the toe at Top - L; zero when the last point is the
            ' bottom itself.
            LuX(K) = ELVA(iDX) - (MyW.Top - MyW.L)
            If ELVA(K) > Ypos Then
                LuY(K) = LbBasic
                Lb(K) = LbBasic
            Else
                LuY(K) = LbSubgrade
                Lb(K) = LbSubgrade
            End If
            'check if TOP segement is FREE = B.C. near top of wall
            K = 0
            ' Only when the top marker survived the duplicate removal is the first segment treated
            ' as a free cantilever end.
            If NDX(K) = -3 Then
                'at top
                BCODE(K) = "FREE"
                '*********
                'apply betax and betay to act as B.C. to cantilever walls
                '*********
                BETAX(K) = 2
                'application of GAMMA=2 near cantelver free end of wall
                'special case last segment base of wall Beta x value
                Try
                    If NDX.GetUpperBound(0) > 0 Then
                        If NDX(K + 1) = -1 And LuX(K) <> 0 Then
                            ' Cantilever down to the excavation: the extra subgrade length scales
                            ' the free-end factor, e.g. LuX 4 and LatDeform1 1 give BetaX = 2 x 5
                            ' / 4 = 2.5.
                            BETAX(K) = 2.0 * (LuX(K) + LatDeform1) / LuX(K)
                            tempECHO(K) = tempECHO(K) & MyECHO
                            tempECHO(K) = tempECHO(K) & "* From top of wall to excavation with cantilever portion with BetaX= 2 x (Lux+ LxBelowExcavation)/Lux= " + vbCrLf
                            tempECHO(K) = tempECHO(K) & "* BetaX= 2 x (" & Math.Round(LuX(K), 3) & " + " & Math.Round(LatDeform1, 3) & ")/" & Math.Round(LuX(K), 3) & " = " & Math.Round(BETAX(K), 3) & vbCrLf
                        Else
                            tempECHO(K) = tempECHO(K) + "* From top of wall to next support cantilever portion with BetaX= 2" + vbCrLf
                        End If
                    End If
                Catch
                    tempECHO(K) = tempECHO(K) + "* From top of wall to next support cantilever portion with BetaX= 2" + vbCrLf
                End Try
            End If
            For K = 1 To (iDX - 1)
                If ELVA(K) <= Ypos Then
                    Try
                        DL = ELVA(K) - ELVA(K + 1)
                        If DL <> 0 Then
                            ' Below excavation the subgrade length is taken relative to the
                            ' segment, e.g. LbSubgrade 2 over a segment 4 long gives 0.5.
                            BETAX(K) = LbSubgrade / DL
                            tempECHO(K) = tempECHO(K) + "* Segment is below excavation grade, BetaX= LbSubgrade/Lsegment = " & Math.Round(LbSubgrade, 3) & "/" & Math.Round(DL, 3) & " = " & BETAX(K) & vbCrLf
                        Else
                            ' A zero-length segment gets a small factor instead of a division by
                            ' zero.
                            BETAX(K) = 0.005
                            tempECHO(K) = tempECHO(K) + "* actual LuX=0, set small BetaX=" & Math.Round(BETAX(K), 3) & vbCrLf
                        End If
                    Catch
                    End Try
                Else
                    'above subgrade within soil 20141211 this may not be needed
                    If NDX(K) >= 0 And NDX(K + 1) = -1 Then
                        'at embedment (top of subgrade not available)
                        If LuX(K) <> 0 And LatDeform1 > 0.0# Then
                            ' Lowest support down to the excavation, e.g. LuX 3 and LatDeform1 0.6
                            ' give BetaX = 3.6 / 3 = 1.2.
                            BETAX(K) = (LuX(K) + LatDeform1) / LuX(K)
                            tempECHO(K) = tempECHO(K) & MyECHO
                            tempECHO(K) = tempECHO(K) & "* From lowest support to excavation with with BetaX= (Lux+ LxBelowExcavation)/Lux= " + vbCrLf
                            tempECHO(K) = tempECHO(K) & "* BetaX= (" & Math.Round(LuX(K), 3) & " + " & Math.Round(LatDeform1, 3) & ")/" & Math.Round(LuX(K), 3) & " = " & Math.Round(BETAX(K), 3) & vbCrLf
                        Else
                            'change nothing
                        End If
                    Else
                        'change nothing
                    End If
                End If
            Next K
            K = iDX 'last one is free end
            BETAX(iDX) = 0.005
            tempECHO(K) = tempECHO(K) & "* LuX= 0, set small BetaX=" & Math.Round(BETAX(K), 3) & vbCrLf
        End If
        For K = 0 To iDX
            'betaT = min. code value
            Try
                If (LuY(K) = LbSubgrade) Then
                    tempECHO(K) = tempECHO(K) & "* Segment below excavation use unbraced LbSubgrade= "
                Else
                    tempECHO(K) = tempECHO(K) & "* Segment above excavation, below wall top use unbaced Lb= "
                End If
                tempECHO(K) = tempECHO(K) & " LuY = Lt = " & Math.Round(LuY(K), 3)

                If LuX(K) <> 0.0# Then
                    ' e.g. LuY 2 over LuX 4 gives BetaY 0.5; BetaT starts equal to BetaY.
                    BETAY(K) = LuY(K) / LuX(K)
                    BETAT(K) = BETAY(K)
                    tempECHO(K) = tempECHO(K) & ", BetaY = LuY/LuX =  " & Math.Round(LuY(K), 3) & "/" & Math.Round(LuX(K), 3) & "= " & Math.Round(BETAY(K), 3) & vbCrLf
                Else
                    ' LuX is zero at the last point, and for every point when the list holds a
                    ' single point.
                    BETAY(K) = 0.005

                    BETAT(K) = BETAY(K)
                    tempECHO(K) = tempECHO(K) & " LuX=0, set small BetaY= " & Math.Round(BETAY(K), 3) & vbCrLf
                End If
                tempECHO(K) = tempECHO(K) + "* Initial BetaT = BetaY however min. code requirements may apply. " + vbCrLf
            Catch ex As Exception
            End Try
        Next K
    End Sub
End Module
