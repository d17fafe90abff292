' Hit-tests a pixel position against the detection paths of drawn design items and keeps each
' item's selection flag in step with the result. Most functions share one pattern: record every
' item's current IsSelected flag, clear them all, then ask each item's DetectPath.IsDetected(MyX,
' MyY) in array order and select the first hit. Each then returns that hit's index, or -1 for
' none. They set the caller's ChangeHasOccured to True when any flag ends up different from
' before, and they never reset it to False, so the caller must initialise it and can pass it
' through several calls. Footings differ: several can be selected at once, they are filtered
' against a section coordinate, and DetectFootingsPixel gathers the selected indices. Groundwater
' checks up to two tables with left and right paths, or a per-stage custom surface.
Option Strict Off
Option Explicit On
Imports Microsoft.Office.Interop
Imports CBIOS4NET
Imports ZedGraph

Partial Module MOD_NewDrawingFunctions

#Region "Detect"

    ''' <summary>
    ''' Returns the index of the first wall whose path contains the point, or -1. There is no outer
    ''' Try here, so an unset MyWall array raises to the caller rather than returning -1.
    ''' </summary>
    Function DetectWallPixels(ByRef DS As DesignSection, ByRef MyX As Integer, ByRef MyY As Integer, ByRef ChangeHasOccured As Boolean) As Integer
        Dim ii As Integer
        Dim UB As Integer = DS.MyWall.GetUpperBound(0)
        DetectWallPixels = -1
        ' The snapshot must be taken before the clearing loop, because clearing destroys the
        ' previous state that the change check at the end compares against.
        Dim WasSelected(UB) As Boolean
        For ii = 0 To UB
            WasSelected(ii) = DS.MyWall(ii).DetectPath.IsSelected
            DS.MyWall(ii).DetectPath.IsSelected = False
        Next
        ' Array order decides overlaps: if walls 1 and 3 both contain the point, the result is 1
        ' and only wall 1 is selected.
        For ii = 0 To UB
            ' A wall whose IsDetected throws is treated as a miss, and scanning continues with the
            ' next wall.
            Try
                If DS.MyWall(ii).DetectPath.IsDetected(MyX, MyY) Then
                    DetectWallPixels = ii
                    DS.MyWall(ii).DetectPath.IsSelected = True
                    Exit For
                End If
            Catch ex As Exception

            End Try
        Next
        ' Worked case: wall 2 was selected and the click hits wall 4, so WasSelected(2) is True
        ' against False now and a change is flagged. A second click on wall 2 leaves every flag
        ' equal and ChangeHasOccured untouched. A click on empty space clears the old selection,
        ' which also counts as a change.
        For ii = 0 To UB
            If Not WasSelected(ii) = DS.MyWall(ii).DetectPath.IsSelected Then
                ChangeHasOccured = True
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Same clear-scan-compare steps as DetectWallPixels, but the whole body sits in a Try, so an
    ''' unset or failing WallElements array returns -1 and leaves ChangeHasOccured as it was.
    ''' </summary>
    Function DetectWallElementPixels(ByRef DS As DesignSection, ByRef MyX As Integer, ByRef MyY As Integer, ByRef ChangeHasOccured As Boolean) As Integer
        Dim ii As Integer
        DetectWallElementPixels = -1
        Try
            Dim UB As Integer = DS.WallElements.GetUpperBound(0)
            Dim WasSelected(UB) As Boolean
            For ii = 0 To UB
                WasSelected(ii) = DS.WallElements(ii).DetectPath.IsSelected
                DS.WallElements(ii).DetectPath.IsSelected = False
            Next
            For ii = 0 To UB
                Try
                    If DS.WallElements(ii).DetectPath.IsDetected(MyX, MyY) Then
                        DetectWallElementPixels = ii
                        DS.WallElements(ii).DetectPath.IsSelected = True
                        Exit For
                    End If
                Catch ex As Exception

                End Try
            Next
            For ii = 0 To UB
                ' One differing entry is enough to report a change, so the loop stops there.
                If Not (WasSelected(ii) = DS.WallElements(ii).DetectPath.IsSelected) Then
                    ChangeHasOccured = True
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Same pattern over the left surface points of a stage. There is no outer Try, so an unset
    ''' SurfaceL array raises to the caller.
    ''' </summary>
    Function DetectStagePointLpixel(ByVal MyST As Stage, ByRef MyX As Integer, ByRef MyY As Integer, ByRef ChangeHasOccured As Boolean) As Integer
        Dim ii As Integer
        Dim UB As Integer = MyST.SurfaceL.GetUpperBound(0)
        DetectStagePointLpixel = -1
        Dim WasSelected(UB) As Boolean
        For ii = 0 To UB
            WasSelected(ii) = MyST.SurfaceL(ii).DetectPath.IsSelected
            MyST.SurfaceL(ii).DetectPath.IsSelected = False
        Next
        For ii = 0 To UB
            Try
                If MyST.SurfaceL(ii).DetectPath.IsDetected(MyX, MyY) Then
                    DetectStagePointLpixel = ii
                    MyST.SurfaceL(ii).DetectPath.IsSelected = True
                    Exit For
                End If
            Catch ex As Exception

            End Try
        Next
        For ii = 0 To UB
            If Not WasSelected(ii) = MyST.SurfaceL(ii).DetectPath.IsSelected Then
                ChangeHasOccured = True
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Right surface points of a stage; unlike the left-side version, it rebuilds the detection
    ''' paths when reading the old flags fails.
    ''' </summary>
    Function DetectStagePointRpixel(ByVal MyST As Stage, ByRef MyX As Integer, ByRef MyY As Integer, ByRef ChangeHasOccured As Boolean) As Integer
        Dim ii As Integer
        Dim UB As Integer = MyST.SurfaceR.GetUpperBound(0)
        DetectStagePointRpixel = -1
        Dim WasSelected(UB) As Boolean
        ' Reading or clearing the flags throws when a point's DetectPath is missing, which sends
        ' control to the rebuild below.
        Try
            For ii = 0 To UB
                WasSelected(ii) = MyST.SurfaceR(ii).DetectPath.IsSelected
                MyST.SurfaceR(ii).DetectPath.IsSelected = False
            Next
        Catch ex As Exception
            ' Every SurfaceR point gets a fresh DetectionPath(nDesignSection, 0, 0, 0), including
            ' points that already had a working path. WasSelected is then read from the new paths,
            ' so any selection held before the failure is not seen by the change check.
            For ii = 0 To UB
                MyST.SurfaceR(ii).DetectPath = New DetectionPath(nDesignSection, 0, 0, 0)
                WasSelected(ii) = MyST.SurfaceR(ii).DetectPath.IsSelected
                MyST.SurfaceR(ii).DetectPath.IsSelected = False
            Next
        End Try
        For ii = 0 To UB
            Try
                If MyST.SurfaceR(ii).DetectPath.IsDetected(MyX, MyY) Then
                    DetectStagePointRpixel = ii
                    MyST.SurfaceR(ii).DetectPath.IsSelected = True
                    Exit For
                End If
            Catch ex As Exception

            End Try
        Next
        For ii = 0 To UB
            If Not WasSelected(ii) = MyST.SurfaceR(ii).DetectPath.IsSelected Then
                ChangeHasOccured = True
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Supports, with the outer Try: an unset or empty-bounded array ends in the catch with -1
    ''' returned.
    ''' </summary>
    Function DetectSupportPixel(ByVal MySP() As Support, ByRef MyX As Integer, ByRef MyY As Integer, ByRef ChangeHasOccured As Boolean) As Integer
        Dim ii, UB As Integer
        DetectSupportPixel = -1
        Try
            UB = MySP.GetUpperBound(0)
            Dim WasSelected(UB) As Boolean
            For ii = 0 To UB
                WasSelected(ii) = MySP(ii).DetectPath.IsSelected
                MySP(ii).DetectPath.IsSelected = False
            Next
            For ii = 0 To UB
                Try
                    If MySP(ii).DetectPath.IsDetected(MyX, MyY) Then
                        DetectSupportPixel = ii
                        MySP(ii).DetectPath.IsSelected = True
                        Exit For
                    End If
                Catch ex As Exception

                End Try
            Next
            For ii = 0 To UB
                If Not (WasSelected(ii) = MySP(ii).DetectPath.IsSelected) Then
                    ChangeHasOccured = True
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Soil nails, using the same steps and failure behaviour as DetectSupportPixel.
    ''' </summary>
    Function DetectSoilNailPixel(ByVal MySP() As MOD_SlopeStabl.SoilNail, ByRef MyX As Integer, ByRef MyY As Integer, ByRef ChangeHasOccured As Boolean) As Integer
        Dim ii, UB As Integer
        DetectSoilNailPixel = -1
        Try
            UB = MySP.GetUpperBound(0)
            Dim WasSelected(UB) As Boolean
            For ii = 0 To UB
                WasSelected(ii) = MySP(ii).DetectPath.IsSelected
                MySP(ii).DetectPath.IsSelected = False
            Next
            For ii = 0 To UB
                Try
                    If MySP(ii).DetectPath.IsDetected(MyX, MyY) Then
                        DetectSoilNailPixel = ii
                        MySP(ii).DetectPath.IsSelected = True
                        Exit For
                    End If
                Catch ex As Exception

                End Try
            Next
            For ii = 0 To UB
                If Not WasSelected(ii) = MySP(ii).DetectPath.IsSelected Then
                    ChangeHasOccured = True
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Soil reinforcement items, using the same steps; a throw after a hit is recorded still
    ''' returns that index.
    ''' </summary>
    Function DetectSoilReinforcementPixel(ByVal MySP() As MOD_SoilReinforcement.SoilReinforcement, ByRef MyX As Integer, ByRef MyY As Integer, ByRef ChangeHasOccured As Boolean) As Integer
        Dim ii, UB As Integer
        DetectSoilReinforcementPixel = -1
        Try
            UB = MySP.GetUpperBound(0)
            Dim WasSelected(UB) As Boolean
            For ii = 0 To UB
                WasSelected(ii) = MySP(ii).DetectPath.IsSelected
                MySP(ii).DetectPath.IsSelected = False
            Next
            For ii = 0 To UB
                Try
                    If MySP(ii).DetectPath.IsDetected(MyX, MyY) Then
                        DetectSoilReinforcementPixel = ii
                        MySP(ii).DetectPath.IsSelected = True
                        Exit For
                    End If
                Catch ex As Exception

                End Try
            Next
            For ii = 0 To UB
                If Not WasSelected(ii) = MySP(ii).DetectPath.IsSelected Then
                    ChangeHasOccured = True
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Soil nail facings, using the same steps; the comparison pass only runs when the snapshot and
    ''' scan complete.
    ''' </summary>
    Function DetectSoilNailFacingPixel(ByVal MySP() As MOD_SlopeStabl.SoilNailFacing, ByRef MyX As Integer, ByRef MyY As Integer, ByRef ChangeHasOccured As Boolean) As Integer
        Dim ii, UB As Integer
        DetectSoilNailFacingPixel = -1
        Try
            UB = MySP.GetUpperBound(0)
            Dim WasSelected(UB) As Boolean
            For ii = 0 To UB
                WasSelected(ii) = MySP(ii).DetectPath.IsSelected
                MySP(ii).DetectPath.IsSelected = False
            Next
            For ii = 0 To UB
                Try
                    If MySP(ii).DetectPath.IsDetected(MyX, MyY) Then
                        DetectSoilNailFacingPixel = ii
                        MySP(ii).DetectPath.IsSelected = True
                        Exit For
                    End If
                Catch ex As Exception

                End Try
            Next
            For ii = 0 To UB
                If Not WasSelected(ii) = MySP(ii).DetectPath.IsSelected Then
                    ChangeHasOccured = True
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Surcharges, using the same steps; the array is taken ByRef, but only the elements' path
    ''' flags are changed.
    ''' </summary>
    Function DetectSurchargePixel(ByRef MySP() As Surcharge, ByRef MyX As Integer, ByRef MyY As Integer, ByRef ChangeHasOccured As Boolean) As Integer
        Dim ii, UB As Integer
        DetectSurchargePixel = -1
        Try
            UB = MySP.GetUpperBound(0)
            Dim WasSelected(UB) As Boolean
            For ii = 0 To UB
                WasSelected(ii) = MySP(ii).DetectPath.IsSelected
                MySP(ii).DetectPath.IsSelected = False
            Next
            For ii = 0 To UB
                Try
                    If MySP(ii).DetectPath.IsDetected(MyX, MyY) Then
                        DetectSurchargePixel = ii
                        MySP(ii).DetectPath.IsSelected = True
                        Exit For
                    End If
                Catch ex As Exception

                End Try
            Next
            For ii = 0 To UB
                If Not WasSelected(ii) = MySP(ii).DetectPath.IsSelected Then
                    ChangeHasOccured = True
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Line loads, using the same first-hit-wins scan over the array.
    ''' </summary>
    Function DetectLineLoadPixel(ByRef MySP() As LineLoad, ByRef MyX As Integer, ByRef MyY As Integer, ByRef ChangeHasOccured As Boolean) As Integer
        Dim ii, UB As Integer
        DetectLineLoadPixel = -1
        Try
            UB = MySP.GetUpperBound(0)
            Dim WasSelected(UB) As Boolean
            For ii = 0 To UB
                WasSelected(ii) = MySP(ii).DetectPath.IsSelected
                MySP(ii).DetectPath.IsSelected = False
            Next
            For ii = 0 To UB
                Try
                    If MySP(ii).DetectPath.IsDetected(MyX, MyY) Then
                        DetectLineLoadPixel = ii
                        MySP(ii).DetectPath.IsSelected = True
                        Exit For
                    End If
                Catch ex As Exception

                End Try
            Next
            For ii = 0 To UB
                If Not WasSelected(ii) = MySP(ii).DetectPath.IsSelected Then
                    ChangeHasOccured = True
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Moment loads, using the same first-hit-wins scan over the array.
    ''' </summary>
    Function DetectMomentLoadPixel(ByRef MySP() As MomentLoad, ByRef MyX As Integer, ByRef MyY As Integer, ByRef ChangeHasOccured As Boolean) As Integer
        Dim ii, UB As Integer
        DetectMomentLoadPixel = -1
        Try
            UB = MySP.GetUpperBound(0)
            Dim WasSelected(UB) As Boolean
            For ii = 0 To UB
                WasSelected(ii) = MySP(ii).DetectPath.IsSelected
                MySP(ii).DetectPath.IsSelected = False
            Next
            For ii = 0 To UB
                Try
                    If MySP(ii).DetectPath.IsDetected(MyX, MyY) Then
                        DetectMomentLoadPixel = ii
                        MySP(ii).DetectPath.IsSelected = True
                        Exit For
                    End If
                Catch ex As Exception

                End Try
            Next
            For ii = 0 To UB
                If Not WasSelected(ii) = MySP(ii).DetectPath.IsSelected Then
                    ChangeHasOccured = True
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Selects every footing hit at the point and appends their indices to FACT. Returns whether
    ''' any footing was hit.
    ''' </summary>
    Function DetectFootingsPixel(ByRef FACT() As Integer, ByRef MyN As Integer, ByRef MyX As Integer, ByRef MyY As Integer, ByRef DS As DesignSection, ByRef ChangeHasOccured As Boolean) As Boolean
        Dim ii, UB As Integer
        Dim FoundFootings As Boolean = False
        Dim FoundOne As Boolean = False
        Dim FactN As Integer = -1
        Dim tempY, tempXR, tempXL As Double
        Try
            ' Works on the shared Footings array rather than a parameter; if that array is unset,
            ' the catch leaves FACT untouched and False is returned.
            UB = Footings.GetUpperBound(0)
            ' SkipOneCheck is True, so overlapping footings are all selected instead of stopping
            ' at the first. The first wall's X is used as the section coordinate that filters
            ' footings.
            FoundOne = DetectFootingPixel(Footings, MyX, MyY, ChangeHasOccured, True, DS.MyWall(0).X)
            If FoundOne Then
                ' Worked case: footings 1 and 3 are selected, so FACT becomes {1, 3} with FactN
                ' ending at 1. Each ReDim Preserve sizes FACT to exactly the hits found so far,
                ' which drops any longer contents FACT held on entry.
                For ii = 0 To UB
                    If Footings(ii).DetectPath.IsSelected = True Then
                        FactN = FactN + 1
                        ReDim Preserve FACT(FactN)
                        FACT(FactN) = ii
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
        If Not FactN < 0 Then
            FoundFootings = True
        End If
        ' The result comes from DetectFootingPixel, not from the FACT collection.
        Return FoundOne
    End Function
    ''' <summary>
    ''' Hit-tests footings, but only those whose band around their y coordinate straddles Ysection.
    ''' With SkipOneCheck True it selects every hit; otherwise it selects only the first. Returns
    ''' True if anything was hit.
    ''' </summary>
    Function DetectFootingPixel(ByRef MySP() As Footing, ByRef MyX As Integer, ByRef MyY As Integer, ByRef ChangeHasOccured As Boolean, ByRef SkipOneCheck As Boolean, ByRef Ysection As Double) As Boolean
        Dim ii, UB As Integer
        Dim FoundIndex As Integer = -1
        Dim FoundFooting As Boolean = False
        Try
            UB = MySP.GetUpperBound(0)
            Dim WasSelected(UB) As Boolean
            Dim tempY, tempXR, ALPHAr As Double
            For ii = 0 To UB
                WasSelected(ii) = MySP(ii).DetectPath.IsSelected
                MySP(ii).DetectPath.IsSelected = False
            Next
            For ii = 0 To UB
                ' THETA is held in degrees and converted to radians for the trigonometry below.
                ALPHAr = MySP(ii).THETA * Math.PI / 180.0
                ' Half-width of the band is 1.5 × (By/2·cos θ + Bx/2·sin θ). For example, THETA 0,
                ' By 2, Bx 4 and y 10 give 1.5 × (1 + 0) = 1.5, so the band is 8.5 to 11.5.
                tempY = MySP(ii).y - (1.5 * (((MySP(ii).By * 0.5) * Math.Cos(ALPHAr)) + (MySP(ii).Bx * 0.5 * Math.Sin(ALPHAr))))
                tempXR = MySP(ii).y + (1.5 * (((MySP(ii).By * 0.5) * Math.Cos(ALPHAr)) + (MySP(ii).Bx * 0.5 * Math.Sin(ALPHAr))))

                ' A footing whose band lies wholly below or wholly above Ysection is skipped. With
                ' the band 8.5 to 11.5, a Ysection of 12 skips it, while exactly 11.5 does not,
                ' because the comparisons are strict.
                If tempY < Ysection And tempXR < Ysection Then Continue For
                If tempY > Ysection And tempXR > Ysection Then Continue For

                Try
                    If MySP(ii).DetectPath.IsDetected(MyX, MyY) Then
                        FoundIndex = ii
                        MySP(ii).DetectPath.IsSelected = True
                        ' When scanning continues, FoundIndex ends as the last hit, but only
                        ' whether it is non-negative is used.
                        If Not SkipOneCheck = True Then Exit For
                    End If
                Catch ex As Exception

                End Try
            Next
            For ii = 0 To UB
                If Not WasSelected(ii) = MySP(ii).DetectPath.IsSelected Then
                    ChangeHasOccured = True
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
        If Not FoundIndex < 0 Then
            FoundFooting = True
        End If
        Return FoundFooting
    End Function
    ''' <summary>
    ''' Tests a single boring rather than an array. On a hit it returns the caller's MyIndex,
    ''' otherwise -1, so the caller's loop over borings decides which index is reported.
    ''' </summary>
    Function DetectBoringPixel(ByRef MySP As Boring, ByRef MyIndex As Integer, ByRef MyX As Integer, ByRef MyY As Integer, ByRef ChangeHasOccured As Boolean) As Integer
        DetectBoringPixel = -1
        Dim ii, UB As Integer
        Try

            ' Only this boring's flag is recorded and changed; other borings are left for their
            ' own calls.
            Dim WasSelected As Boolean = MySP.DetectPath.IsSelected
            Try
                If MySP.DetectPath.IsDetected(MyX, MyY) Then
                    DetectBoringPixel = MyIndex
                    MySP.DetectPath.IsSelected = True
                Else
                    MySP.DetectPath.IsSelected = False
                End If
            Catch ex As Exception
            End Try
            ' The change is judged for this boring alone, so a caller looping over several borings
            ' collects changes across all of them.
            If Not WasSelected = MySP.DetectPath.IsSelected Then ChangeHasOccured = True
        Catch ex As Exception

        End Try
    End Function


    ''' <summary>
    ''' Groundwater hit test for table 0 and, when the array has a second element, table 1. It uses
    ''' either their left and right paths or table 0's custom surface for stage MyN. Returns the
    ''' table index hit, or -1.
    ''' </summary>
    Function DetectWaterPixel(ByRef MySP() As GroundWater, ByRef MyX As Integer, ByRef MyY As Integer, ByRef ChangeHasOccured As Boolean, ByRef MyN As Integer) As Integer
        Dim ii, UB As Integer
        DetectWaterPixel = -1
        ' WasSelected(0) and WasSelected(1) hold table 0's left and right flags; the second
        ' table's flags use the separate variables.
        Dim WasSelected(1) As Boolean
        Dim WasSelectedR2 As Boolean
        Dim WasSelectedL2 As Boolean
        Dim WasSelectedC As Boolean
        Try
            UB = MySP.GetUpperBound(0)
            WasSelected(0) = MySP(0).DetectPathL.IsSelected
            MySP(0).DetectPathL.IsSelected = False
            WasSelected(1) = MySP(0).DetectPathR.IsSelected
            MySP(0).DetectPathR.IsSelected = False
            If UB > 0 Then
                If MySP(1).DetectPathR Is Nothing Then
                    ' A missing right path on the second table is created on demand. It borrows
                    ' DS_Index, Type and StageNo from table 0's left path and passes 1 as the
                    ' third argument.
                    MySP(1).DetectPathR = New DetectionPath(MySP(0).DetectPathL.DS_Index, MySP(0).DetectPathL.Type, 1, MySP(0).DetectPathL.StageNo)
                End If
                WasSelectedR2 = MySP(1).DetectPathR.IsSelected
                MySP(1).DetectPathR.IsSelected = False
                ' The second table's left path is optional; when it is Nothing it is skipped here
                ' and in every later step.
                If MySP(1).DetectPathL Is Nothing Then
                Else
                    WasSelectedL2 = MySP(1).DetectPathL.IsSelected
                    MySP(1).DetectPathL.IsSelected = False
                End If
            End If
            ' Stage MyN picks between the standard left/right paths and table 0's custom surface
            ' for that stage.
            If (MySP(0).UseCustomSurface(MyN) = False) Then
                Try
                    ' No test stops the others, so several paths can end up selected and later
                    ' hits overwrite the result. If table 0's right path and table 1's right path
                    ' both contain the point, the result is 1 and both are selected.
                    If MySP(0).DetectPathL.IsDetected(MyX, MyY) Then
                        DetectWaterPixel = 0
                        MySP(0).DetectPathL.IsSelected = True
                    End If
                    If MySP(0).DetectPathR.IsDetected(MyX, MyY) Then
                        DetectWaterPixel = 0
                        MySP(0).DetectPathR.IsSelected = True
                    End If
                    If UB > 0 Then
                        If MySP(1).DetectPathR.IsDetected(MyX, MyY) Then
                            DetectWaterPixel = 1
                            MySP(1).DetectPathR.IsSelected = True
                        End If
                        If MySP(1).DetectPathL Is Nothing Then
                        Else
                            If MySP(1).DetectPathL.IsDetected(MyX, MyY) Then
                                DetectWaterPixel = 1
                                MySP(1).DetectPathL.IsSelected = True
                            End If
                        End If
                    End If
                Catch ex As Exception

                End Try
            Else
                ' The standard paths were already cleared above, so switching to the custom
                ' surface still reports a change if one of them had been selected.
                Try
                    WasSelectedC = MySP(0).CustomSurface(MyN).DetectPath.IsSelected
                    MySP(0).CustomSurface(MyN).DetectPath.IsSelected = False
                Catch ex As Exception
                End Try
                ' This test is outside the inner Try, so a missing custom surface path falls to
                ' the outer catch.
                If MySP(0).CustomSurface(MyN).DetectPath.IsDetected(MyX, MyY) Then
                    DetectWaterPixel = 0
                    MySP(0).CustomSurface(MyN).DetectPath.IsSelected = True
                Else

                End If
                If Not WasSelectedC = MySP(0).CustomSurface(MyN).DetectPath.IsSelected Then ChangeHasOccured = True
            End If
            ' The nested Else chain stops at the first differing flag, since one is enough to
            ' report a change.
            If Not WasSelected(0) = MySP(0).DetectPathL.IsSelected Then
                ChangeHasOccured = True
            Else
                If Not WasSelected(1) = MySP(0).DetectPathR.IsSelected Then
                    ChangeHasOccured = True
                Else
                    If UB > 0 Then
                        If Not WasSelectedR2 = MySP(1).DetectPathR.IsSelected Then
                            ChangeHasOccured = True
                        Else
                            If MySP(1).DetectPathL IsNot Nothing AndAlso (Not WasSelectedL2 = MySP(1).DetectPathL.IsSelected) Then ChangeHasOccured = True
                        End If
                    Else

                    End If
                End If

            End If


        Catch ex As Exception
            ' On any unhandled failure, table 0's paths are replaced by blank DetectionPath(0, 0,
            ' 0, 0) objects. The return value keeps whatever was set before the failure, and
            ' ChangeHasOccured may be left unset.
            MySP(0).DetectPathL = New DetectionPath(0, 0, 0, 0)
            MySP(0).DetectPathR = New DetectionPath(0, 0, 0, 0)
        End Try
    End Function
    ''' <summary>
    ''' Prescribed loads, using the shared clear-scan-compare steps with the outer Try guarding an
    ''' unset array.
    ''' </summary>
    Function DetectPrescribedLoadsPixel(ByRef MySP() As PrescribedLoad, ByRef MyX As Integer, ByRef MyY As Integer, ByRef ChangeHasOccured As Boolean) As Integer
        Dim ii, UB As Integer
        DetectPrescribedLoadsPixel = -1
        Try
            UB = MySP.GetUpperBound(0)
            Dim WasSelected(UB) As Boolean
            For ii = 0 To UB
                WasSelected(ii) = MySP(ii).DetectPath.IsSelected
                MySP(ii).DetectPath.IsSelected = False
            Next
            For ii = 0 To UB
                Try
                    If MySP(ii).DetectPath.IsDetected(MyX, MyY) Then
                        DetectPrescribedLoadsPixel = ii
                        MySP(ii).DetectPath.IsSelected = True
                        Exit For
                    End If
                Catch ex As Exception

                End Try
            Next
            For ii = 0 To UB
                If Not WasSelected(ii) = MySP(ii).DetectPath.IsSelected Then
                    ChangeHasOccured = True
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Uniform area surcharges, using the shared steps; overlapping areas resolve to the lowest
    ''' index.
    ''' </summary>
    Function DetectUniformAreaPixel(ByRef MySP() As UniformAreaSurcharge, ByRef MyX As Integer, ByRef MyY As Integer, ByRef ChangeHasOccured As Boolean) As Integer
        Dim ii, UB As Integer
        DetectUniformAreaPixel = -1
        Try
            UB = MySP.GetUpperBound(0)
            Dim WasSelected(UB) As Boolean
            For ii = 0 To UB
                WasSelected(ii) = MySP(ii).DetectPath.IsSelected
                MySP(ii).DetectPath.IsSelected = False
            Next
            For ii = 0 To UB
                Try
                    If MySP(ii).DetectPath.IsDetected(MyX, MyY) Then
                        DetectUniformAreaPixel = ii
                        MySP(ii).DetectPath.IsSelected = True
                        Exit For
                    End If
                Catch ex As Exception

                End Try
            Next
            For ii = 0 To UB
                If Not WasSelected(ii) = MySP(ii).DetectPath.IsSelected Then
                    ChangeHasOccured = True
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Point loads, using the shared steps; clicking away from every load clears the previous
    ''' selection and reports it as a change.
    ''' </summary>
    Function DetectPointLoadPixel(ByRef MySP() As PointLoad, ByRef MyX As Integer, ByRef MyY As Integer, ByRef ChangeHasOccured As Boolean) As Integer
        Dim ii, UB As Integer
        DetectPointLoadPixel = -1
        Try
            UB = MySP.GetUpperBound(0)
            Dim WasSelected(UB) As Boolean
            For ii = 0 To UB
                WasSelected(ii) = MySP(ii).DetectPath.IsSelected
                MySP(ii).DetectPath.IsSelected = False
            Next
            For ii = 0 To UB
                Try
                    If MySP(ii).DetectPath.IsDetected(MyX, MyY) Then
                        DetectPointLoadPixel = ii
                        MySP(ii).DetectPath.IsSelected = True
                        Exit For
                    End If
                Catch ex As Exception

                End Try
            Next
            For ii = 0 To UB
                If Not WasSelected(ii) = MySP(ii).DetectPath.IsSelected Then
                    ChangeHasOccured = True
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
    End Function

#End Region
End Module
