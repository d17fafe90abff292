''' <summary>
''' Collects, across every calculated design section, the most critical analysis results, and turns
''' them and several per-stage tables into rows for Windows Forms grids. GlobalResults holds one
''' LocalResult per quantity. ExamineDesignSections resets them, sizes the per-support arrays from
''' the largest support count, then runs every Check method on each section. Each Check method feeds
''' values into LocalResult.CheckResult, which keeps the running minimum, maximum and largest
''' absolute value with the section, stage, wall and item indexes behind them. The PassXToString
''' methods read these back through PassControlledToLineArray into a six-slot string matrix, and the
''' PassXToGrid methods copy each matrix row into a grid, slot 0 becoming the row header.
''' </summary>
Module MOD_GlobalResults
    ''' <summary>
    ''' Module-wide instance on which the examine and grid methods can be called; its envelopes
    ''' persist between calls until Reset or ExamineDesignSections clears them.
    ''' </summary>
    Public GlobalResultSummary As New GlobalResults
    ''' <summary>
    ''' Each LocalResult field accumulates one quantity over all examined sections. The Type given
    ''' at construction is only a starting value, since most Check methods assign Type again before
    ''' accumulating.
    ''' </summary>
    Public Class GlobalResults
        ''' <summary>
        ''' Moment envelopes: whole-wall values, per-length values (the Line variant, divided by a
        ''' wall S), utilisation checks and capacities; the V fields below mirror them for shear.
        ''' </summary>
        Public Mresults, MresultsLine, McheckResults, Mcap As LocalResult
        Public Vresults, VresultsLine, VcheckResults, Vcap As LocalResult
        Public Paxial As LocalResult
        ''' <summary>
        ''' DX receives wall displacements and DZ surface settlements; after Reset both carry the
        ''' displacement unit UnitD.
        ''' </summary>
        Public DX, DZ As LocalResult
        ''' <summary>
        ''' Envelopes taken over every support of every section, with reactions in force or force
        ''' per length and the CHK, GEO and STR variants holding check values read back through
        ''' their maximum column.
        ''' </summary>
        Public SupportR, SupportRL, SupportCHK, SupportCAPgeoSTR, SupportCAPstrSTR As LocalResult
        Public WaleCHK As LocalResult
        ''' <summary>
        ''' One LocalResult per support position, indexed by the support's array index in its
        ''' section. ResetIndividualSupportResults sizes them; they are Nothing when no section has
        ''' supports, so readers guard access with Try or run only after a row count that proves
        ''' they exist.
        ''' </summary>
        Public ISupportR(), ISupportRL(), ISupportCHK(), ISupportCAPgeoSTR(), ISupportCAPstrSTR() As LocalResult
        ''' <summary>
        ''' Stability factors and the required embedment; each is filled from stage-level flags, so
        ''' only checks that some stage actually computed become active.
        ''' </summary>
        Public ToeFSpas, ToeFSrot, ToeFSLength, ToeFSpasMob, ToeLreq, FSbasal, SlopeFS As LocalResult
        Public NailR, NailCHK, NailCAPgeoSTR, NailCAPstrSTR As LocalResult
        Public HYD_FS As LocalResult
        ''' <summary>
        ''' Sized to the upper bound of the section array in ExamineDesignSections and set by
        ''' ExamineDesignSection, so entry n refers to DS(n) of the array passed there.
        ''' </summary>
        Public DS_Included() As Boolean   'vector of DS for which results are included or not (Calculated flags)

        ''' <summary>
        ''' Type codes passed here: 0 tracks minimum, maximum and absolute value, 1 only the
        ''' maximum, -1 only the minimum, as implemented in CheckResult. The names are English
        ''' defaults that Reset_Result_language overwrites for most fields; units stay unset until
        ''' Reset runs.
        ''' </summary>
        Public Sub New()
            Mresults = New LocalResult(0, "Wall Moment")
            MresultsLine = New LocalResult(0, "Wall Moment")
            McheckResults = New LocalResult(1, "Wall Moment Check")
            Mcap = New LocalResult(0, "Wall Moment Capacity")

            Vresults = New LocalResult(0, "Wall Shear")
            VresultsLine = New LocalResult(0, "Wall Shear")
            VcheckResults = New LocalResult(1, "Wall Shear Check")
            Vcap = New LocalResult(0, "Wall Shear Capacity")

            Paxial = New LocalResult(0, "Wall Axial Load")

            DX = New LocalResult(0, "Wall Displacements")
            DZ = New LocalResult(0, "Surface Settlements")

            SupportR = New LocalResult(0, "Support Reaction")
            SupportRL = New LocalResult(0, "Support Reaction")
            SupportCHK = New LocalResult(0, "Support Check")
            SupportCAPgeoSTR = New LocalResult(0, "Support Check GEO")
            SupportCAPstrSTR = New LocalResult(0, "Support Check STR")

            WaleCHK = New LocalResult(0, "Wale beam check")

            ' Stability factors start as minimum-type results; the grids read them back through
            ' the minimum column, so the lowest factor across sections is what gets displayed.
            ToeFSpas = New LocalResult(-1, "Toe FS Passive (Classic)")
            ToeFSrot = New LocalResult(-1, "Toe FS Rotation (Classic)")
            ToeFSLength = New LocalResult(-1, "Toe FS Length (Classic)")
            ToeFSpasMob = New LocalResult(-1, "Toe FS Passive Mob (Paratie)")
            ' ToeLreq is the only stability entry of maximum type; it gets the length unit UnitL
            ' in Reset and is read back through the maximum column.
            ToeLreq = New LocalResult(1, "FS 1.0 Req. Embed (Classic)")
            FSbasal = New LocalResult(-1, "Basal FS (Classic)")
            SlopeFS = New LocalResult(-1, "Slope Stability FS")

            NailR = New LocalResult(0, "Nail force")
            NailCHK = New LocalResult(0, "Nail Check")
            NailCAPgeoSTR = New LocalResult(0, "Nail Check GEO")
            NailCAPstrSTR = New LocalResult(0, "Nail Check STR")

            HYD_FS = New LocalResult(0, "Hydraulic Heave FS")

        End Sub
        ''' <summary>
        ''' Works on the R argument, not on this instance. Each one-argument ResetResults call
        ''' clears IsActive, zeroes MinVal, MaxVal and MaxABS, sets every index to -1 and stores the
        ''' unit label. Results that track a minimum then receive a large MinVal, because
        ''' CheckResult replaces the minimum only when a new value is &lt;= the stored one. The
        ''' method ends by reapplying the language-dependent names.
        ''' </summary>
        Public Sub Reset(ByRef R As GlobalResults, ByRef MyI As ProjectInformation)
            '*********************
            'Wall and support results
            '*********************
            R.Mresults.ResetResults(MyI.UnitM)
            ' Line variants and capacities get a compound per-length unit such as "UnitM/UnitL";
            ' checks and safety factors get an empty unit, which PassControlledToLineArray leaves
            ' out of the row label.
            R.MresultsLine.ResetResults(MyI.UnitM & "/" & MyI.UnitL)
            R.McheckResults.ResetResults("")
            R.Mcap.ResetResults(MyI.UnitM & "/" & MyI.UnitL)
            ' With the default MinVal of 0 no positive capacity could ever be recorded; from
            ' 1E+25, a first capacity of 350 satisfies 350 <= 1E+25 and becomes the minimum.
            R.Mcap.MinVal = 1.0E+25
            R.Vresults.ResetResults(MyI.UnitF)
            R.VresultsLine.ResetResults(MyI.UnitF & "/" & MyI.UnitL)
            R.VcheckResults.ResetResults("")
            R.Vcap.ResetResults(MyI.UnitF & "/" & MyI.UnitL)
            R.Vcap.MinVal = 1.0E+25
            R.Paxial.ResetResults(MyI.UnitF & "/" & MyI.UnitL)
            R.DX.ResetResults(MyI.UnitD)
            R.DZ.ResetResults(MyI.UnitD)
            R.SupportR.ResetResults(MyI.UnitF)
            R.SupportRL.ResetResults(MyI.UnitF & "/" & MyI.UnitL)
            R.SupportCHK.ResetResults("")
            R.SupportCAPgeoSTR.ResetResults("")
            R.SupportCAPstrSTR.ResetResults("")
            ' Support checks are set to Type 1 by their Check methods, which skips the minimum
            ' branch, so after examination these MinVal fields still hold 1000000.
            R.SupportCHK.MinVal = 1000000.0
            R.SupportCAPgeoSTR.MinVal = 1000000.0
            R.SupportCAPstrSTR.MinVal = 1000000.0
            R.WaleCHK.ResetResults("")
            R.WaleCHK.MinVal = 1000000.0

            '*****************************************
            'Stability results
            '*****************************************

            'Safety factors
            R.ToeFSpas.ResetResults("")
            R.ToeFSrot.ResetResults("")
            R.ToeFSLength.ResetResults("")
            R.ToeFSpasMob.ResetResults("")
            R.ToeLreq.ResetResults(MyI.UnitL)

            ' A first factor of 1.4 satisfies 1.4 <= 1000000 and replaces the sentinel; a factor
            ' above 1000000 would leave the sentinel and its -1 indexes in place.
            R.ToeFSpas.MinVal = 1000000.0
            R.ToeFSrot.MinVal = 1000000.0
            R.ToeFSpasMob.MinVal = 1000000.0
            R.ToeFSLength.MinVal = 1000000.0

            ' While inactive, a result is ignored by CheckResult and produces no summary row; the
            ' Check methods activate it only when a stage reports that factor.
            R.ToeFSpas.IsActive = False
            R.ToeFSrot.IsActive = False
            R.ToeFSpasMob.IsActive = False

            R.FSbasal.ResetResults("")
            R.FSbasal.MinVal = 1000000.0
            R.FSbasal.IsActive = False

            R.SlopeFS.ResetResults("")
            R.SlopeFS.MinVal = 1000000.0
            R.SlopeFS.IsActive = False

            R.HYD_FS.ResetResults("")
            ' Hydraulic heave uses a smaller sentinel: a factor of 2.5 replaces 1000, but any
            ' factor above 1000 keeps MinVal at 1000 with section index -1.
            R.HYD_FS.MinVal = 1000.0

            ' Nail force carries the force unit; the three nail checks start their minima at
            ' 1000000 like the support checks.
            R.NailR.ResetResults(MyI.UnitF)
            R.NailCHK.ResetResults("")
            R.NailCAPgeoSTR.ResetResults("")
            R.NailCAPstrSTR.ResetResults("")
            R.NailCHK.MinVal = 1000000.0
            R.NailCAPgeoSTR.MinVal = 1000000.0
            R.NailCAPstrSTR.MinVal = 1000000.0

            ' Reapplies names for the current LangNumber; the individual-support entries are
            ' relabelled too when their arrays exist.
            R.Reset_Result_language(R)

        End Sub

        ''' <summary>
        ''' Entry point for building all envelopes. Order matters: Reset clears the scalar results;
        ''' the first loop finds the largest support upper bound over all sections; the per-support
        ''' arrays are created at that size; names are reapplied so the new entries get language
        ''' labels; finally each section is examined. The arrays must exist before the section loop
        ''' because the CheckISupport methods index them directly by support number.
        ''' </summary>
        Public Sub ExamineDesignSections(ByRef R As GlobalResults, ByRef DS() As DesignSection, ByRef GI As ProjectInformation)
            R.Reset(R, GI)
            'Initialize DS_Included
            Dim idsIMAX, idsI, MyInd As Integer
            ' DS must be an allocated array here, since this call sits outside any Try; an empty
            ' array gives bound -1, so the loops do not run.
            idsIMAX = DS.GetUpperBound(0)
            ReDim R.DS_Included(idsIMAX)
            Dim MyIMAXSP, SupportIMAX As Integer
            MyIMAXSP = -1
            For idsI = 0 To idsIMAX
                ' A section whose Supports array is Nothing throws and counts as -1. Example:
                ' upper bounds 2, -1 and 4 give MyIMAXSP = 4, so five entries are created in each
                ' per-support array.
                Try
                    SupportIMAX = DS(idsI).Supports.GetUpperBound(0)
                Catch ex As Exception
                    SupportIMAX = -1
                End Try
                MyIMAXSP = Math.Max(SupportIMAX, MyIMAXSP)
            Next idsI
            Try
                ResetIndividualSupportResults(R, MyIMAXSP)
            Catch ex As Exception
            End Try
            R.Reset_Result_language(R)
            For idsI = 0 To idsIMAX
                ' Each section has its own Try, so an exception escaping one section's examination
                ' ends only that section's remaining checks while later sections still contribute.
                Try
                    ExamineDesignSection(R, DS(idsI), idsI)
                Catch ex As Exception
                End Try
            Next idsI

        End Sub

        ''' <summary>
        ''' Marks section nDS as included or not and, when it is calculated, offers its results to
        ''' every envelope in turn. Each Check method writes mainly to its own LocalResult; the
        ''' CheckISupport group additionally needs the arrays created by
        ''' ResetIndividualSupportResults.
        ''' </summary>
        Public Sub ExamineDesignSection(ByRef R As GlobalResults, ByRef D As DesignSection, ByRef nDS As Integer)
            ' An uncalculated section is flagged False and leaves at once, so whatever values it
            ' holds never enter the envelopes.
            If D.IsCalculated Then
                R.DS_Included(nDS) = True
            Else
                R.DS_Included(nDS) = False
                Exit Sub
            End If
            'Wall results
            CheckWallMoment(R, D, nDS)
            CheckWallMomentLine(R, D, nDS)
            CheckWallMomentCap(R, D, nDS)
            CheckWallMomentCheck(R, D, nDS)
            CheckWallShear(R, D, nDS)
            CheckWallShearLine(R, D, nDS)
            CheckWallShearCap(R, D, nDS)
            CheckWallShearCheck(R, D, nDS)

            CheckWallDisplacements(R, D, nDS)
            CheckSettlements(R, D, nDS)

            'Stability results
            CheckToeFSpas(R, D, nDS)
            CheckToeFSrot(R, D, nDS)
            CheckToeFSlength(R, D, nDS)
            CheckToeFSpasMob(R, D, nDS)
            CheckToeLreq(R, D, nDS)
            CheckFSbasal(R, D, nDS)
            CheckSlopeFS(R, D, nDS)

            'Support checks
            CheckSupportR(R, D, nDS)
            CheckSupportRL(R, D, nDS)
            CheckSupportCHK(R, D, nDS)
            CheckSupportCapGEOstr(R, D, nDS)
            CheckSupportCapSTRstr(R, D, nDS)

            'Checks for individual supports
            CheckISupportR(R, D, nDS)
            CheckISupportRL(R, D, nDS)
            CheckISupportCHK(R, D, nDS)
            CheckISupportCapGEOstr(R, D, nDS)
            CheckISupportCapSTRstr(R, D, nDS)

            CheckWaleBeamsCHK(R, D, nDS)
            CheckHydFS(R, D, nDS)

            'Soil Nail Check
            CheckSoilnailsR(R, D, nDS)
            CheckSoilnailsCHK(R, D, nDS)
            CheckSoilnailsCapGEOstr(R, D, nDS)
            CheckSoilnailsCapSTRstr(R, D, nDS)

        End Sub

        ''' <summary>
        ''' nSP is the largest support upper bound, not a count: nSP = 2 creates three entries per
        ''' array, labelled "1 Support Reaction", "2 …" and "3 …". ExamineDesignSections then calls
        ''' Reset_Result_language, which replaces these numbered labels with unnumbered ones. Every
        ''' entry starts inactive, so a position that no section fills produces no row.
        ''' </summary>
        Public Sub ResetIndividualSupportResults(ByRef R As GlobalResults, ByRef nSP As Integer)
            'check on maximum index of supports, where max index=-1 means no support defined
            Try
                If nSP >= 0 Then
                    ReDim R.ISupportR(nSP)
                    ReDim R.ISupportRL(nSP)
                    ReDim R.ISupportCHK(nSP)
                    ReDim R.ISupportCAPgeoSTR(nSP)
                    ReDim R.ISupportCAPstrSTR(nSP)
                    Dim nI, nIMAX As Integer
                    nIMAX = nSP
                    For nI = 0 To nIMAX
                        R.ISupportR(nI) = New LocalResult(0, (nI + 1) & " Support Reaction ")
                        R.ISupportRL(nI) = New LocalResult(0, (nI + 1) & " Support Reaction")
                        R.ISupportCHK(nI) = New LocalResult(0, (nI + 1) & " Support Check")
                        R.ISupportCAPgeoSTR(nI) = New LocalResult(0, (nI + 1) & " Support Check GEO")
                        R.ISupportCAPstrSTR(nI) = New LocalResult(0, (nI + 1) & " Support Check STR")
                        R.ISupportR(nI).IsActive = False
                        R.ISupportRL(nI).IsActive = False
                        R.ISupportCHK(nI).IsActive = False
                        R.ISupportCAPgeoSTR(nI).IsActive = False
                        R.ISupportCAPstrSTR(nI).IsActive = False
                        ' Check entries start their MinVal at 1000000; the CheckISupport check
                        ' methods set Type 1, so these minima are not updated during examination.
                        R.ISupportCHK(nI).MinVal = 1000000.0
                        R.ISupportCAPgeoSTR(nI).MinVal = 1000000.0
                        R.ISupportCAPgeoSTR(nI).MinVal = 1000000.0
                    Next nI
                Else
                    ' With no supports in any section the arrays become Nothing; later
                    ' GetUpperBound calls throw and are caught by their callers, and
                    ' NumberOfSupportResultRows then returns -1.
                    R.ISupportR = Nothing
                    R.ISupportRL = Nothing
                    R.ISupportCHK = Nothing
                    R.ISupportCAPgeoSTR = Nothing
                    R.ISupportCAPstrSTR = Nothing
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Offers each wall's positive and negative peak moments to Mresults. The MyWall pass uses
        ''' the array position as wall index, the WallElements pass uses each element's own
        ''' WallIndex, and separate Try blocks keep a missing WallElements array from discarding the
        ''' MyWall results. Example: MmaxP = 120 and MmaxN = -150 give MaxVal 120, MinVal -150 and
        ''' MaxABS 150, with STindexABS taken from iST_MMaxN.
        ''' </summary>
        Public Sub CheckWallMoment(ByRef R As GlobalResults, ByRef DS As DesignSection, ByVal DS_Index As Integer) 'checks moments of all walls, or of selected wall element for one design section only
            R.Mresults.Type = 0 'max abs value
            Dim Windex, WmaxIMAX As Integer
            Try
                WmaxIMAX = DS.MyWall.GetUpperBound(0)
                For Windex = 0 To WmaxIMAX
                    ' CheckResult ignores inactive results, so the flag is raised inside the loop
                    ' before the first call; otherwise the first wall of the first section would
                    ' be lost.
                    If DS.IsCalculated Then R.Mresults.IsActive = True
                    R.Mresults.CheckResult(R.Mresults, DS.MyWall(Windex).MmaxP, DS.MyWall(Windex).MmaxN, DS_Index, Windex, DS.MyWall(Windex).iMaxP, True, DS.MyWall(Windex).iST_MMaxP, DS.MyWall(Windex).iST_MMaxN, True)
                Next Windex
                ' Reached only when the loop finished; a Nothing MyWall array jumps straight to
                ' the Catch, leaving IsActive as it was.
                R.Mresults.IsActive = True
            Catch ex As Exception
            End Try
            Try
                WmaxIMAX = DS.WallElements.GetUpperBound(0)
                For Windex = 0 To WmaxIMAX
                    If DS.IsCalculated Then R.Mresults.IsActive = True
                    R.Mresults.CheckResult(R.Mresults, DS.WallElements(Windex).MmaxP, DS.WallElements(Windex).MmaxN, DS_Index, DS.WallElements(Windex).WallIndex, DS.WallElements(Windex).iMaxP, True, DS.WallElements(Windex).iST_MMaxP, DS.WallElements(Windex).iST_MMaxN, True)
                Next Windex
                R.Mresults.IsActive = True
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Per-length moment envelope. The MyWall pass divides the overall peaks by the wall's S,
        ''' so MmaxP = 300 with S = 2.5 offers 120. The element pass walks every stage in which the
        ''' element is active and divides that stage's MmaxST and MminST by the S of the section the
        ''' element uses at that stage, passing the stage for both extremes. An S of 0 gives an
        ''' infinite Double rather than an exception.
        ''' </summary>
        Public Sub CheckWallMomentLine(ByRef R As GlobalResults, ByRef DS As DesignSection, ByVal DS_Index As Integer) 'checks moments of all walls, or of selected wall element for one design section only
            R.MresultsLine.Type = 0 'max abs value
            Dim Windex, WmaxIMAX As Integer
            Dim MyS As Double
            Try
                WmaxIMAX = DS.MyWall.GetUpperBound(0)
                For Windex = 0 To WmaxIMAX
                    MyS = DS.MyWall(Windex).S
                    If DS.IsCalculated Then R.MresultsLine.IsActive = True
                    R.MresultsLine.CheckResult(R.MresultsLine, DS.MyWall(Windex).MmaxP / MyS, DS.MyWall(Windex).MmaxN / MyS, DS_Index, Windex, DS.MyWall(Windex).iMaxP, True, DS.MyWall(Windex).iST_MMaxP, DS.MyWall(Windex).iST_MMaxN, True)
                Next Windex
                R.MresultsLine.IsActive = True
            Catch ex As Exception
            End Try
            Dim nST, SNmaxIMAX, Sindex As Integer
            ' This pass never sets IsActive, so it records values only when the MyWall pass, here
            ' or in an earlier section, has already activated MresultsLine.
            Try
                SNmaxIMAX = DS.Stages.GetUpperBound(0)
                WmaxIMAX = DS.WallElements.GetUpperBound(0)
                For Windex = 0 To WmaxIMAX
                    For nST = 0 To SNmaxIMAX
                        If DS.WallElements(Windex).IsActive(nST) Then
                            ' WallSections is a global table indexed by the section property that
                            ' the element uses at stage nST.
                            MyS = WallSections(DS.WallElements(Windex).WallProperty(nST)).S
                            R.MresultsLine.CheckResult(R.MresultsLine, DS.WallElements(Windex).MmaxST(nST) / MyS, DS.WallElements(Windex).MminST(nST) / MyS, DS_Index, DS.WallElements(Windex).WallIndex, DS.WallElements(Windex).iMaxP, True, nST, nST, True)
                        End If
                    Next nST
                Next Windex
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Minimum moment capacity per length. Type is -1 and 0.0 is passed as ValMax, so only the
        ''' minimum branch runs; both the right and left critical capacities are offered so the
        ''' smaller survives. Example: McapCritR = 500 and McapCritL = 400 with S = 2 offer 250 and
        ''' 200, leaving MinVal 200 unless another wall or section has less.
        ''' </summary>
        Public Sub CheckWallMomentCap(ByRef R As GlobalResults, ByRef DS As DesignSection, ByVal DS_Index As Integer) 'checks moment capacities of all walls, or of selected wall element for one design section only
            R.Mcap.Type = -1 'min value
            Dim Windex, WmaxIMAX As Integer
            Dim MyS As Double
            Try
                WmaxIMAX = DS.MyWall.GetUpperBound(0)
                For Windex = 0 To WmaxIMAX
                    If DS.IsCalculated Then R.Mcap.IsActive = True
                    R.Mcap.CheckResult(R.Mcap, 0.0, DS.MyWall(Windex).McapCritR / DS.MyWall(Windex).S, DS_Index, Windex, DS.MyWall(Windex).i_STRmaxM, False, DS.MyWall(Windex).iST_STRmaxM, DS.MyWall(Windex).iST_STRmaxM, True)
                    R.Mcap.CheckResult(R.Mcap, 0.0, DS.MyWall(Windex).McapCritL / DS.MyWall(Windex).S, DS_Index, Windex, DS.MyWall(Windex).i_STRmaxM, False, DS.MyWall(Windex).iST_STRmaxM, DS.MyWall(Windex).iST_STRmaxM, True)
                Next Windex
                R.Mcap.IsActive = True
            Catch ex As Exception
            End Try
            Dim nST, SNmaxIMAX, Sindex As Integer
            Dim S As Double
            Dim nP As Integer
            Try
                SNmaxIMAX = DS.Stages.GetUpperBound(0)
                WmaxIMAX = DS.WallElements.GetUpperBound(0)
                For Windex = 0 To WmaxIMAX
                    If DS.IsCalculated Then R.Mcap.IsActive = True
                    ' Searches for any stage in which the element is active; GoTo PROCEED leaves
                    ' at the first one, while an element active in no stage reaches Continue For
                    ' and is skipped.
                    For nST = 0 To SNmaxIMAX
                        If DS.WallElements(Windex).IsActive(nST) Then GoTo PROCEED
                    Next nST
                    Continue For
PROCEED:
                    ' S comes only from the section used at the stage recorded as governing the
                    ' moment check, iST_STRmaxM, not from each stage.
                    nP = DS.WallElements(Windex).WallProperty(DS.WallElements(Windex).iST_STRmaxM)
                    S = WallSections(nP).S
                    R.Mcap.CheckResult(R.Mcap, 0.0, DS.WallElements(Windex).McapCritR / S, DS_Index, DS.WallElements(Windex).WallIndex, DS.WallElements(Windex).i_STRmaxM, False, DS.WallElements(Windex).iST_STRmaxM, DS.WallElements(Windex).iST_STRmaxM, True)
                    R.Mcap.CheckResult(R.Mcap, 0.0, DS.WallElements(Windex).McapCritL / S, DS_Index, DS.WallElements(Windex).WallIndex, DS.WallElements(Windex).i_STRmaxM, False, DS.WallElements(Windex).iST_STRmaxM, DS.WallElements(Windex).iST_STRmaxM, True)
                Next Windex
                R.Mcap.IsActive = True
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Highest moment utilisation. Type 1 updates only the maximum, but CheckABS is True, so
        ''' MaxABS also follows |STRmaxM|; IncludeMinInABS is False because 0.0 is passed as ValMin.
        ''' Example: ratios 0.8 and 1.1 from two walls leave MaxVal 1.1 with that wall's section,
        ''' stage and item indexes.
        ''' </summary>
        Public Sub CheckWallMomentCheck(ByRef R As GlobalResults, ByRef DS As DesignSection, ByVal DS_Index As Integer) 'checks moment checks of all walls, or of selected wall element for one design section only
            R.McheckResults.Type = 1 'max value
            Dim Windex, WmaxIMAX As Integer
            Try
                WmaxIMAX = DS.MyWall.GetUpperBound(0)
                For Windex = 0 To WmaxIMAX
                    If DS.IsCalculated Then R.McheckResults.IsActive = True
                    R.McheckResults.CheckResult(R.McheckResults, DS.MyWall(Windex).STRmaxM, 0.0, DS_Index, Windex, DS.MyWall(Windex).i_STRmaxM, True, DS.MyWall(Windex).iST_STRmaxM, DS.MyWall(Windex).iST_STRmaxM, False)
                Next Windex
                R.McheckResults.IsActive = True
            Catch ex As Exception
            End Try
            Try
                WmaxIMAX = DS.WallElements.GetUpperBound(0)
                For Windex = 0 To WmaxIMAX
                    If DS.IsCalculated Then R.McheckResults.IsActive = True
                    R.McheckResults.CheckResult(R.McheckResults, DS.WallElements(Windex).STRmaxM, 0.0, DS_Index, DS.WallElements(Windex).WallIndex, DS.WallElements(Windex).i_STRmaxM, True, DS.WallElements(Windex).iST_STRmaxM, DS.WallElements(Windex).iST_STRmaxM, False)
                Next Windex
                R.McheckResults.IsActive = True
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Shear envelope built like CheckWallMoment, except that both extremes carry the stage
        ''' iST_STRmaxV and the item i_STRmaxV of the shear check instead of stages of their own.
        ''' </summary>
        Public Sub CheckWallShear(ByRef R As GlobalResults, ByRef DS As DesignSection, ByVal DS_Index As Integer) 'checks shears of all walls, or of selected wall element for one design section only
            R.Vresults.Type = 0 'max abs value
            Dim Windex, WmaxIMAX As Integer
            Try
                WmaxIMAX = DS.MyWall.GetUpperBound(0)
                For Windex = 0 To WmaxIMAX
                    If DS.IsCalculated Then R.Vresults.IsActive = True
                    R.Vresults.CheckResult(R.Vresults, DS.MyWall(Windex).VmaxP, DS.MyWall(Windex).VmaxN, DS_Index, Windex, DS.MyWall(Windex).i_STRmaxV, True, DS.MyWall(Windex).iST_STRmaxV, DS.MyWall(Windex).iST_STRmaxV, True)
                Next Windex
                R.Vresults.IsActive = True
            Catch ex As Exception
            End Try
            Try
                WmaxIMAX = DS.WallElements.GetUpperBound(0)
                For Windex = 0 To WmaxIMAX
                    If DS.IsCalculated Then R.Vresults.IsActive = True
                    R.Vresults.CheckResult(R.Vresults, DS.WallElements(Windex).VmaxP, DS.WallElements(Windex).VmaxN, DS_Index, DS.WallElements(Windex).WallIndex, DS.WallElements(Windex).i_STRmaxV, True, DS.WallElements(Windex).iST_STRmaxV, DS.WallElements(Windex).iST_STRmaxV, True)
                Next Windex
                R.Vresults.IsActive = True
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Minimum shear capacity per length from the left and right critical capacities divided by
        ''' S. The values accumulate in Vcap with 0.0 as ValMax, so the stored minimum comes from
        ''' the capacities, and the summary grids read Vcap back through its minimum column.
        ''' </summary>
        Public Sub CheckWallShearCap(ByRef R As GlobalResults, ByRef DS As DesignSection, ByVal DS_Index As Integer) 'checks shear capacities of all walls, or of selected wall element for one design section only
            R.Mcap.Type = -1 'min value
            Dim Windex, WmaxIMAX As Integer
            Dim MyS As Double
            Try
                WmaxIMAX = DS.MyWall.GetUpperBound(0)
                For Windex = 0 To WmaxIMAX
                    If DS.IsCalculated Then R.Vcap.IsActive = True
                    R.Vcap.CheckResult(R.Vcap, 0.0, DS.MyWall(Windex).VcapCritL / DS.MyWall(Windex).S, DS_Index, Windex, DS.MyWall(Windex).i_STRmaxV, False, DS.MyWall(Windex).iST_STRmaxV, DS.MyWall(Windex).iST_STRmaxV, True)
                    R.Vcap.CheckResult(R.Vcap, 0.0, DS.MyWall(Windex).VcapCritR / DS.MyWall(Windex).S, DS_Index, Windex, DS.MyWall(Windex).i_STRmaxV, False, DS.MyWall(Windex).iST_STRmaxV, DS.MyWall(Windex).iST_STRmaxV, True)
                Next Windex
                R.Vcap.IsActive = True
            Catch ex As Exception
            End Try
            Dim nST, SNmaxIMAX, Sindex As Integer
            Dim S As Double
            Dim nP As Integer
            Try
                SNmaxIMAX = DS.Stages.GetUpperBound(0)
                WmaxIMAX = DS.WallElements.GetUpperBound(0)
                For Windex = 0 To WmaxIMAX
                    If DS.IsCalculated Then R.Mcap.IsActive = True
                    For nST = 0 To SNmaxIMAX
                        If DS.WallElements(Windex).IsActive(nST) Then GoTo PROCEED
                    Next nST
                    Continue For
PROCEED:
                    ' S is taken from the section the element uses at the governing shear stage
                    ' iST_STRmaxV.
                    nP = DS.WallElements(Windex).WallProperty(DS.WallElements(Windex).iST_STRmaxV)
                    S = WallSections(nP).S
                    R.Vcap.CheckResult(R.Vcap, 0.0, DS.WallElements(Windex).VcapCritL / S, DS_Index, DS.WallElements(Windex).WallIndex, DS.WallElements(Windex).i_STRmaxV, False, DS.WallElements(Windex).iST_STRmaxV, DS.WallElements(Windex).iST_STRmaxV, True)
                    R.Vcap.CheckResult(R.Vcap, 0.0, DS.WallElements(Windex).VcapCritR / S, DS_Index, DS.WallElements(Windex).WallIndex, DS.WallElements(Windex).i_STRmaxV, False, DS.WallElements(Windex).iST_STRmaxV, DS.WallElements(Windex).iST_STRmaxV, True)
                Next Windex
                R.Vcap.IsActive = True
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Highest shear utilisation, handled exactly like CheckWallMomentCheck but with STRmaxV
        ''' and the shear stage and item indexes.
        ''' </summary>
        Public Sub CheckWallShearCheck(ByRef R As GlobalResults, ByRef DS As DesignSection, ByVal DS_Index As Integer) 'checks shear checks of all walls, or of selected wall element for one design section only
            R.VcheckResults.Type = 1 'max value
            Dim Windex, WmaxIMAX As Integer
            Try
                WmaxIMAX = DS.MyWall.GetUpperBound(0)
                For Windex = 0 To WmaxIMAX
                    If DS.IsCalculated Then R.VcheckResults.IsActive = True
                    R.VcheckResults.CheckResult(R.VcheckResults, DS.MyWall(Windex).STRmaxV, 0.0, DS_Index, Windex, DS.MyWall(Windex).i_STRmaxV, True, DS.MyWall(Windex).iST_STRmaxV, DS.MyWall(Windex).iST_STRmaxV, False)
                Next Windex
                R.VcheckResults.IsActive = True
            Catch ex As Exception
            End Try
            Try
                WmaxIMAX = DS.WallElements.GetUpperBound(0)
                For Windex = 0 To WmaxIMAX
                    If DS.IsCalculated Then R.VcheckResults.IsActive = True
                    R.VcheckResults.CheckResult(R.VcheckResults, DS.WallElements(Windex).STRmaxV, 0.0, DS_Index, DS.WallElements(Windex).WallIndex, DS.WallElements(Windex).i_STRmaxV, True, DS.WallElements(Windex).iST_STRmaxV, DS.WallElements(Windex).iST_STRmaxV, False)
                Next Windex
                R.VcheckResults.IsActive = True
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Per-length shear envelope. The MyWall pass divides VmaxP and VmaxN by the wall's S. The
        ''' element pass offers the element's overall VmaxP and VmaxN once for every active stage,
        ''' each divided by that stage's section S; with S values 2 and 2.5 and VmaxP = 100 the
        ''' candidates are 50 and 40, and 50 is kept. The stage passed is iST_STRmaxV in every call.
        ''' </summary>
        Public Sub CheckWallShearLine(ByRef R As GlobalResults, ByRef DS As DesignSection, ByVal DS_Index As Integer) 'checks shears of all walls, or of selected wall element for one design section only
            R.VresultsLine.Type = 0 'max abs value
            Dim Windex, WmaxIMAX As Integer
            Dim MyS As Double
            Try
                WmaxIMAX = DS.MyWall.GetUpperBound(0)
                For Windex = 0 To WmaxIMAX
                    MyS = DS.MyWall(Windex).S
                    If DS.IsCalculated Then R.VresultsLine.IsActive = True
                    R.VresultsLine.CheckResult(R.VresultsLine, DS.MyWall(Windex).VmaxP / MyS, DS.MyWall(Windex).VmaxN / MyS, DS_Index, Windex, DS.MyWall(Windex).i_STRmaxV, True, DS.MyWall(Windex).iST_STRmaxV, DS.MyWall(Windex).iST_STRmaxV, True)
                Next Windex
                R.VresultsLine.IsActive = True
            Catch ex As Exception
            End Try
            Dim nST, SNmaxIMAX, Sindex As Integer
            Try
                SNmaxIMAX = DS.Stages.GetUpperBound(0)
                WmaxIMAX = DS.WallElements.GetUpperBound(0)
                For Windex = 0 To WmaxIMAX
                    For nST = 0 To SNmaxIMAX
                        If DS.WallElements(Windex).IsActive(nST) Then
                            MyS = WallSections(DS.WallElements(Windex).WallProperty(nST)).S
                            R.VresultsLine.CheckResult(R.VresultsLine, DS.WallElements(Windex).VmaxP / MyS, DS.WallElements(Windex).VmaxN / MyS, DS_Index, DS.WallElements(Windex).WallIndex, DS.WallElements(Windex).i_STRmaxV, True, DS.WallElements(Windex).iST_STRmaxV, DS.WallElements(Windex).iST_STRmaxV, True)
                        End If
                    Next nST
                Next Windex
                R.VresultsLine.IsActive = True
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Largest wall displacement. DXmax and DXmin are offered with their own stage indexes;
        ''' item index -1 keeps IndexABS, IndexMAX and IndexMIN unchanged, so after a reset they
        ''' stay -1 and the item column shows "N/A".
        ''' </summary>
        Public Sub CheckWallDisplacements(ByRef R As GlobalResults, ByRef DS As DesignSection, ByVal DS_Index As Integer) 'checks displacements of all walls for one design section only
            R.DX.Type = 0 'max abs value
            Try
                Dim Windex, WmaxIMAX As Integer
                WmaxIMAX = DS.MyWall.GetUpperBound(0)
                For Windex = 0 To WmaxIMAX
                    If DS.IsCalculated Then R.DX.IsActive = True
                    R.DX.CheckResult(R.DX, DS.MyWall(Windex).DXmax, DS.MyWall(Windex).DXmin, DS_Index, Windex, -1, True, DS.MyWall(Windex).iST_DXmax, DS.MyWall(Windex).iST_DXmin, True)
                Next Windex
                R.DX.IsActive = True
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Surface settlement envelope over stages whose settlements were computed. The left side
        ''' is recorded with wall and item index 0 and the right side, from StagesR, with index 1; a
        ''' right-side stage is examined only when the left stage with the same index also has
        ''' settlements.
        ''' </summary>
        Public Sub CheckSettlements(ByRef R As GlobalResults, ByRef DS As DesignSection, ByVal DS_Index As Integer)
            R.DZ.Type = 0 'max abs value
            Try
                Dim nST, STNmaxIMAX As Integer
                STNmaxIMAX = DS.Stages.GetUpperBound(0)
                For nST = 0 To STNmaxIMAX
                    If DS.Stages(nST).SETTL_Calculated Then
                        R.DZ.IsActive = True
                        ' Stage nST is passed for both extremes, so the governing stage is kept
                        ' whether the largest settlement is the maximum or the minimum.
                        R.DZ.CheckResult(R.DZ, DS.Stages(nST).SETTL_Max, DS.Stages(nST).SETTL_Min, DS_Index, 0, 0, False, nST, nST, True)
                        If DS.UseRightWall Then
                            If DS.StagesR(nST).SETTL_Calculated Then
                                R.DZ.CheckResult(R.DZ, DS.StagesR(nST).SETTL_Max, DS.StagesR(nST).SETTL_Min, DS_Index, 1, 1, False, nST, nST, True)
                            End If
                        End If
                    End If
                Next nST
            Catch ex As Exception
            End Try

        End Sub
        ''' <summary>
        ''' Classic passive toe safety factor. A stage counts only when calculated and using the
        ''' conventional method; the same FS is passed as both extremes with CheckABS False, and the
        ''' stage number doubles as item index. The grids read the minimum, so factors 1.8 at stage
        ''' 2 and 1.3 at stage 5 leave MinVal 1.3 with STindexMIN and IndexMIN both 5.
        ''' </summary>
        Public Sub CheckToeFSpas(ByRef R As GlobalResults, ByRef DS As DesignSection, ByVal DS_Index As Integer)
            R.ToeFSpas.Type = 0 'max abs value
            Try
                Dim nST, STNmaxIMAX As Integer
                STNmaxIMAX = DS.Stages.GetUpperBound(0)
                For nST = 0 To STNmaxIMAX
                    If DS.Stages(nST).IsCalculated And DS.Stages(nST).UseConventional Then
                        If DS.Stages(nST).Use_FS_PAS Then
                            R.ToeFSpas.IsActive = True
                            R.ToeFSpas.CheckResult(R.ToeFSpas, DS.Stages(nST).ToeFSpas, DS.Stages(nST).ToeFSpas, DS_Index, 0, nST, False, nST, nST, False)
                        End If
                        ' The right wall sits inside the left stage's condition, so a right-wall
                        ' stage is considered only when the left stage with the same index is
                        ' calculated and conventional.
                        If DS.UseRightWall Then
                            If DS.StagesR(nST).Use_FS_PAS And DS.StagesR(nST).IsCalculated Then
                                R.ToeFSpas.IsActive = True
                                R.ToeFSpas.CheckResult(R.ToeFSpas, DS.StagesR(nST).ToeFSpas, DS.StagesR(nST).ToeFSpas, DS_Index, 1, nST, False, nST, nST, False)
                            End If
                        End If
                    End If
                Next nST
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Same scheme as CheckToeFSpas for the rotational toe factor, gated by Use_FS_ROT on each
        ''' side.
        ''' </summary>
        Public Sub CheckToeFSrot(ByRef R As GlobalResults, ByRef DS As DesignSection, ByVal DS_Index As Integer)
            R.ToeFSrot.Type = 0 'max abs value
            Try
                Dim nST, STNmaxIMAX As Integer
                STNmaxIMAX = DS.Stages.GetUpperBound(0)
                For nST = 0 To STNmaxIMAX
                    If DS.Stages(nST).IsCalculated And DS.Stages(nST).UseConventional Then
                        If DS.Stages(nST).Use_FS_ROT Then
                            R.ToeFSrot.IsActive = True
                            R.ToeFSrot.CheckResult(R.ToeFSrot, DS.Stages(nST).ToeFSrot, DS.Stages(nST).ToeFSrot, DS_Index, 0, nST, False, nST, nST, False)
                        End If
                        If DS.UseRightWall Then
                            If DS.StagesR(nST).Use_FS_ROT And DS.StagesR(nST).IsCalculated Then
                                R.ToeFSrot.IsActive = True
                                R.ToeFSrot.CheckResult(R.ToeFSrot, DS.StagesR(nST).ToeFSrot, DS.StagesR(nST).ToeFSrot, DS_Index, 1, nST, False, nST, nST, False)
                            End If
                        End If
                    End If
                Next nST
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Same scheme for the embedment-length factor ToeFSembed, gated by Use_FS_Embed on each
        ''' side.
        ''' </summary>
        Public Sub CheckToeFSlength(ByRef R As GlobalResults, ByRef DS As DesignSection, ByVal DS_Index As Integer)
            R.ToeFSLength.Type = 0 'max abs value
            Try
                Dim nST, STNmaxIMAX As Integer
                STNmaxIMAX = DS.Stages.GetUpperBound(0)
                For nST = 0 To STNmaxIMAX
                    If DS.Stages(nST).IsCalculated And DS.Stages(nST).UseConventional Then
                        If DS.Stages(nST).Use_FS_Embed Then
                            R.ToeFSLength.IsActive = True
                            R.ToeFSLength.CheckResult(R.ToeFSLength, DS.Stages(nST).ToeFSembed, DS.Stages(nST).ToeFSembed, DS_Index, 0, nST, False, nST, nST, False)
                        End If
                        If DS.UseRightWall Then
                            If DS.StagesR(nST).Use_FS_Embed And DS.StagesR(nST).IsCalculated Then
                                R.ToeFSLength.IsActive = True
                                R.ToeFSLength.CheckResult(R.ToeFSLength, DS.StagesR(nST).ToeFSembed, DS.StagesR(nST).ToeFSembed, DS_Index, 1, nST, False, nST, nST, False)
                            End If
                        End If
                    End If
                Next nST
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Mobilised passive factor from the spring analysis. The left stage needs UseSprings and
        ''' SpringIsCalculated; the right-wall value from StagesR is then taken without testing the
        ''' right stage's own flags.
        ''' </summary>
        Public Sub CheckToeFSpasMob(ByRef R As GlobalResults, ByRef DS As DesignSection, ByVal DS_Index As Integer)
            R.ToeFSpasMob.Type = 0 'max abs value
            Try
                Dim nST, STNmaxIMAX As Integer
                STNmaxIMAX = DS.Stages.GetUpperBound(0)
                For nST = 0 To STNmaxIMAX
                    If DS.Stages(nST).IsCalculated And DS.Stages(nST).UseSprings Then
                        If DS.Stages(nST).SpringIsCalculated Then
                            R.ToeFSpasMob.IsActive = True
                            R.ToeFSpasMob.CheckResult(R.ToeFSpasMob, DS.Stages(nST).ToeFS_Mob, DS.Stages(nST).ToeFS_Mob, DS_Index, 0, nST, False, nST, nST, False)
                            If DS.UseRightWall Then
                                R.ToeFSpasMob.IsActive = True
                                R.ToeFSpasMob.CheckResult(R.ToeFSpasMob, DS.StagesR(nST).ToeFS_Mob, DS.StagesR(nST).ToeFS_Mob, DS_Index, 1, nST, False, nST, nST, False)
                            End If
                        End If
                    End If
                Next nST
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Largest embedment required for FS = 1 over calculated conventional stages with the
        ''' embedment check on. Type 1 with CheckABS True, so MaxVal and MaxABS both follow the
        ''' largest ReqToe; values 3.2 and 4.7 leave MaxVal 4.7, which the global grid shows through
        ''' its maximum column.
        ''' </summary>
        Public Sub CheckToeLreq(ByRef R As GlobalResults, ByRef DS As DesignSection, ByVal DS_Index As Integer)
            R.ToeLreq.Type = 1
            Try
                Dim nST, STNmaxIMAX As Integer
                STNmaxIMAX = DS.Stages.GetUpperBound(0)
                For nST = 0 To STNmaxIMAX
                    If DS.Stages(nST).IsCalculated And DS.Stages(nST).UseConventional Then
                        If DS.Stages(nST).Use_FS_Embed Then
                            R.ToeLreq.IsActive = True
                            R.ToeLreq.CheckResult(R.ToeLreq, DS.Stages(nST).ReqToe, DS.Stages(nST).ReqToe, DS_Index, 0, nST, True, nST, nST, False)
                        End If
                        If DS.UseRightWall Then
                            If DS.StagesR(nST).Use_FS_Embed And DS.StagesR(nST).IsCalculated Then
                                R.ToeLreq.IsActive = True
                                R.ToeLreq.CheckResult(R.ToeLreq, DS.StagesR(nST).ReqToe, DS.StagesR(nST).ReqToe, DS_Index, 1, nST, True, nST, nST, False)
                            End If
                        End If
                    End If
                Next nST
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Lowest basal stability factor. The left stage needs Calculate_BasalFS and
        ''' FS_BasalIsCalculated; the right stage needs only FS_BasalIsCalculated and IsCalculated,
        ''' once the left stage is calculated. Type -1 means only MinVal and its indexes change.
        ''' </summary>
        Public Sub CheckFSbasal(ByRef R As GlobalResults, ByRef DS As DesignSection, ByVal DS_Index As Integer)
            R.FSbasal.Type = -1 ' min value
            Try
                Dim nST, STNmaxIMAX As Integer
                STNmaxIMAX = DS.Stages.GetUpperBound(0)
                For nST = 0 To STNmaxIMAX
                    If DS.Stages(nST).IsCalculated Then
                        If DS.Stages(nST).Calculate_BasalFS Then
                            If DS.Stages(nST).FS_BasalIsCalculated Then
                                R.FSbasal.IsActive = True
                                R.FSbasal.CheckResult(R.FSbasal, DS.Stages(nST).FS_BasalStability, DS.Stages(nST).FS_BasalStability, DS_Index, 0, nST, False, nST, nST, False)
                            End If
                        End If
                        If DS.UseRightWall Then
                            If DS.StagesR(nST).FS_BasalIsCalculated And DS.StagesR(nST).IsCalculated Then
                                R.FSbasal.IsActive = True
                                R.FSbasal.CheckResult(R.FSbasal, DS.StagesR(nST).FS_BasalStability, DS.StagesR(nST).FS_BasalStability, DS_Index, 1, nST, False, nST, nST, False)
                            End If
                        End If
                    End If
                Next nST
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Slope stability factor of each stage's critical surface, SLPcrit.FSrot, for left-side
        ''' stages that requested and completed the analysis; no right-wall stages are read.
        ''' </summary>
        Public Sub CheckSlopeFS(ByRef R As GlobalResults, ByRef DS As DesignSection, ByVal DS_Index As Integer)
            R.SlopeFS.Type = 0 ' max abs value
            Try
                Dim nST, STNmaxIMAX As Integer
                STNmaxIMAX = DS.Stages.GetUpperBound(0)
                For nST = 0 To STNmaxIMAX
                    If DS.Stages(nST).IsCalculated Then
                        If DS.Stages(nST).AnalyzeSlopeStability Then
                            If DS.Stages(nST).SlopeStabIsCalculated Then
                                R.SlopeFS.IsActive = True
                                R.SlopeFS.CheckResult(R.SlopeFS, DS.Stages(nST).SLPcrit.FSrot, DS.Stages(nST).SLPcrit.FSrot, DS_Index, 0, nST, False, nST, nST, False)
                            End If
                        End If
                    End If
                Next nST
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Lowest hydraulic heave factor from stages where it was computed, left side as wall 0 and
        ''' right side as wall 1, against the MinVal of 1000 set by Reset.
        ''' </summary>
        Public Sub CheckHydFS(ByRef R As GlobalResults, ByRef DS As DesignSection, ByVal DS_Index As Integer)
            R.HYD_FS.Type = -1 ' min value
            Try
                Dim nST, STNmaxIMAX As Integer
                STNmaxIMAX = DS.Stages.GetUpperBound(0)
                For nST = 0 To STNmaxIMAX
                    If DS.Stages(nST).IsCalculated Then
                        If DS.Stages(nST).FShydIsCalculated Then
                            R.HYD_FS.IsActive = True
                            R.HYD_FS.CheckResult(R.HYD_FS, DS.Stages(nST).FShyd, DS.Stages(nST).FShyd, DS_Index, 0, nST, False, nST, nST, False)
                        End If
                        If DS.UseRightWall Then
                            If DS.StagesR(nST).FShydIsCalculated Then
                                R.HYD_FS.IsActive = True
                                R.HYD_FS.CheckResult(R.HYD_FS, DS.StagesR(nST).FShyd, DS.StagesR(nST).FShyd, DS_Index, 1, nST, False, nST, nST, False)
                            End If
                        End If
                    End If
                Next nST
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Reaction envelope over all supports of the section. Stages are scanned in order: the
        ''' support is recorded once it is active in a calculated stage, but meeting an uncalculated
        ''' stage first skips it. With stages 0 and 1 calculated and stage 2 not, a support
        ''' installed at stage 1 is recorded, one installed at stage 2 is skipped, and one never
        ''' active reaches Continue For.
        ''' </summary>
        Public Sub CheckSupportR(ByRef R As GlobalResults, ByRef DS As DesignSection, ByVal DS_Index As Integer)
            R.SupportR.Type = 0   'max abs value
            Try
                Dim nSP, nST, STNmaxIMAX, SPNmaxIMAX, nP As Integer
                Dim MyPresent As Boolean
                SPNmaxIMAX = DS.Supports.GetUpperBound(0)
                For nSP = 0 To SPNmaxIMAX
                    'Add this check to avoid going beyond defined stages for current DS
                    MyPresent = False
                    STNmaxIMAX = DS.Stages.GetUpperBound(0)
                    For nST = 0 To STNmaxIMAX
                        If DS.Stages(nST).IsCalculated Then
                            If DS.Supports(nSP).IsActive(nST) Then
                                MyPresent = True
                                GoTo PROCEED
                            End If
                        Else
                            GoTo skipnSP
                        End If
                    Next nST
                    Continue For
PROCEED:
                    R.SupportR.IsActive = True
                    ' The support index goes in the item slot and the support's WallIndex in the
                    ' wall slot; stage index -1 leaves the stage slots as they were, and both Rmax
                    ' and Rmin compete for the absolute maximum.
                    R.SupportR.CheckResult(R.SupportR, DS.Supports(nSP).Rmax, DS.Supports(nSP).Rmin, DS_Index, DS.Supports(nSP).WallIndex, nSP, True, -1, -1, True)
skipnSP:
                Next nSP
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' As CheckSupportR, with Rmax and Rmin divided by the support's S to give per-length
        ''' values; Rmax = 600 with S = 3 offers 200.
        ''' </summary>
        Public Sub CheckSupportRL(ByRef R As GlobalResults, ByRef DS As DesignSection, ByVal DS_Index As Integer) 'line values (EQUIVALENT DISTRIBUTED LOAD AT THE SUPPORT LEVEL CURRENTLY IMPLEMENTED IN THE DATA CAPTURE, NO OTHER VALUES ARE POSSIBLE)
            R.SupportRL.Type = 0   'max abs value
            Try
                Dim nSP, nST, STNmaxIMAX, SPNmaxIMAX, nP As Integer
                Dim MyPresent As Boolean
                Dim MysRmax, MysRmin As Double

                SPNmaxIMAX = DS.Supports.GetUpperBound(0)
                For nSP = 0 To SPNmaxIMAX
                    'Add this check to avoid going beyond defined stages for current DS
                    MyPresent = False
                    STNmaxIMAX = DS.Stages.GetUpperBound(0)
                    For nST = 0 To STNmaxIMAX
                        If DS.Stages(nST).IsCalculated Then
                            If DS.Supports(nSP).IsActive(nST) Then
                                MyPresent = True
                                GoTo PROCEED
                            End If
                        Else
                            GoTo skipnSP
                        End If
                    Next nST
                    Continue For
PROCEED:
                    MysRmax = DS.Supports(nSP).Rmax / DS.Supports(nSP).S
                    MysRmin = DS.Supports(nSP).Rmin / DS.Supports(nSP).S
                    R.SupportRL.IsActive = True
                    R.SupportRL.CheckResult(R.SupportRL, MysRmax, MysRmin, DS_Index, DS.Supports(nSP).WallIndex, nSP, True, -1, -1, True)
skipnSP:
                Next nSP
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Highest support stress-check value. Supports with Type 4 or above are excluded; an
        ''' uncalculated stage met before any active one, or a support never active, skips the
        ''' support. The stage of the governing check, iSTmaxCHK, is stored for the maximum.
        ''' </summary>
        Public Sub CheckSupportCHK(ByRef R As GlobalResults, ByRef DS As DesignSection, ByVal DS_Index As Integer)
            R.SupportCHK.Type = 1
            Try
                Dim nSP, nST, STNmaxIMAX, SPNmaxIMAX, nP As Integer
                Dim MyPresent As Boolean
                SPNmaxIMAX = DS.Supports.GetUpperBound(0)
                For nSP = 0 To SPNmaxIMAX
                    MyPresent = False
                    'Add this check to avoid going beyond defined stages for current DS
                    If DS.Supports(nSP).Type >= 4 Then GoTo skipnSP
                    STNmaxIMAX = DS.Stages.GetUpperBound(0)
                    For nST = 0 To STNmaxIMAX
                        If Not DS.Stages(nST).IsCalculated Then GoTo skipnSP
                        If DS.Supports(nSP).IsActive(nST) Then
                            MyPresent = True
                            GoTo PROCEED
                        End If
                    Next nST
                    GoTo skipnSP
PROCEED:
                    R.SupportCHK.IsActive = True
                    R.SupportCHK.CheckResult(R.SupportCHK, DS.Supports(nSP).StressCheckMax, DS.Supports(nSP).StressCheckMax, DS_Index, DS.Supports(nSP).WallIndex, nSP, False, DS.Supports(nSP).iSTmaxCHK, -1, False)
skipnSP:
                Next nSP
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Highest GEO capacity check. Only Type 0 supports and Type 2 supports marked IsPile are
        ''' examined. A Type 0 support whose two wall indexes are both set but differ, while the
        ''' right wall is in use, is a corner support and is skipped: WallIndex 0, WallIndexEnd 1
        ''' and UseRightWall True skip it, while WallIndex 0 and WallIndexEnd 0 keep it.
        ''' </summary>
        Public Sub CheckSupportCapGEOstr(ByRef R As GlobalResults, ByRef DS As DesignSection, ByVal DS_Index As Integer)
            R.SupportCAPgeoSTR.Type = 1
            Try
                Dim nSP, nST, STNmaxIMAX, SPNmaxIMAX, nP As Integer
                Dim MyPresent As Boolean
                SPNmaxIMAX = DS.Supports.GetUpperBound(0)
                For nSP = 0 To SPNmaxIMAX
                    MyPresent = False
                    If DS.Supports(nSP).Type = 0 Then
                        If DS.Supports(nSP).WallIndex >= 0 And DS.Supports(nSP).WallIndexEnd >= 0 And DS.UseRightWall Then
                            'Corner support
                            If DS.Supports(nSP).WallIndexEnd <> DS.Supports(nSP).WallIndex Then Continue For
                        End If
                    End If
                    ' A Type 2 pile jumps past the type filter below; every other type except 0
                    ' reaches Continue For.
                    If DS.Supports(nSP).Type = 2 And DS.Supports(nSP).IsPile = True Then GoTo PROCEED
                    If DS.Supports(nSP).Type <> 0 Then
                        Continue For
                    End If
PROCEED:
                    'Add this check to avoid going beyond defined stages for current DS
                    STNmaxIMAX = DS.Stages.GetUpperBound(0)
                    For nST = 0 To STNmaxIMAX
                        If DS.Stages(nST).IsCalculated Then
                            If DS.Supports(nSP).IsActive(nST) Then
                                MyPresent = True
                                GoTo PROCEED2
                            End If
                        Else
                            GoTo skipnSP2
                        End If
                    Next nST
                    Continue For
PROCEED2:
                    R.SupportCAPgeoSTR.IsActive = True
                    ' CheckABS is True, so MaxABS mirrors the largest |StressCheckMaxGEO|
                    ' alongside MaxVal, with the governing stage iSTmaxGEO.
                    R.SupportCAPgeoSTR.CheckResult(R.SupportCAPgeoSTR, DS.Supports(nSP).StressCheckMaxGEO, DS.Supports(nSP).StressCheckMaxGEO, DS_Index, DS.Supports(nSP).WallIndex, nSP, True, DS.Supports(nSP).iSTmaxGEO, -1, False)
skipnSP2:
                Next nSP
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Highest STR capacity check for every support type below 4, gated by stages like
        ''' CheckSupportCHK, with MaxABS also updated.
        ''' </summary>
        Public Sub CheckSupportCapSTRstr(ByRef R As GlobalResults, ByRef DS As DesignSection, ByVal DS_Index As Integer)
            R.SupportCAPstrSTR.Type = 1
            Try
                Dim nSP, nST, STNmaxIMAX, SPNmaxIMAX, nP As Integer
                Dim MyPresent As Boolean
                SPNmaxIMAX = DS.Supports.GetUpperBound(0)
                For nSP = 0 To SPNmaxIMAX
                    MyPresent = False
                    'Add this check to avoid going beyond defined stages for current DS
                    If DS.Supports(nSP).Type >= 4 Then GoTo skipnSP
                    STNmaxIMAX = DS.Stages.GetUpperBound(0)
                    For nST = 0 To STNmaxIMAX
                        If DS.Stages(nST).IsCalculated Then
                            If DS.Supports(nSP).IsActive(nST) Then
                                MyPresent = True
                                GoTo PROCEED
                            End If
                        Else
                            GoTo skipnSP
                        End If
                    Next nST
                    GoTo skipnSP
PROCEED:
                    R.SupportCAPstrSTR.IsActive = True
                    R.SupportCAPstrSTR.CheckResult(R.SupportCAPstrSTR, DS.Supports(nSP).StressCheckMaxSTR, DS.Supports(nSP).StressCheckMaxSTR, DS_Index, DS.Supports(nSP).WallIndex, nSP, True, DS.Supports(nSP).iSTmaxSTR, -1, False)
skipnSP:
                Next nSP
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Per-position reaction envelope: support nSP of every section feeds R.ISupportR(nSP), so
        ''' support 0 of two sections shares one entry. The arrays must hold at least this section's
        ''' support count, which ExamineDesignSections guarantees; if they are Nothing the first
        ''' access throws and the Catch abandons the whole method.
        ''' </summary>
        Public Sub CheckISupportR(ByRef R As GlobalResults, ByRef DS As DesignSection, ByVal DS_Index As Integer)
            Try
                Dim nSP, nST, STNmaxIMAX, SPNmaxIMAX, nP As Integer
                Dim MyPresent As Boolean
                SPNmaxIMAX = DS.Supports.GetUpperBound(0)

                For nSP = 0 To SPNmaxIMAX
                    ' Type is set on each entry as it is visited, making every examined position a
                    ' maximum-absolute result.
                    R.ISupportR(nSP).Type = 0
                    MyPresent = False
                    STNmaxIMAX = DS.Stages.GetUpperBound(0)
                    For nST = 0 To STNmaxIMAX
                        If DS.Stages(nST).IsCalculated Then
                            If DS.Supports(nSP).IsActive(nST) Then
                                MyPresent = True
                                GoTo PROCEED
                            End If
                        Else
                            GoTo skipnSP
                        End If
                    Next nST
' skipnSP sits before PROCEED, so a skipped support falls straight into Continue For and never
' reaches CheckResult.
skipnSP:
                    Continue For
PROCEED:
                    R.ISupportR(nSP).IsActive = True
                    R.ISupportR(nSP).CheckResult(R.ISupportR(nSP), DS.Supports(nSP).Rmax, DS.Supports(nSP).Rmin, DS_Index, DS.Supports(nSP).WallIndex, nSP, True, -1, -1, True)
                Next nSP
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Per-position version of CheckSupportRL, dividing each reaction by the support's S before
        ''' recording it in ISupportRL(nSP).
        ''' </summary>
        Public Sub CheckISupportRL(ByRef R As GlobalResults, ByRef DS As DesignSection, ByVal DS_Index As Integer) 'line values (EQUIVALENT DISTRIBUTED LOAD AT THE SUPPORT LEVEL CURRENTLY IMPLEMENTED IN THE DATA CAPTURE, NO OTHER VALUES ARE POSSIBLE)
            Try
                Dim nSP, nST, STNmaxIMAX, SPNmaxIMAX, nP As Integer
                Dim MyPresent As Boolean
                Dim MysRmax, MysRmin As Double

                SPNmaxIMAX = DS.Supports.GetUpperBound(0)
                For nSP = 0 To SPNmaxIMAX
                    R.ISupportRL(nSP).Type = 0
                    MyPresent = False
                    STNmaxIMAX = DS.Stages.GetUpperBound(0)
                    For nST = 0 To STNmaxIMAX
                        If DS.Stages(nST).IsCalculated Then
                            If DS.Supports(nSP).IsActive(nST) Then
                                MyPresent = True
                                GoTo PROCEED
                            End If
                        Else
                            GoTo skipnSP
                        End If
                    Next nST
skipnSP:
                    Continue For
PROCEED:
                    MysRmax = DS.Supports(nSP).Rmax / DS.Supports(nSP).S
                    MysRmin = DS.Supports(nSP).Rmin / DS.Supports(nSP).S
                    R.ISupportRL(nSP).IsActive = True
                    R.ISupportRL(nSP).CheckResult(R.ISupportRL(nSP), MysRmax, MysRmin, DS_Index, DS.Supports(nSP).WallIndex, nSP, True, -1, -1, True)
                Next nSP
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Per-position version of CheckSupportCHK, with the same exclusion of Type 4 and above and
        ''' the same stage gating.
        ''' </summary>
        Public Sub CheckISupportCHK(ByRef R As GlobalResults, ByRef DS As DesignSection, ByVal DS_Index As Integer)
            Try
                Dim nSP, nST, STNmaxIMAX, SPNmaxIMAX, nP As Integer
                Dim MyPresent As Boolean
                SPNmaxIMAX = DS.Supports.GetUpperBound(0)
                For nSP = 0 To SPNmaxIMAX
                    R.ISupportCHK(nSP).Type = 1
                    MyPresent = False
                    If DS.Supports(nSP).Type >= 4 Then GoTo skipnSP
                    STNmaxIMAX = DS.Stages.GetUpperBound(0)
                    For nST = 0 To STNmaxIMAX
                        If Not DS.Stages(nST).IsCalculated Then GoTo skipnSP
                        If DS.Supports(nSP).IsActive(nST) Then
                            MyPresent = True
                            GoTo PROCEED
                        End If
                    Next nST
skipnSP:
                    Continue For
PROCEED:
                    R.ISupportCHK(nSP).IsActive = True
                    R.ISupportCHK(nSP).CheckResult(R.ISupportCHK(nSP), DS.Supports(nSP).StressCheckMax, DS.Supports(nSP).StressCheckMax, DS_Index, DS.Supports(nSP).WallIndex, nSP, False, DS.Supports(nSP).iSTmaxCHK, -1, False)
                Next nSP
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Per-position version of CheckSupportCapGEOstr, with the same type and corner-support
        ''' filters.
        ''' </summary>
        Public Sub CheckISupportCapGEOstr(ByRef R As GlobalResults, ByRef DS As DesignSection, ByVal DS_Index As Integer)
            Try
                Dim nSP, nST, STNmaxIMAX, SPNmaxIMAX, nP As Integer
                Dim MyPresent As Boolean
                SPNmaxIMAX = DS.Supports.GetUpperBound(0)
                For nSP = 0 To SPNmaxIMAX
                    R.ISupportCAPgeoSTR(nSP).Type = 1
                    MyPresent = False
                    If DS.Supports(nSP).Type = 0 Then
                        If DS.Supports(nSP).WallIndex >= 0 And DS.Supports(nSP).WallIndexEnd >= 0 And DS.UseRightWall Then
                            'Corner support
                            If DS.Supports(nSP).WallIndexEnd <> DS.Supports(nSP).WallIndex Then Continue For
                        End If
                    End If
                    If DS.Supports(nSP).Type = 2 And DS.Supports(nSP).IsPile = True Then GoTo PROCEED
                    If DS.Supports(nSP).Type <> 0 Then
                        Continue For
                    End If
PROCEED:
                    'Add this check to avoid going beyond defined stages for current DS
                    STNmaxIMAX = DS.Stages.GetUpperBound(0)
                    For nST = 0 To STNmaxIMAX
                        If DS.Stages(nST).IsCalculated Then
                            If DS.Supports(nSP).IsActive(nST) Then
                                MyPresent = True
                                GoTo PROCEED2
                            End If
                        Else
                            GoTo skipnSP2
                        End If
                    Next nST
                    Continue For
PROCEED2:
                    R.ISupportCAPgeoSTR(nSP).IsActive = True
                    R.ISupportCAPgeoSTR(nSP).CheckResult(R.ISupportCAPgeoSTR(nSP), DS.Supports(nSP).StressCheckMaxGEO, DS.Supports(nSP).StressCheckMaxGEO, DS_Index, DS.Supports(nSP).WallIndex, nSP, True, DS.Supports(nSP).iSTmaxGEO, -1, False)
skipnSP2:
                Next nSP
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Per-position version of CheckSupportCapSTRstr, excluding Type 4 and above.
        ''' </summary>
        Public Sub CheckISupportCapSTRstr(ByRef R As GlobalResults, ByRef DS As DesignSection, ByVal DS_Index As Integer)
            Try
                Dim nSP, nST, STNmaxIMAX, SPNmaxIMAX, nP As Integer
                Dim MyPresent As Boolean
                SPNmaxIMAX = DS.Supports.GetUpperBound(0)
                For nSP = 0 To SPNmaxIMAX
                    R.ISupportCAPstrSTR(nSP).Type = 1
                    MyPresent = False
                    If DS.Supports(nSP).Type >= 4 Then GoTo skipnSP
                    STNmaxIMAX = DS.Stages.GetUpperBound(0)
                    For nST = 0 To STNmaxIMAX
                        If DS.Stages(nST).IsCalculated Then
                            If DS.Supports(nSP).IsActive(nST) Then
                                MyPresent = True
                                GoTo PROCEED
                            End If
                        Else
                            GoTo skipnSP
                        End If
                    Next nST
skipnSP:
                    Continue For
PROCEED:
                    R.ISupportCAPstrSTR(nSP).IsActive = True
                    R.ISupportCAPstrSTR(nSP).CheckResult(R.ISupportCAPstrSTR(nSP), DS.Supports(nSP).StressCheckMaxSTR, DS.Supports(nSP).StressCheckMaxSTR, DS_Index, DS.Supports(nSP).WallIndex, nSP, True, DS.Supports(nSP).iSTmaxSTR, -1, False)
                Next nSP
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Wale beam check values. A beam counts when active in any stage, without testing whether
        ''' that stage was calculated. Three calls offer the shear, moment and overall check as
        ''' maximum candidates, each with the overall check as minimum, so MaxVal ends at the
        ''' largest component over all beams. WaleCHK is neither counted nor written by the global
        ''' summary methods.
        ''' </summary>
        Public Sub CheckWaleBeamsCHK(ByRef R As GlobalResults, ByRef DS As DesignSection, ByVal DS_Index As Integer)
            R.SupportCHK.Type = 1
            Try
                Dim nSP, nST, STNmaxIMAX, SPNmaxIMAX, nP As Integer
                Dim MyPresent As Boolean
                SPNmaxIMAX = DS.WaleBeams.GetUpperBound(0)
                For nSP = 0 To SPNmaxIMAX
                    MyPresent = False
                    STNmaxIMAX = DS.Stages.GetUpperBound(0)
                    For nST = 0 To STNmaxIMAX
                        If DS.WaleBeams(nSP).IsActive(nST) Then
                            MyPresent = True
                            GoTo PROCEED
                        End If
                    Next nST
                    Continue For
PROCEED:
                    R.WaleCHK.IsActive = True
                    ' Example: shear 0.6, moment 0.9 and overall 0.9 leave MaxVal 0.9; all three
                    ' calls carry the same beam, wall and stage indexes.
                    R.WaleCHK.CheckResult(R.WaleCHK, DS.WaleBeams(nSP).StressCheckVmax, DS.WaleBeams(nSP).StressCheckmax, DS_Index, DS.WaleBeams(nSP).Wallindex, nSP, False, DS.WaleBeams(nSP).iSTmaxCHK, -1, False)
                    R.WaleCHK.CheckResult(R.WaleCHK, DS.WaleBeams(nSP).StressCheckMmax, DS.WaleBeams(nSP).StressCheckmax, DS_Index, DS.WaleBeams(nSP).Wallindex, nSP, False, DS.WaleBeams(nSP).iSTmaxCHK, -1, False)
                    R.WaleCHK.CheckResult(R.WaleCHK, DS.WaleBeams(nSP).StressCheckmax, DS.WaleBeams(nSP).StressCheckmax, DS_Index, DS.WaleBeams(nSP).Wallindex, nSP, False, DS.WaleBeams(nSP).iSTmaxCHK, -1, False)
                Next nSP
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Nail force envelope. A nail counts once it is active in a stage that is calculated and
        ''' has slope stability results; meeting a stage lacking either first skips the nail. Wall
        ''' index -1 leaves the wall slots unchanged.
        ''' </summary>
        Public Sub CheckSoilnailsR(ByRef R As GlobalResults, ByRef DS As DesignSection, ByVal DS_Index As Integer)
            R.NailR.Type = 0   'max abs value
            Try
                Dim nSP, nST, STNmaxIMAX, SPNmaxIMAX, nP As Integer
                Dim MyPresent As Boolean
                SPNmaxIMAX = DS.SoilNails.GetUpperBound(0)
                For nSP = 0 To SPNmaxIMAX
                    MyPresent = False
                    STNmaxIMAX = DS.Stages.GetUpperBound(0)
                    For nST = 0 To STNmaxIMAX
                        If DS.Stages(nST).IsCalculated Then
                            If DS.Stages(nST).SlopeStabIsCalculated Then
                                If DS.SoilNails(nSP).IsActive(nST) Then
                                    MyPresent = True
                                    GoTo PROCEED
                                End If
                            Else
                                GoTo skipnSP
                            End If
                        Else
                            GoTo skipnSP
                        End If
                    Next nST
                    Continue For
PROCEED:
                    R.NailR.IsActive = True
                    ' Both Rmax and Rmin compete for the absolute maximum, with the nail index in
                    ' the item slot.
                    R.NailR.CheckResult(R.NailR, DS.SoilNails(nSP).Rmax, DS.SoilNails(nSP).Rmin, DS_Index, -1, nSP, True, -1, -1, True)
skipnSP:
                Next nSP
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Highest nail stress check; only the calculated flag gates the stage scan, unlike the
        ''' nail force and capacity methods that also require slope stability results.
        ''' </summary>
        Public Sub CheckSoilnailsCHK(ByRef R As GlobalResults, ByRef DS As DesignSection, ByVal DS_Index As Integer)
            R.NailCHK.Type = 1
            Try
                Dim nSP, nST, STNmaxIMAX, SPNmaxIMAX, nP As Integer
                Dim MyPresent As Boolean
                SPNmaxIMAX = DS.SoilNails.GetUpperBound(0)
                For nSP = 0 To SPNmaxIMAX
                    MyPresent = False
                    STNmaxIMAX = DS.Stages.GetUpperBound(0)
                    For nST = 0 To STNmaxIMAX
                        If Not DS.Stages(nST).IsCalculated Then GoTo skipnSP
                        If DS.SoilNails(nSP).IsActive(nST) Then
                            MyPresent = True
                            GoTo PROCEED
                        End If
                    Next nST
skipnSP:
                    Continue For
PROCEED:
                    R.NailCHK.IsActive = True
                    R.NailCHK.CheckResult(R.NailCHK, DS.SoilNails(nSP).StressCheckMax, DS.SoilNails(nSP).StressCheckMax, DS_Index, -1, nSP, False, DS.SoilNails(nSP).iSTmaxCHK, -1, False)
                Next nSP
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Highest nail GEO capacity check, gated like CheckSoilnailsR, with MaxABS also following
        ''' the value and iSTmaxGEO stored as stage.
        ''' </summary>
        Public Sub CheckSoilnailsCapGEOstr(ByRef R As GlobalResults, ByRef DS As DesignSection, ByVal DS_Index As Integer)
            R.NailCAPgeoSTR.Type = 1
            Try
                Dim nSP, nST, STNmaxIMAX, SPNmaxIMAX, nP As Integer
                Dim MyPresent As Boolean
                SPNmaxIMAX = DS.SoilNails.GetUpperBound(0)
                For nSP = 0 To SPNmaxIMAX
                    MyPresent = False
                    STNmaxIMAX = DS.Stages.GetUpperBound(0)
                    For nST = 0 To STNmaxIMAX
                        If DS.Stages(nST).IsCalculated Then
                            If DS.Stages(nST).SlopeStabIsCalculated Then
                                If DS.SoilNails(nSP).IsActive(nST) Then
                                    MyPresent = True
                                    GoTo PROCEED
                                End If
                            Else
                                GoTo skipnSP
                            End If
                        Else
                            GoTo skipnSP
                        End If
                    Next nST
                    Continue For
PROCEED:
                    R.NailCAPgeoSTR.IsActive = True
                    R.NailCAPgeoSTR.CheckResult(R.NailCAPgeoSTR, DS.SoilNails(nSP).StressCheckMaxGEO, DS.SoilNails(nSP).StressCheckMaxGEO, DS_Index, -1, nSP, True, DS.SoilNails(nSP).iSTmaxGEO, -1, False)
skipnSP:
                Next nSP
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Highest nail STR capacity check, gated like CheckSoilnailsR, with iSTmaxSTR stored as
        ''' stage.
        ''' </summary>
        Public Sub CheckSoilnailsCapSTRstr(ByRef R As GlobalResults, ByRef DS As DesignSection, ByVal DS_Index As Integer)
            R.NailCAPstrSTR.Type = 1
            Try
                Dim nSP, nST, STNmaxIMAX, SPNmaxIMAX, nP As Integer
                Dim MyPresent As Boolean
                SPNmaxIMAX = DS.SoilNails.GetUpperBound(0)
                For nSP = 0 To SPNmaxIMAX
                    MyPresent = False
                    STNmaxIMAX = DS.Stages.GetUpperBound(0)
                    For nST = 0 To STNmaxIMAX
                        If DS.Stages(nST).IsCalculated Then
                            If DS.Stages(nST).SlopeStabIsCalculated Then
                                If DS.SoilNails(nSP).IsActive(nST) Then
                                    MyPresent = True
                                    GoTo PROCEED
                                End If
                            Else
                                GoTo skipnSP
                            End If
                        Else
                            GoTo skipnSP
                        End If
                    Next nST
                    Continue For
PROCEED:
                    R.NailCAPstrSTR.IsActive = True
                    R.NailCAPstrSTR.CheckResult(R.NailCAPstrSTR, DS.SoilNails(nSP).StressCheckMaxSTR, DS.SoilNails(nSP).StressCheckMaxSTR, DS_Index, -1, nSP, True, DS.SoilNails(nSP).iSTmaxSTR, -1, False)
skipnSP:
                Next nSP
            Catch ex As Exception
            End Try
        End Sub

        'All results at global level
        Public Sub PassResultsToGridALL(ByRef R As GlobalResults, ByRef D As System.Windows.Forms.DataGridView)
            ' Fills D with the global summary. D must already have five columns, one per result
            ' slot after the label; rows are appended and row j's header is set, so D needs to
            ' start empty or the headers land on earlier rows.
            D.RowHeadersWidth = 220
            Dim S(,) As String
            Try
                ' If building the matrix fails, S stays Nothing, the GetUpperBound below throws
                ' and the grid is left unchanged.
                R.PassResultsToString(R, S)
            Catch ex As Exception
            End Try
            'Now copy results to grid
            Dim IMAX, JMAX As Integer
            Dim Sdum() As String
            Dim i, j, ii, jj As Integer
            Try
                ' S is indexed (slot, row): dimension 1 counts rows and dimension 0 holds the
                ' label plus five cells, so Sdum takes slots 1 to JMAX shifted down by one.
                IMAX = S.GetUpperBound(1)
                JMAX = S.GetUpperBound(0)
                ReDim Sdum(JMAX - 1)
                For j = 0 To IMAX
                    For jj = 1 To JMAX
                        ii = jj - 1
                        Sdum(ii) = S(jj, j)
                    Next jj
                    ' Rows.Add with a String array fills one cell per column in order.
                    D.Rows.Add(Sdum)
                    D.Rows.Item(j).HeaderCell.Value = S(0, j)
                Next j
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Builds S(5, NRES): slot 0 is the label, slots 1–5 value, section, stage, wall and item.
        ''' Rows are written in fixed order and only for active results; every flag tested here is
        ''' also counted by NumberOfResultRowsGLOBAL, so nRES1 ends exactly at NRES. The third
        ''' argument of PassControlledToLineArray picks the figure: 0 absolute, 1 maximum, -1
        ''' minimum.
        ''' </summary>
        Public Sub PassResultsToString(ByRef R As GlobalResults, ByRef S(,) As String) 'global
            Dim NRES As Integer
            Dim Sdum(5) As String
            'Preliminary analysis
            NRES = R.NumberOfResultRowsGLOBAL(R)
            ' NRES is the last row index, so -1 means no active result; the single placeholder row
            ' repeats the message in every slot, the label included.
            If NRES < 0 Then
                ReDim S(5, 0)
                Dim nC As Integer
                For nC = 0 To Sdum.GetUpperBound(0)
                    If LangNumber = 1 Then
                        S(nC, 0) = "Risultati non disponibili"
                    Else
                        S(nC, 0) = "Results not available"
                    End If
                Next nC
                Exit Sub
            End If
            'Redimension the show matrix to number of rows_results 
            ReDim S(5, NRES)
            Dim nRES1 As Integer
            nRES1 = -1
            'Results considered in order:
            'WALL GENERAL
            If R.McheckResults.IsActive Then
                nRES1 += 1
                ' The LocalResult read is this instance's field while the IsActive test uses R;
                ' they agree when R is this same instance, as in the call R.PassResultsToString(R,
                ' S).
                R.McheckResults.PassControlledToLineArray(McheckResults, Sdum, 0)
                Mod_Math.Array_TransferSingleRowToDoubleArray(Sdum, S, nRES1)
            End If

            If R.MresultsLine.IsActive Then
                nRES1 += 1
                R.MresultsLine.PassControlledToLineArray(MresultsLine, Sdum, 0)
                Mod_Math.Array_TransferSingleRowToDoubleArray(Sdum, S, nRES1)
            End If
            If R.Mresults.IsActive Then
                nRES1 += 1
                R.Mresults.PassControlledToLineArray(Mresults, Sdum, 0)
                Mod_Math.Array_TransferSingleRowToDoubleArray(Sdum, S, nRES1)
            End If
            If R.Mcap.IsActive Then
                nRES1 += 1
                ' Capacities are read through the minimum.
                R.Mcap.PassControlledToLineArray(Mcap, Sdum, -1)
                Mod_Math.Array_TransferSingleRowToDoubleArray(Sdum, S, nRES1)
            End If

            If R.VresultsLine.IsActive Then
                nRES1 += 1
                R.VresultsLine.PassControlledToLineArray(VresultsLine, Sdum, 0)
                Mod_Math.Array_TransferSingleRowToDoubleArray(Sdum, S, nRES1)
            End If

            If R.Vresults.IsActive Then
                nRES1 += 1
                R.Vresults.PassControlledToLineArray(Vresults, Sdum, 0)
                Mod_Math.Array_TransferSingleRowToDoubleArray(Sdum, S, nRES1)
            End If
            If R.VcheckResults.IsActive Then
                nRES1 += 1
                R.VcheckResults.PassControlledToLineArray(VcheckResults, Sdum, 0)
                Mod_Math.Array_TransferSingleRowToDoubleArray(Sdum, S, nRES1)
            End If
            If R.Vcap.IsActive Then
                nRES1 += 1
                R.Vcap.PassControlledToLineArray(Vcap, Sdum, -1)
                Mod_Math.Array_TransferSingleRowToDoubleArray(Sdum, S, nRES1)
            End If

            If R.DX.IsActive Then
                nRES1 += 1
                R.DX.PassControlledToLineArray(DX, Sdum, 0)
                Mod_Math.Array_TransferSingleRowToDoubleArray(Sdum, S, nRES1)
            End If
            If R.DZ.IsActive Then
                nRES1 += 1
                R.DZ.PassControlledToLineArray(DZ, Sdum, 0)
                Mod_Math.Array_TransferSingleRowToDoubleArray(Sdum, S, nRES1)
            End If
            If R.SupportR.IsActive Then
                nRES1 += 1
                R.SupportR.PassControlledToLineArray(SupportR, Sdum, 0)
                Mod_Math.Array_TransferSingleRowToDoubleArray(Sdum, S, nRES1)
            End If

            If R.SupportRL.IsActive Then
                nRES1 += 1
                R.SupportRL.PassControlledToLineArray(SupportRL, Sdum, 0)
                Mod_Math.Array_TransferSingleRowToDoubleArray(Sdum, S, nRES1)
            End If

            If R.SupportCHK.IsActive Then
                nRES1 += 1
                ' Support checks are read through the maximum.
                R.SupportCHK.PassControlledToLineArray(SupportCHK, Sdum, 1)
                Mod_Math.Array_TransferSingleRowToDoubleArray(Sdum, S, nRES1)
            End If
            If R.SupportCAPgeoSTR.IsActive Then
                nRES1 += 1
                R.SupportCAPgeoSTR.PassControlledToLineArray(SupportCAPgeoSTR, Sdum, 1)
                Mod_Math.Array_TransferSingleRowToDoubleArray(Sdum, S, nRES1)
            End If
            If R.SupportCAPstrSTR.IsActive Then
                nRES1 += 1
                R.SupportCAPstrSTR.PassControlledToLineArray(SupportCAPstrSTR, Sdum, 1)
                Mod_Math.Array_TransferSingleRowToDoubleArray(Sdum, S, nRES1)
            End If

            'STABILITY
            If R.ToeFSpas.IsActive Then
                nRES1 += 1
                ' Safety factors are read through the minimum, matching the large MinVal set by
                ' Reset.
                R.ToeFSpas.PassControlledToLineArray(ToeFSpas, Sdum, -1)
                Mod_Math.Array_TransferSingleRowToDoubleArray(Sdum, S, nRES1)
            End If
            If R.ToeFSrot.IsActive Then
                nRES1 += 1
                R.ToeFSrot.PassControlledToLineArray(ToeFSrot, Sdum, -1)
                Mod_Math.Array_TransferSingleRowToDoubleArray(Sdum, S, nRES1)
            End If
            If R.ToeFSLength.IsActive Then
                nRES1 += 1
                R.ToeFSLength.PassControlledToLineArray(ToeFSLength, Sdum, -1)
                Mod_Math.Array_TransferSingleRowToDoubleArray(Sdum, S, nRES1)
            End If

            If R.ToeFSpasMob.IsActive Then
                nRES1 += 1
                R.ToeFSpasMob.PassControlledToLineArray(ToeFSpasMob, Sdum, -1)
                Mod_Math.Array_TransferSingleRowToDoubleArray(Sdum, S, nRES1)
            End If
            If R.ToeLreq.IsActive Then
                nRES1 += 1
                ' Required embedment is read through the maximum.
                R.ToeLreq.PassControlledToLineArray(ToeLreq, Sdum, 1)
                Mod_Math.Array_TransferSingleRowToDoubleArray(Sdum, S, nRES1)
            End If

            If R.FSbasal.IsActive Then
                nRES1 += 1
                R.FSbasal.PassControlledToLineArray(FSbasal, Sdum, -1)
                Mod_Math.Array_TransferSingleRowToDoubleArray(Sdum, S, nRES1)
            End If

            If R.SlopeFS.IsActive Then
                nRES1 += 1
                R.SlopeFS.PassControlledToLineArray(SlopeFS, Sdum, -1)
                Mod_Math.Array_TransferSingleRowToDoubleArray(Sdum, S, nRES1)
            End If

            If R.HYD_FS.IsActive Then
                nRES1 += 1
                R.HYD_FS.PassControlledToLineArray(HYD_FS, Sdum, -1)
                Mod_Math.Array_TransferSingleRowToDoubleArray(Sdum, S, nRES1)
            End If

        End Sub
        ''' <summary>
        ''' Copies the per-support summary into D the same way as PassResultsToGridALL; D needs five
        ''' columns and no rows.
        ''' </summary>
        Public Sub PassSupportResultsToGrid(ByRef R As GlobalResults, ByRef D As System.Windows.Forms.DataGridView)
            D.RowHeadersWidth = 220
            Dim S(,) As String
            Try
                R.PassSupportResultsToString(R, S)
            Catch ex As Exception
            End Try
            'Now copy results to grid
            Dim IMAX, JMAX As Integer
            Dim Sdum() As String
            Dim i, j, ii, jj As Integer
            Try
                IMAX = S.GetUpperBound(1)
                JMAX = S.GetUpperBound(0)
                ReDim Sdum(JMAX - 1)
                For j = 0 To IMAX
                    For jj = 1 To JMAX
                        ii = jj - 1
                        Sdum(ii) = S(jj, j)
                    Next jj
                    D.Rows.Add(Sdum)
                    D.Rows.Item(j).HeaderCell.Value = S(0, j)
                Next j
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Rows are grouped by support position: for each index up to five rows, in the order
        ''' reaction, per-length reaction, check, GEO and STR, skipping inactive entries.
        ''' NumberOfSupportResultRows counts the same flags, so the rows fill 0 to NRES; reaching
        ''' the loop implies NRES &gt;= 0 and therefore that the arrays exist.
        ''' </summary>
        Public Sub PassSupportResultsToString(ByRef R As GlobalResults, ByRef S(,) As String) 'global
            Dim NRES As Integer
            Dim Sdum(5) As String
            Dim index As Integer
            'Preliminary analysis
            NRES = R.NumberOfSupportResultRows(R)
            If NRES < 0 Then
                ReDim S(5, 0)
                Dim nC As Integer
                For nC = 0 To Sdum.GetUpperBound(0)
                    If LangNumber = 1 Then
                        S(nC, 0) = "Risultati non disponibili"
                    Else
                        S(nC, 0) = "Results not available"
                    End If
                Next nC
                Exit Sub
            End If
            'Redimension the show matrix to number of rows_results 
            ReDim S(5, NRES)
            Dim nRES1 As Integer
            nRES1 = -1
            'Results considered in order:
            'INDIVIDUAL SUPPORTS
            For index = 0 To R.ISupportR.GetUpperBound(0)
                ' Reactions use the absolute column and the check rows the maximum column.
                If R.ISupportR(index).IsActive Then
                    nRES1 += 1
                    R.ISupportR(index).PassControlledToLineArray(ISupportR(index), Sdum, 0)
                    Mod_Math.Array_TransferSingleRowToDoubleArray(Sdum, S, nRES1)
                End If
                If R.ISupportRL(index).IsActive Then
                    nRES1 += 1
                    R.ISupportRL(index).PassControlledToLineArray(ISupportRL(index), Sdum, 0)
                    Mod_Math.Array_TransferSingleRowToDoubleArray(Sdum, S, nRES1)
                End If
                If R.ISupportCHK(index).IsActive Then
                    nRES1 += 1
                    R.ISupportCHK(index).PassControlledToLineArray(ISupportCHK(index), Sdum, 1)
                    Mod_Math.Array_TransferSingleRowToDoubleArray(Sdum, S, nRES1)
                End If
                If R.ISupportCAPgeoSTR(index).IsActive Then
                    nRES1 += 1
                    R.ISupportCAPgeoSTR(index).PassControlledToLineArray(ISupportCAPgeoSTR(index), Sdum, 1)
                    Mod_Math.Array_TransferSingleRowToDoubleArray(Sdum, S, nRES1)
                End If
                If R.ISupportCAPstrSTR(index).IsActive Then
                    nRES1 += 1
                    R.ISupportCAPstrSTR(index).PassControlledToLineArray(ISupportCAPstrSTR(index), Sdum, 1)
                    Mod_Math.Array_TransferSingleRowToDoubleArray(Sdum, S, nRES1)
                End If
            Next index
        End Sub

        ''' <summary>
        ''' Copies the wall-only summary into D the same way as PassResultsToGridALL.
        ''' </summary>
        Public Sub PassResultsToGridWallDetail(ByRef R As GlobalResults, ByRef D As System.Windows.Forms.DataGridView)
            D.RowHeadersWidth = 220
            Dim S(,) As String
            Try
                R.PassWallResultsToString(R, S)
            Catch ex As Exception
            End Try
            'Now copy results to grid
            Dim IMAX, JMAX As Integer
            Dim Sdum() As String
            Dim i, j, ii, jj As Integer
            Try
                IMAX = S.GetUpperBound(1)
                JMAX = S.GetUpperBound(0)
                ReDim Sdum(JMAX - 1)
                For j = 0 To IMAX
                    For jj = 1 To JMAX
                        ii = jj - 1
                        Sdum(ii) = S(jj, j)
                    Next jj
                    D.Rows.Add(Sdum)
                    D.Rows.Item(j).HeaderCell.Value = S(0, j)
                Next j
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Wall-only summary in which Mresults yields three rows, absolute, maximum and minimum,
        ''' and NumberOfResultRowsWall counts Mresults three times to match. With name "Wall Moment"
        ''' and unit U the labels read "Wall Moment ABS (U)", "Wall Moment +M (U)" and "Wall Moment
        ''' -M (U)".
        ''' </summary>
        Public Sub PassWallResultsToString(ByRef R As GlobalResults, ByRef S(,) As String) 'global
            Dim NRES As Integer
            Dim Sdum(5) As String
            'Preliminary analysis
            NRES = R.NumberOfResultRowsWall(R)
            If NRES < 0 Then
                ReDim S(5, 0)
                Dim nC As Integer
                For nC = 0 To Sdum.GetUpperBound(0)
                    If LangNumber = 1 Then
                        S(nC, 0) = "Risultati non disponibili"
                    Else
                        S(nC, 0) = "Results not available"
                    End If
                Next nC
                Exit Sub
            End If
            'Redimension the show matrix to number of rows_results 
            ReDim S(5, NRES)
            Dim nRES1 As Integer
            nRES1 = -1
            'Results considered in order:
            'WALL GENERAL
            If R.Mresults.IsActive Then
                nRES1 += 1
                R.Mresults.PassControlledToLineArray(Mresults, Sdum, 0)
                ' Replaces the label from PassControlledToLineArray, which would be the same for
                ' all three moment rows.
                Sdum(0) = Mresults.Name & " ABS (" & Mresults.MyUnit & ")"
                Mod_Math.Array_TransferSingleRowToDoubleArray(Sdum, S, nRES1)
            End If
            If R.Mresults.IsActive Then
                nRES1 += 1
                R.Mresults.PassControlledToLineArray(Mresults, Sdum, 1)
                Sdum(0) = Mresults.Name & " +M (" & Mresults.MyUnit & ")"
                Mod_Math.Array_TransferSingleRowToDoubleArray(Sdum, S, nRES1)
            End If
            If R.Mresults.IsActive Then
                nRES1 += 1
                R.Mresults.PassControlledToLineArray(Mresults, Sdum, -1)
                Sdum(0) = Mresults.Name & " -M (" & Mresults.MyUnit & ")"
                Mod_Math.Array_TransferSingleRowToDoubleArray(Sdum, S, nRES1)
            End If
            If R.McheckResults.IsActive Then
                nRES1 += 1
                R.McheckResults.PassControlledToLineArray(McheckResults, Sdum, 0)
                Mod_Math.Array_TransferSingleRowToDoubleArray(Sdum, S, nRES1)
            End If
            If R.Mcap.IsActive Then
                nRES1 += 1
                R.Mcap.PassControlledToLineArray(Mcap, Sdum, -1)
                Mod_Math.Array_TransferSingleRowToDoubleArray(Sdum, S, nRES1)
            End If

            If R.Vresults.IsActive Then
                nRES1 += 1
                R.Vresults.PassControlledToLineArray(Vresults, Sdum, 0)
                Mod_Math.Array_TransferSingleRowToDoubleArray(Sdum, S, nRES1)
            End If
            If R.VcheckResults.IsActive Then
                nRES1 += 1
                R.VcheckResults.PassControlledToLineArray(VcheckResults, Sdum, 0)
                Mod_Math.Array_TransferSingleRowToDoubleArray(Sdum, S, nRES1)
            End If
            If R.Vcap.IsActive Then
                nRES1 += 1
                R.Vcap.PassControlledToLineArray(Vcap, Sdum, -1)
                Mod_Math.Array_TransferSingleRowToDoubleArray(Sdum, S, nRES1)
            End If
        End Sub
        ''' <summary>
        ''' Returns the index of the last row, the active count minus one, so none active gives -1
        ''' and three active give 2. The flags counted must be exactly those written by
        ''' PassResultsToString, or S would be too small or end with empty rows.
        ''' </summary>
        Public Function NumberOfResultRowsGLOBAL(ByRef R As GlobalResults) As Integer
            Dim Value As Integer = -1
            If R.Mresults.IsActive Then Value += 1
            If R.MresultsLine.IsActive Then Value += 1
            If R.McheckResults.IsActive Then Value += 1
            If R.Mcap.IsActive Then Value += 1

            If R.Vresults.IsActive Then Value += 1
            If R.VresultsLine.IsActive Then Value += 1
            If R.VcheckResults.IsActive Then Value += 1
            If R.Vcap.IsActive Then Value += 1

            If R.DX.IsActive Then Value += 1
            If R.DZ.IsActive Then Value += 1
            If R.SupportR.IsActive Then Value += 1
            If R.SupportRL.IsActive Then Value += 1
            If R.SupportCHK.IsActive Then Value += 1
            If R.SupportCAPgeoSTR.IsActive Then Value += 1
            If R.SupportCAPstrSTR.IsActive Then Value += 1

            If R.ToeFSpas.IsActive Then Value += 1
            If R.ToeFSrot.IsActive Then Value += 1
            If R.ToeFSLength.IsActive Then Value += 1
            If R.ToeFSpasMob.IsActive Then Value += 1

            If R.ToeLreq.IsActive Then Value += 1
            If R.FSbasal.IsActive Then Value += 1
            If R.SlopeFS.IsActive Then Value += 1
            If R.HYD_FS.IsActive Then Value += 1
            Return Value
        End Function
        ''' <summary>
        ''' Same convention over the per-support arrays; arrays left Nothing throw on GetUpperBound
        ''' and the Catch returns -1, which produces the "not available" row.
        ''' </summary>
        Public Function NumberOfSupportResultRows(ByRef R As GlobalResults) As Integer
            Dim Value As Integer = -1
            Dim index As Integer
            Try
                For index = 0 To R.ISupportR.GetUpperBound(0)
                    If R.ISupportR(index).IsActive Then Value += 1
                    If R.ISupportRL(index).IsActive Then Value += 1
                    If R.ISupportCHK(index).IsActive Then Value += 1
                    If R.ISupportCAPgeoSTR(index).IsActive Then Value += 1
                    If R.ISupportCAPstrSTR(index).IsActive Then Value += 1
                Next index
            Catch ex As Exception
            End Try

            Return Value
        End Function
        ''' <summary>
        ''' Counts Mresults three times because PassWallResultsToString writes its absolute, maximum
        ''' and minimum rows.
        ''' </summary>
        Public Function NumberOfResultRowsWall(ByRef R As GlobalResults) As Integer
            Dim Value As Integer = -1
            'no of results for each section.
            If R.Mresults.IsActive Then Value += 1
            If R.Mresults.IsActive Then Value += 1
            If R.Mresults.IsActive Then Value += 1
            If R.McheckResults.IsActive Then Value += 1
            If R.Mcap.IsActive Then Value += 1

            If R.Vresults.IsActive Then Value += 1
            If R.VcheckResults.IsActive Then Value += 1
            If R.Vcap.IsActive Then Value += 1
            Return Value
        End Function
        ''' <summary>
        ''' Moment-versus-stage table for all sections. One column per section is added, titled with
        ''' DesignSections(NCOL - 1).Name, so S must hold one slot per section after the label and D
        ''' should start without columns.
        ''' </summary>
        Public Sub PassResultsToGridWallvsStage(ByRef R As GlobalResults, ByRef D As System.Windows.Forms.DataGridView, ByVal iW As Integer)
            D.RowHeadersWidth = 220
            Dim S(,) As String
            Try
                CreateSummaryTableWallMvsStage(DesignSections, 0, -1, S, 0)
            Catch ex As Exception
            End Try
            'Now copy results to grid
            Dim IMAX, JMAX, NCOL As Integer
            Dim Sdum() As String
            Dim i, j, ii, jj As Integer
            Try
                IMAX = S.GetUpperBound(1)
                JMAX = S.GetUpperBound(0)
                For NCOL = 1 To JMAX
                    D.Columns.Add("COL" & NCOL, DesignSections(NCOL - 1).Name)
                    ' Non-sortable columns keep the rows in stage order when a header is clicked.
                    D.Columns(NCOL - 1).SortMode = DataGridViewColumnSortMode.NotSortable
                Next NCOL
                ReDim Sdum(JMAX - 1)
                For j = 0 To IMAX
                    For jj = 1 To JMAX
                        ii = jj - 1
                        Sdum(ii) = S(jj, j)
                    Next jj
                    D.Rows.Add(Sdum)
                    D.Rows.Item(j).HeaderCell.Value = S(0, j)
                Next j
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Support reaction-versus-stage table for all sections, one column per section as in the
        ''' moment table.
        ''' </summary>
        Public Sub PassResultsToGridSupportsVsStage(ByRef R As GlobalResults, ByRef D As System.Windows.Forms.DataGridView)
            D.RowHeadersWidth = 220
            Dim S(,) As String
            Try
                CreateSummaryTableSupportRLvsStage(DesignSections, -1, S, 0)
            Catch ex As Exception
            End Try
            'Now copy results to grid
            Dim IMAX, JMAX, NCOL As Integer
            Dim Sdum() As String
            Dim i, j, ii, jj As Integer
            Try
                IMAX = S.GetUpperBound(1)
                JMAX = S.GetUpperBound(0)
                For NCOL = 1 To JMAX
                    D.Columns.Add("COL" & NCOL, DesignSections(NCOL - 1).Name)
                    D.Columns(NCOL - 1).SortMode = DataGridViewColumnSortMode.NotSortable
                Next NCOL
                ReDim Sdum(JMAX - 1)
                For j = 0 To IMAX
                    For jj = 1 To JMAX
                        ii = jj - 1
                        Sdum(ii) = S(jj, j)
                    Next jj
                    D.Rows.Add(Sdum)
                    D.Rows.Item(j).HeaderCell.Value = S(0, j)
                Next j
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' One section's support reactions per stage. Column titles are built here from each
        ''' support's level Z and, for total reactions, its S, both rounded to three decimals;
        ''' PerUnitLB selects per-length units. In English with Z = -2.5 and per-length units the
        ''' title is "Support #0 Reaction (EL= -2.5) " followed by the project's force/length units.
        ''' With no supports a single placeholder column is added.
        ''' </summary>
        Public Sub PassResultsToGridSupportsVsStageDS(ByRef R As GlobalResults, ByRef D As System.Windows.Forms.DataGridView, ByRef DS As DesignSection, ByVal PerUnitLB As Boolean)
            D.RowHeadersWidth = 220
            Dim S(,) As String
            Dim TITLE As String
            Dim SPNmax As Integer = -1
            Try
                GenerateSupportRvsStageTable(DS.Supports, DS, S, PerUnitLB)
            Catch ex As Exception
            End Try
            Try
                ' A Nothing Supports array counts as no supports and selects the placeholder
                ' column.
                SPNmax = DS.Supports.GetUpperBound(0)
            Catch ex As Exception
                SPNmax = -1
            End Try
            'Now copy results to grid
            Dim IMAX, JMAX, NCOL, nSP As Integer
            Dim Sdum() As String
            Dim i, j, ii, jj As Integer
            Try
                IMAX = S.GetUpperBound(1)
                JMAX = S.GetUpperBound(0)
                If SPNmax >= 0 Then
                    ' Column NCOL shows support NCOL - 1, so S needs one slot per support;
                    ' supports are numbered from 0 in these titles.
                    For NCOL = 1 To JMAX
                        nSP = NCOL - 1
                        If LangNumber = 1 Then
                            If PerUnitLB Then
                                TITLE = "Supporto " & nSP & " Reazione (z= " & Math.Round(DS.Supports(nSP).Z, 3) & ") " & GeneralInfo.UnitF & "/" & GeneralInfo.UnitL
                            Else
                                TITLE = "Supporto " & nSP & " Reazione (z= " & Math.Round(DS.Supports(nSP).Z, 3) & ") " & GeneralInfo.UnitF & " at " & Math.Round(DS.Supports(nSP).S, 3) & " " & GeneralInfo.UnitL
                            End If
                        Else
                            If PerUnitLB Then
                                TITLE = "Support #" & nSP & " Reaction (EL= " & Math.Round(DS.Supports(nSP).Z, 3) & ") " & GeneralInfo.UnitF & "/" & GeneralInfo.UnitL
                            Else
                                TITLE = "Support #" & nSP & " Reaction (EL= " & Math.Round(DS.Supports(nSP).Z, 3) & ") " & GeneralInfo.UnitF & " at " & Math.Round(DS.Supports(nSP).S, 3) & " " & GeneralInfo.UnitL
                            End If
                        End If
                        D.Columns.Add("COL" & nSP, TITLE)
                        D.Columns(nSP).SortMode = DataGridViewColumnSortMode.NotSortable
                    Next NCOL
                Else
                    If LangNumber = 1 Then
                        TITLE = "Nessun supporto"
                    Else
                        TITLE = "No Supports"
                    End If
                    D.Columns.Add("COL1", TITLE)
                End If
                ReDim Sdum(JMAX - 1)
                For j = 0 To IMAX
                    For jj = 1 To JMAX
                        ii = jj - 1
                        Sdum(ii) = S(jj, j)
                    Next jj
                    D.Rows.Add(Sdum)
                    D.Rows.Item(j).HeaderCell.Value = S(0, j)
                Next j
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' One section's support stress checks per stage, titled from each support's level Z; the
        ''' placeholder column appears when there are no supports.
        ''' </summary>
        Public Sub PassResultsToGridSupportCheckVsStageDS(ByRef R As GlobalResults, ByRef D As System.Windows.Forms.DataGridView, ByRef DS As DesignSection, ByVal PerUnitLB As Boolean)
            D.RowHeadersWidth = 220
            Dim S(,) As String
            Dim TITLE As String
            Dim SPNmax As Integer = -1
            Try
                GenerateSupportCheckvsStageTable(DS.Supports, DS, S)
            Catch ex As Exception
            End Try
            Try
                SPNmax = DS.Supports.GetUpperBound(0)
            Catch ex As Exception
                SPNmax = -1
            End Try
            'Now copy results to grid
            Dim IMAX, JMAX, NCOL, nSP As Integer
            Dim Sdum() As String
            Dim i, j, ii, jj As Integer
            Try
                IMAX = S.GetUpperBound(1)
                JMAX = S.GetUpperBound(0)
                If SPNmax >= 0 Then
                    For NCOL = 1 To JMAX
                        nSP = NCOL - 1
                        If LangNumber = 1 Then
                            TITLE = "TSF Supporto " & nSP & "(z= " & Math.Round(DS.Supports(nSP).Z, 3) & ") "
                        Else
                            TITLE = "Stress-check Support #" & nSP & "(EL= " & Math.Round(DS.Supports(nSP).Z, 3) & ") "
                        End If
                        D.Columns.Add("COL" & nSP, TITLE)
                        D.Columns(nSP).SortMode = DataGridViewColumnSortMode.NotSortable
                    Next NCOL
                Else
                    If LangNumber = 1 Then
                        TITLE = "Nessun supporto"
                    Else
                        TITLE = "No Supports"
                    End If
                    D.Columns.Add("COL1", TITLE)
                End If
                ReDim Sdum(JMAX - 1)
                For j = 0 To IMAX
                    For jj = 1 To JMAX
                        ii = jj - 1
                        Sdum(ii) = S(jj, j)
                    Next jj
                    D.Rows.Add(Sdum)
                    D.Rows.Item(j).HeaderCell.Value = S(0, j)
                Next j
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Shear-versus-stage table for all sections, built like the moment table.
        ''' </summary>
        Public Sub PassResultsToGridWallShearvsStage(ByRef R As GlobalResults, ByRef D As System.Windows.Forms.DataGridView, ByVal iW As Integer)
            D.RowHeadersWidth = 220
            Dim S(,) As String
            Try
                CreateSummaryTableWallVvsStage(DesignSections, 0, -1, S, 0, False)
            Catch ex As Exception
            End Try
            'Now copy results to grid
            Dim IMAX, JMAX, NCOL As Integer
            Dim Sdum() As String
            Dim i, j, ii, jj As Integer
            Try
                IMAX = S.GetUpperBound(1)
                JMAX = S.GetUpperBound(0)
                For NCOL = 1 To JMAX
                    D.Columns.Add("COL" & NCOL, DesignSections(NCOL - 1).Name)
                    D.Columns(NCOL - 1).SortMode = DataGridViewColumnSortMode.NotSortable
                Next NCOL
                ReDim Sdum(JMAX - 1)
                For j = 0 To IMAX
                    For jj = 1 To JMAX
                        ii = jj - 1
                        Sdum(ii) = S(jj, j)
                    Next jj
                    D.Rows.Add(Sdum)
                    D.Rows.Item(j).HeaderCell.Value = S(0, j)
                Next j
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Copies the per-stage toe safety factor table for one stage list into D.
        ''' </summary>
        Public Sub PassToeFSResultsToGrid(ByRef D As System.Windows.Forms.DataGridView, ByRef ST() As Stage)
            'To obtain a summary table for the stability results only
            D.RowHeadersWidth = 220
            Dim S(,) As String
            Try
                GenerateToeFStable(ST, S)
            Catch ex As Exception
            End Try
            'Now copy results to grid
            Dim IMAX, JMAX As Integer
            Dim Sdum() As String
            Dim i, j, ii, jj As Integer
            Try
                IMAX = S.GetUpperBound(1)
                JMAX = S.GetUpperBound(0)
                ReDim Sdum(JMAX - 1)
                For j = 0 To IMAX
                    For jj = 1 To JMAX
                        ii = jj - 1

                        Sdum(ii) = S(jj, j)

                    Next jj
                    D.Rows.Add(Sdum)
                    D.Rows.Item(j).HeaderCell.Value = S(0, j)
                Next j
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Seven slots per stage: label, overall toe FS, passive, rotation and embedment factors,
        ''' mobilised passive factor and FS_Active. Values are rounded to three decimals and stored
        ''' as text, so 1.23456 shows as 1.235. Non-conventional stages get "N/A" in slots 1–4; the
        ''' overall slot stays empty when no classic check is selected.
        ''' </summary>
        Public Sub GenerateToeFStable(ByRef ST() As Stage, ByRef S(,) As String)
            Try
                Dim i, MaxIndex As Integer
                MaxIndex = ST.GetUpperBound(0)
                ReDim S(6, MaxIndex)
                For i = 0 To MaxIndex
                    If LangNumber = 1 Then
                        S(0, i) = "Fase " & i
                    Else
                        S(0, i) = "Stage " & i
                    End If

                    If ST(i).UseConventional Then
                        If ST(i).Use_FS_Embed Or ST(i).Use_FS_PAS = True Or ST(i).Use_FS_ROT = True Then
                            ' The overall factor is shown when any of the three classic checks is
                            ' selected.
                            S(1, i) = Math.Round(ST(i).ToeFS, 3)
                        End If
                        If ST(i).Use_FS_PAS Then
                            S(2, i) = Math.Round(ST(i).ToeFSpas, 3)
                        Else
                            S(2, i) = "N/A"
                        End If
                        If ST(i).Use_FS_ROT Then
                            S(3, i) = Math.Round(ST(i).ToeFSrot, 3)
                        Else
                            S(3, i) = "N/A"
                        End If
                        If ST(i).Use_FS_Embed Then
                            S(4, i) = Math.Round(ST(i).ToeFSembed, 3)
                        Else
                            S(4, i) = "N/A"
                        End If
                    Else
                        S(1, i) = "N/A"
                        S(2, i) = "N/A"
                        S(3, i) = "N/A"
                        S(4, i) = "N/A"
                    End If
                    'ToeFSpas_Mob
                    If ST(i).UseSprings Then
                        S(5, i) = Math.Round(ST(i).ToeFS_Mob, 3)
                    Else
                        S(5, i) = "N/A"
                    End If

                    If ST(i).UseSprings Then
                        ' A negative FS_Active marks a failed or unavailable calculation, so only
                        ' values of 0 or more are printed.
                        If ST(i).FS_Active >= 0 Then
                            S(6, i) = Math.Round(ST(i).FS_Active, 3)
                        Else
                            S(6, i) = "Calc. failed or N/A"
                        End If
                    Else
                        S(6, i) = "N/A"
                    End If

                Next i
            Catch ex As Exception
            End Try
        End Sub
        Public Sub PassToeFSResultsResistDriveToGrid(ByRef D As System.Windows.Forms.DataGridView, ByRef ST() As Stage)
            'To obtain a summary table for the stability results only
            D.RowHeadersWidth = 220
            Dim S(,) As String
            Try
                GenerateToeFSResistDriveTable(ST, S)
            Catch ex As Exception
            End Try
            'Now copy results to grid
            Dim IMAX, JMAX As Integer
            Dim Sdum() As String
            Dim i, j, ii, jj As Integer
            Try
                IMAX = S.GetUpperBound(1)
                JMAX = S.GetUpperBound(0)
                ReDim Sdum(JMAX - 1)
                For j = 0 To IMAX
                    For jj = 1 To JMAX
                        ii = jj - 1

                        Sdum(ii) = S(jj, j)

                    Next jj
                    D.Rows.Add(Sdum)
                    D.Rows.Item(j).HeaderCell.Value = S(0, j)
                Next j
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Eight slots per stage, each pairing two quantities as "first/second" text. The embedment
        ''' pair is ReqToe × ToeFSembed over ReqToe: ReqToe 4.2 and factor 1.5 give "6.3/4.2".
        ''' Seismic soil and water values fill the last two slots only when EQ_Use is set.
        ''' </summary>
        Public Sub GenerateToeFSResistDriveTable(ByRef ST() As Stage, ByRef S(,) As String)
            'Displays: FS(Pres/Pdr), FS(Mres/Mdr) FS(Ldes/L),FS(Pmob_res/Pmob_dr), FS_active, FSm,FSw

            Try
                Dim i, MaxIndex As Integer
                MaxIndex = ST.GetUpperBound(0)
                ReDim S(7, MaxIndex)
                For i = 0 To MaxIndex
                    If LangNumber = 1 Then
                        S(0, i) = "Fase " & i
                    Else
                        S(0, i) = "Stage " & i
                    End If
                    If ST(i).UseConventional Then
                        If ST(i).Use_FS_PAS Then
                            S(1, i) = Math.Round(ST(i).ToeFSpas_Fres, 3) & "/" & Math.Round(ST(i).ToeFSpas_Fdr, 3)
                        Else
                            S(1, i) = "N/A"
                        End If
                        If ST(i).Use_FS_ROT Then
                            S(2, i) = Math.Round(ST(i).ToeFSrot_Mres, 2) & "/" & Math.Round(ST(i).ToeFSrot_Mdr, 2)
                        Else
                            S(2, i) = "N/A"
                        End If
                        If ST(i).Use_FS_Embed Then
                            S(3, i) = Math.Round(ST(i).ReqToe * ST(i).ToeFSembed, 2) & "/" & Math.Round(ST(i).ReqToe, 2)
                            ' The test is on the formatted text, so it matches exactly when both
                            ' rounded values print as 0.
                            If S(3, i) = "0/0" Then S(3, i) = "N/A"
                        Else
                            S(3, i) = "N/A"
                        End If
                    Else
                        S(1, i) = "N/A"
                        S(2, i) = "N/A"
                        S(3, i) = "N/A"
                    End If
                    'ToeFSpas_Mob
                    If ST(i).UseSprings Then
                        S(4, i) = Math.Round(ST(i).ToeFSmob_Fres, 3) & "/" & Math.Round(ST(i).ToeFSmob_Fdr, 3)
                    Else
                        S(4, i) = "N/A"
                    End If
                    If ST(i).UseSprings Then
                        S(5, i) = Math.Round(ST(i).FS_Active_TRUE, 3) & "/" & Math.Round(ST(i).FS_Active_Theory, 3)
                    Else
                        S(5, i) = "N/A"
                    End If
                    If ST(i).EQ_Use Then
                        S(6, i) = Math.Round(ST(i).EQ_FEQsoil, 3)
                        S(7, i) = Math.Round(ST(i).EQ_FEQwater, 3)
                    Else
                        S(6, i) = "N/A"
                        S(7, i) = "N/A"
                    End If

                Next i
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Fills the all-sections table. Unit suffixes are appended to the current header text, so
        ''' a second call with UpdateMyUnitsB True appends a second suffix; D needs at least four
        ''' columns for that step.
        ''' </summary>
        Public Sub PassResultsToGridAllDesignSections(ByRef R As GlobalResults, ByRef D As System.Windows.Forms.DataGridView, ByVal UpdateMyUnitsB As Boolean)
            D.RowHeadersWidth = 220
            Dim S(,) As String
            Try
                CreateSummaryTableAllDesignSections(DesignSections, S)
            Catch ex As Exception
            End Try
            'Now copy results to grid
            Dim IMAX, JMAX As Integer
            Dim Sdum() As String
            Dim i, j, ii, jj As Integer
            Try
                IMAX = S.GetUpperBound(1)
                JMAX = S.GetUpperBound(0)
                ReDim Sdum(JMAX - 1)
                If UpdateMyUnitsB Then
                    D.Columns(0).HeaderText = D.Columns(0).HeaderText & " (" & GeneralInfo.UnitM & "/" & GeneralInfo.UnitL & ")"
                    D.Columns(1).HeaderText = D.Columns(1).HeaderText & " (" & GeneralInfo.UnitF & "/" & GeneralInfo.UnitL & ")"
                    D.Columns(2).HeaderText = D.Columns(2).HeaderText & " (" & GeneralInfo.UnitD & ")"
                    D.Columns(3).HeaderText = D.Columns(3).HeaderText & " (" & GeneralInfo.UnitF & "/" & GeneralInfo.UnitL & ")"
                End If
                For j = 0 To IMAX
                    For jj = 1 To JMAX
                        ii = jj - 1
                        Sdum(ii) = S(jj, j)
                    Next jj
                    D.Rows.Add(Sdum)
                    D.Rows.Item(j).HeaderCell.Value = S(0, j)
                Next j
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Fills the all-sections table, optionally appends unit suffixes, then marks columns for
        ''' red highlighting. In a marked column, ColLimitB True flags values at or below ColLimit
        ''' and False flags values at or above it; column 0 is coloured from each section's
        ''' calculation state instead of its value.
        ''' </summary>
        Public Sub PassResultsToGridAllDesignSectionsExtendedView(ByRef R As GlobalResults, ByRef D As System.Windows.Forms.DataGridView, ByVal UpdateMyUnitsB As Boolean, ByVal OptionIncludeWallElementsB As Boolean)
            D.RowHeadersWidth = 220
            Dim S(,) As String
            Try
                CreateSummaryTableAllDesignSectionsExtendedView(DesignSections, S, OptionIncludeWallElementsB)
            Catch ex As Exception
            End Try
            'Now copy results to grid
            Dim IMAX, JMAX As Integer
            Dim Sdum() As String
            Dim i, j, ii, jj As Integer
            Try
                IMAX = S.GetUpperBound(1)
                JMAX = S.GetUpperBound(0)
                ReDim Sdum(JMAX - 1)
                If UpdateMyUnitsB Then
                    D.Columns(1).HeaderText = D.Columns(1).HeaderText & " (" & GeneralInfo.UnitD & ")"
                    D.Columns(2).HeaderText = D.Columns(2).HeaderText & " (" & GeneralInfo.UnitD & ")"
                    D.Columns(3).HeaderText = D.Columns(3).HeaderText & " (" & GeneralInfo.UnitM & "/" & GeneralInfo.UnitL & ")"
                    D.Columns(4).HeaderText = D.Columns(4).HeaderText & " (" & GeneralInfo.UnitM & ")"
                    D.Columns(5).HeaderText = D.Columns(5).HeaderText & " (" & GeneralInfo.UnitF & "/" & GeneralInfo.UnitL & ")"
                    D.Columns(6).HeaderText = D.Columns(6).HeaderText & " (" & GeneralInfo.UnitF & ")"
                    D.Columns(12).HeaderText = D.Columns(12).HeaderText & " (" & GeneralInfo.UnitF & "/" & GeneralInfo.UnitL & ")"
                    D.Columns(13).HeaderText = D.Columns(13).HeaderText & " (" & GeneralInfo.UnitF & ")"
                    D.Columns(25).HeaderText = D.Columns(25).HeaderText & " (" & GeneralInfo.UnitL & "3/hr)"
                End If

                For j = 0 To IMAX
                    For jj = 1 To JMAX
                        ii = jj - 1
                        Sdum(ii) = S(jj, j)
                    Next jj
                    D.Rows.Add(Sdum)
                    D.Rows.Item(j).HeaderCell.Value = S(0, j)
                Next j
            Catch ex As Exception
            End Try
            'Color some cells in table
            Dim nC, nCMAX As Integer
            Dim MyCol() As Boolean
            Dim ColLimit() As Double
            Dim ColLimitB() As Boolean
            ' The flag arrays are sized from the grid's column count and indexes up to 26 are
            ' assigned outside any Try, so the grid must have at least 27 columns.
            nCMAX = D.Columns.Count - 1
            ReDim MyCol(nCMAX)
            ReDim ColLimit(nCMAX)
            ReDim ColLimitB(nCMAX)
            nC = 0
            MyCol(nC) = True
            ColLimit(nC) = 1.0
            ColLimitB(nC) = False
            ' Columns 0 and 7–11, and below 14–16, are flagged when their value is 1.0 or more.
            nC = 7
            MyCol(nC) = True
            ColLimit(nC) = 1.0
            ColLimitB(nC) = False
            nC = 8
            MyCol(nC) = True
            ColLimit(nC) = 1.0
            ColLimitB(nC) = False
            nC = 9
            MyCol(nC) = True
            ColLimit(nC) = 1.0
            ColLimitB(nC) = False
            nC = 10
            MyCol(nC) = True
            ColLimit(nC) = 1.0
            ColLimitB(nC) = False
            nC = 11
            MyCol(nC) = True
            ColLimit(nC) = 1.0
            ColLimitB(nC) = False

            nC = 14
            MyCol(nC) = True
            ColLimit(nC) = 1.0
            ColLimitB(nC) = False
            nC = 15
            MyCol(nC) = True
            ColLimit(nC) = 1.0
            ColLimitB(nC) = False
            nC = 16
            MyCol(nC) = True
            ColLimit(nC) = 1.0
            ColLimitB(nC) = False
            ' Columns 17–20, 22 and 24 are flagged at 1.0 or below, columns 23 and 26 at 1.05 or
            ' below; 1.04 in column 23 turns red, 1.06 does not.
            nC = 17
            MyCol(nC) = True
            ColLimit(nC) = 1.0
            ColLimitB(nC) = True
            nC = 18
            MyCol(nC) = True
            ColLimit(nC) = 1.0
            ColLimitB(nC) = True
            nC = 19
            MyCol(nC) = True
            ColLimit(nC) = 1.0
            ColLimitB(nC) = True
            nC = 20
            MyCol(nC) = True
            ColLimit(nC) = 1.0
            ColLimitB(nC) = True
            nC = 22
            MyCol(nC) = True
            ColLimit(nC) = 1.0
            ColLimitB(nC) = True
            nC = 23
            MyCol(nC) = True
            ColLimit(nC) = 1.05
            ColLimitB(nC) = True
            nC = 24
            MyCol(nC) = True
            ColLimit(nC) = 1.0
            ColLimitB(nC) = True
            nC = 26
            MyCol(nC) = True
            ColLimit(nC) = 1.05
            ColLimitB(nC) = True
            ColorDatagridViewCellsAllCellsALlDS(D, MyCol, DesignSections, ColLimit, ColLimitB, True)
        End Sub
        ''' <summary>
        ''' Per-stage version for one section. The builder overload taking iW is used only when the
        ''' right wall is in use and iW is not negative; otherwise the section is tabulated without
        ''' a wall index. Unit headers and colour limits match the all-sections view, but colouring
        ''' follows DS.Stages, so grid rows must be the stages in order.
        ''' </summary>
        Public Sub PassResultsToGridAllDesignSectionsExtendedViewOneDS(ByRef R As GlobalResults, ByRef D As System.Windows.Forms.DataGridView, ByRef DS As DesignSection, ByRef UpdateMyUnitsB As Boolean, ByRef OptionIncludeWallElementsB As Boolean, ByRef iW As Integer)
            D.RowHeadersWidth = 220
            Dim S(,) As String
            If Not DS.UseRightWall Or iW < 0 Then
                Try
                    CreateSummaryTableAllDesignSectionsExtendedViewOneDS(DS, S, OptionIncludeWallElementsB)
                Catch ex As Exception
                End Try
            Else
                Try
                    CreateSummaryTableAllDesignSectionsExtendedViewOneDS(DS, S, OptionIncludeWallElementsB, iW)
                Catch ex As Exception
                End Try
            End If
            'Now copy results to grid
            Dim IMAX, JMAX As Integer
            Dim Sdum() As String
            Dim i, j, ii, jj As Integer
            Try
                ' Here the header update has its own Try, so a grid with too few columns still
                ' receives its rows.
                If UpdateMyUnitsB Then
                    D.Columns(1).HeaderText = D.Columns(1).HeaderText & " (" & GeneralInfo.UnitD & ")"
                    D.Columns(2).HeaderText = D.Columns(2).HeaderText & " (" & GeneralInfo.UnitD & ")"
                    D.Columns(3).HeaderText = D.Columns(3).HeaderText & " (" & GeneralInfo.UnitM & "/" & GeneralInfo.UnitL & ")"
                    D.Columns(4).HeaderText = D.Columns(4).HeaderText & " (" & GeneralInfo.UnitM & ")"
                    D.Columns(5).HeaderText = D.Columns(5).HeaderText & " (" & GeneralInfo.UnitF & "/" & GeneralInfo.UnitL & ")"
                    D.Columns(6).HeaderText = D.Columns(6).HeaderText & " (" & GeneralInfo.UnitF & ")"
                    D.Columns(12).HeaderText = D.Columns(12).HeaderText & " (" & GeneralInfo.UnitF & "/" & GeneralInfo.UnitL & ")"
                    D.Columns(13).HeaderText = D.Columns(13).HeaderText & " (" & GeneralInfo.UnitF & ")"
                    D.Columns(25).HeaderText = D.Columns(25).HeaderText & " (" & GeneralInfo.UnitL & "3/hr)"
                End If
            Catch ex As Exception
            End Try
            Try
                IMAX = S.GetUpperBound(1)
                JMAX = S.GetUpperBound(0)
                ReDim Sdum(JMAX - 1)
                For j = 0 To IMAX
                    For jj = 1 To JMAX
                        ii = jj - 1
                        Sdum(ii) = S(jj, j)
                    Next jj
                    D.Rows.Add(Sdum)
                    D.Rows.Item(j).HeaderCell.Value = S(0, j)
                Next j
            Catch ex As Exception
            End Try
            'Color some cells in table
            Dim nC, nCMAX As Integer
            Dim MyCol() As Boolean
            Dim ColLimit() As Double
            Dim ColLimitB() As Boolean
            nCMAX = D.Columns.Count - 1
            ReDim MyCol(nCMAX)
            ReDim ColLimit(nCMAX)
            ReDim ColLimitB(nCMAX)
            nC = 0
            MyCol(nC) = True
            ColLimit(nC) = 1.0
            ColLimitB(nC) = False
            nC = 7
            MyCol(nC) = True
            ColLimit(nC) = 1.0
            ColLimitB(nC) = False
            nC = 8
            MyCol(nC) = True
            ColLimit(nC) = 1.0
            ColLimitB(nC) = False
            nC = 9
            MyCol(nC) = True
            ColLimit(nC) = 1.0
            ColLimitB(nC) = False
            nC = 10
            MyCol(nC) = True
            ColLimit(nC) = 1.0
            ColLimitB(nC) = False
            nC = 11
            MyCol(nC) = True
            ColLimit(nC) = 1.0
            ColLimitB(nC) = False

            nC = 14
            MyCol(nC) = True
            ColLimit(nC) = 1.0
            ColLimitB(nC) = False
            nC = 15
            MyCol(nC) = True
            ColLimit(nC) = 1.0
            ColLimitB(nC) = False
            nC = 16
            MyCol(nC) = True
            ColLimit(nC) = 1.0
            ColLimitB(nC) = False
            nC = 17
            MyCol(nC) = True
            ColLimit(nC) = 1.0
            ColLimitB(nC) = True
            nC = 18
            MyCol(nC) = True
            ColLimit(nC) = 1.0
            ColLimitB(nC) = True
            nC = 19
            MyCol(nC) = True
            ColLimit(nC) = 1.0
            ColLimitB(nC) = True
            nC = 20
            MyCol(nC) = True
            ColLimit(nC) = 1.0
            ColLimitB(nC) = True
            nC = 22
            MyCol(nC) = True
            ColLimit(nC) = 1.0
            ColLimitB(nC) = True
            nC = 23
            MyCol(nC) = True
            ColLimit(nC) = 1.05
            ColLimitB(nC) = True
            nC = 24
            MyCol(nC) = True
            ColLimit(nC) = 1.0
            ColLimitB(nC) = True
            nC = 26
            MyCol(nC) = True
            ColLimit(nC) = 1.05
            ColLimitB(nC) = True
            ColorDatagridViewCellsAllCellsALlStages(D, MyCol, DS.Stages, ColLimit, ColLimitB, True)
        End Sub

        ''' <summary>
        ''' Fills two grids for one wall of one section from matrices S1 and S2 built together.
        ''' Windex 0 uses the left stages, 1 the right stages from StagesR; any other value leaves
        ''' both matrices Nothing, so the grids are only cleared. Empty cells show "N/A"; both grids
        ''' need columns 2, 5 and 6.
        ''' </summary>
        Public Sub PassResultsToGridKaKpOneDSOneWall(ByRef DD As System.Windows.Forms.DataGridView, ByRef DU As System.Windows.Forms.DataGridView, ByRef DS As DesignSection, ByRef UpdateMyUnitsB As Boolean, ByRef Windex As Integer, ByRef MyB As Boring)
            'Showing the table for only ONE design section and one Wall at the time
            Dim S1(,), S2(,) As String
            Dim MySoil As Integer = Return_CurrentUserSoilCode(DS)
            If Windex = 0 Then
                Try
                    GenerateStageAngleKaKpAssumptionsTable(S1, S2, DS, DS.Stages, MyB, DS.MyWall(Windex), DS.Water(Windex), False, Soils, MySoil, Windex)
                Catch ex As Exception
                End Try
            ElseIf Windex = 1 Then
                Try
                    GenerateStageAngleKaKpAssumptionsTable(S1, S2, DS, DS.StagesR, MyB, DS.MyWall(Windex), DS.Water(Windex), False, Soils, MySoil, Windex)
                Catch ex As Exception
                End Try
            End If

            'Now copy results to grid
            Try
                DD.Rows.Clear()
            Catch ex As Exception
            End Try
            Try
                DU.Rows.Clear()
            Catch ex As Exception
            End Try
            Dim IMAX, JMAX As Integer
            Dim Sdum() As String
            Dim i, j, ii, jj As Integer
            Try
                IMAX = S1.GetUpperBound(1)
                JMAX = S1.GetUpperBound(0)
                DD.RowHeadersWidth = 130
                ReDim Sdum(JMAX - 1)
                DD.Columns(2).DefaultCellStyle.WrapMode = DataGridViewTriState.True
                DD.Columns(2).Width = 200
                If UpdateMyUnitsB Then
                    DD.Columns(5).HeaderText = DD.Columns(5).HeaderText & " (" & GeneralInfo.UnitS & ")"
                    DD.Columns(6).HeaderText = DD.Columns(6).HeaderText & " (" & GeneralInfo.UnitS & ")"
                End If
                For j = 0 To IMAX
                    For jj = 1 To JMAX
                        ii = jj - 1
                        Sdum(ii) = S1(jj, j)
                        ' Blank cells are shown as "N/A" so missing values are visible.
                        If Sdum(ii) = "" Then
                            Sdum(ii) = "N/A"
                        End If
                    Next jj
                    DD.Rows.Add(Sdum)
                    DD.Rows.Item(j).HeaderCell.Value = S1(0, j)
                Next j
            Catch ex As Exception
            End Try
            'Downstream
            Try
                IMAX = S2.GetUpperBound(1)
                JMAX = S2.GetUpperBound(0)
                DU.Columns(2).DefaultCellStyle.WrapMode = DataGridViewTriState.True
                DU.Columns(2).Width = 200
                ReDim Sdum(JMAX - 1)
                DU.RowHeadersWidth = 130
                If UpdateMyUnitsB Then
                    DU.Columns(5).HeaderText = DU.Columns(5).HeaderText & " (" & GeneralInfo.UnitS & ")"
                    DU.Columns(6).HeaderText = DU.Columns(6).HeaderText & " (" & GeneralInfo.UnitS & ")"
                End If
                For j = 0 To IMAX
                    For jj = 1 To JMAX
                        ii = jj - 1
                        Sdum(ii) = S2(jj, j)
                        If Sdum(ii) = "" Then
                            Sdum(ii) = "N/A"
                        End If
                    Next jj
                    DU.Rows.Add(Sdum)
                    DU.Rows.Item(j).HeaderCell.Value = S2(0, j)
                Next j
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Rebuilds DD from scratch: rows and columns are cleared and the columns are created while
        ''' the first row is copied. Grid column 0 is the wall; each later slot jj names wall
        ''' element WEL(ISTconsidered(jj - 2)), so ISTconsidered maps table slots to element
        ''' indexes, and jj = 3 shows element ISTconsidered(1).
        ''' </summary>
        Public Sub PassResultsToGridOneWallShearReinforcement(ByRef DD As System.Windows.Forms.DataGridView, ByRef W As Wall, ByRef MyI As ProjectInformation, ByRef OptionIncludeWallElementsB As Boolean, ByVal Windex As Integer, ByRef WEL() As WallElement)
            'Showing the table for only ONE design section and one Wall at the time
            Dim S(,) As String
            Dim ISTconsidered() As Integer

            Dim nWE As Integer = -1 'wall element to consider, simply a datum of the index in wall elements to consider
            Try
                GenerateWallReinforcementSummaryTable(W, S, MyI, OptionIncludeWallElementsB, Windex, WEL, ISTconsidered)
            Catch ex As Exception
            End Try
            'no. of wall elements to consider if required (not all are considered in concrete stress-check)
            Try
                nWE = WEL.GetUpperBound(0)
                nWE = ISTconsidered.GetUpperBound(0)
            Catch ex As Exception
                nWE = -1
            End Try

            'Now copy results to grid
            Try
                DD.Rows.Clear()
            Catch ex As Exception
            End Try
            Try
                DD.Columns.Clear()
            Catch ex As Exception
            End Try
            Dim IMAX, JMAX As Integer
            Dim Sdum() As String
            Dim i, j, ii, jj As Integer
            Try
                IMAX = S.GetUpperBound(1)
                JMAX = S.GetUpperBound(0)
                DD.RowHeadersWidth = 300
                ReDim Sdum(JMAX - 1)
                For j = 0 To IMAX
                    For jj = 1 To JMAX
                        ' Columns are created only while copying row 0, one per slot.
                        If j = 0 Then
                            If jj = 1 Then
                                DD.Columns.Add("COL" & jj, "Wall " & W.Name)
                                DD.Columns(jj - 1).SortMode = DataGridViewColumnSortMode.NotSortable
                                DD.Columns(0).DefaultCellStyle.WrapMode = DataGridViewTriState.True
                                DD.Columns(0).Width = 150
                            End If
                            If jj > 1 Then
                                DD.Columns.Add("COL" & jj, "Wall elem. " & WEL(ISTconsidered(jj - 2)).Name)
                                DD.Columns(jj - 1).SortMode = DataGridViewColumnSortMode.NotSortable
                                DD.Columns(jj - 1).Width = 150
                            End If
                        End If
                        ii = jj - 1

                        Sdum(ii) = S(jj, j)

                        If Sdum(ii) = "" Then
                            Sdum(ii) = "N/A"
                        End If
                    Next jj
                    DD.Rows.Add(Sdum)
                    DD.Rows.Item(j).HeaderCell.Value = S(0, j)
                Next j
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Uses the wall-only table unless wall elements are requested and present, in which case
        ''' the elements, Windex and the global WallSections go to the builder. The unit step needs
        ''' columns up to 15 and columns 0–2 must exist for the width and header updates.
        ''' </summary>
        Public Sub PassResultsToGridOneWallLagging(ByRef DD As System.Windows.Forms.DataGridView, ByRef W As Wall, ByRef MyI As ProjectInformation, ByRef UpdateUnitsB As Boolean, ByRef OptionIncludeWallElementsB As Boolean, ByRef DS As DesignSection, ByRef Windex As Integer)
            Dim S(,) As String
            ' Or evaluates both operands, which is harmless here since each only reads a value.
            If Not OptionIncludeWallElementsB Or DS.WallElements Is Nothing Then
                Try
                    Lagging_GenerateSummaryTable(W, S)
                Catch ex As Exception
                End Try
            Else 'use all wall elements
                Try
                    Lagging_GenerateSummaryTable(W, S, DS.WallElements, Windex, True, WallSections)
                Catch ex As Exception
                End Try
            End If

            'Now copy results to grid
            Try
                DD.Rows.Clear()
            Catch ex As Exception
            End Try

            Dim IMAX, JMAX As Integer
            Dim Sdum() As String
            Dim i, j, ii, jj As Integer
            Try
                IMAX = S.GetUpperBound(1)
                JMAX = S.GetUpperBound(0)
                DD.RowHeadersWidth = 150
                ReDim Sdum(JMAX - 1)
                DD.Columns(0).DefaultCellStyle.WrapMode = DataGridViewTriState.True
                DD.Columns(0).Width = 100
                If UpdateUnitsB Then
                    DD.Columns(1).HeaderText = DD.Columns(1).HeaderText & " (" & MyI.UnitD & ")"
                    DD.Columns(2).HeaderText = DD.Columns(2).HeaderText & " (" & MyI.UnitSxx & "/" & MyI.UnitL & ")"
                    DD.Columns(5).HeaderText = DD.Columns(5).HeaderText & " (" & MyI.UnitL & ")"
                    DD.Columns(6).HeaderText = DD.Columns(6).HeaderText & " (" & MyI.UnitS & ")"
                    DD.Columns(7).HeaderText = DD.Columns(7).HeaderText & " (" & MyI.UnitF & ")"
                    DD.Columns(8).HeaderText = DD.Columns(8).HeaderText & " (" & MyI.UnitM & ")"
                    DD.Columns(9).HeaderText = DD.Columns(9).HeaderText & " (" & MyI.UnitF & ")"
                    DD.Columns(10).HeaderText = DD.Columns(10).HeaderText & " (" & MyI.UnitM & ")"
                    DD.Columns(11).HeaderText = DD.Columns(11).HeaderText & " (" & MyI.UnitF & ")"
                    DD.Columns(14).HeaderText = DD.Columns(14).HeaderText & " (" & MyI.UnitFy & ")"
                    DD.Columns(15).HeaderText = DD.Columns(15).HeaderText & " (" & MyI.UnitFy & ")"
                End If
                For j = 0 To IMAX
                    For jj = 1 To JMAX
                        ii = jj - 1

                        Sdum(ii) = S(jj, j)

                        If Sdum(ii) = "" Then
                            Sdum(ii) = "N/A"
                        End If
                    Next jj
                    DD.Rows.Add(Sdum)
                    DD.Rows.Item(j).HeaderCell.Value = S(0, j)
                Next j
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Crack width table from ConcreteCodes(0), the first entry of that global list; empty
        ''' cells become "N/A".
        ''' </summary>
        Public Sub PassResultsToGridOneWallCracking(ByRef DD As System.Windows.Forms.DataGridView, ByRef W As Wall, ByRef DS As DesignSection, ByRef UpdateUnitsB As Boolean, ByRef Windex As Integer, ByRef OptionIncludeWallElementsB As Boolean)
            'Showing the table for only ONE design section and one Wall at the time
            Dim S(,) As String

            Try
                ConcreteCodes(0).GenerateSummaryTable_CrackWidths(W, DS, S, False, Windex, OptionIncludeWallElementsB)
            Catch ex As Exception
            End Try

            'Now copy results to grid
            Try
                DD.Rows.Clear()
            Catch ex As Exception
            End Try

            Dim IMAX, JMAX As Integer
            Dim Sdum() As String
            Dim i, j, ii, jj As Integer
            Try
                IMAX = S.GetUpperBound(1)
                JMAX = S.GetUpperBound(0)
                DD.RowHeadersWidth = 150
                ReDim Sdum(JMAX - 1)
                For j = 0 To IMAX
                    For jj = 1 To JMAX

                        ii = jj - 1
                        Sdum(ii) = S(jj, j)

                        If Sdum(ii) = "" Then
                            Sdum(ii) = "N/A"
                        End If
                    Next jj
                    DD.Rows.Add(Sdum)
                    DD.Rows.Item(j).HeaderCell.Value = S(0, j)
                Next j
            Catch ex As Exception
            End Try

        End Sub

        ''' <summary>
        ''' Settlement and basal stability table per stage; column 0 wraps text at width 100 and
        ''' empty cells become "N/A".
        ''' </summary>
        Public Sub PassResultsToGridSettlementBasal(ByRef DD As System.Windows.Forms.DataGridView, ByRef ST() As Stage, ByRef MyI As ProjectInformation)
            'Showing the settlements comparison and basal stability failure modes
            Dim S(,) As String

            Try
                GenerateTableForSettlementsVsStages(ST, S, False)
            Catch ex As Exception
            End Try

            'Now copy results to grid
            Try
                DD.Rows.Clear()
            Catch ex As Exception
            End Try

            Dim IMAX, JMAX As Integer
            Dim Sdum() As String
            Dim i, j, ii, jj As Integer
            Try
                IMAX = S.GetUpperBound(1)
                JMAX = S.GetUpperBound(0)
                DD.RowHeadersWidth = 300
                ReDim Sdum(JMAX - 1)
                DD.Columns(0).DefaultCellStyle.WrapMode = DataGridViewTriState.True
                DD.Columns(0).Width = 100
                For j = 0 To IMAX
                    For jj = 1 To JMAX
                        ii = jj - 1
                        Sdum(ii) = S(jj, j)
                        If Sdum(ii) = "" Then
                            Sdum(ii) = "N/A"
                        End If
                    Next jj
                    DD.Rows.Add(Sdum)
                    DD.Rows.Item(j).HeaderCell.Value = S(0, j)
                Next j
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Retaining wall summary built with the global GeneralInfo and copied like the other
        ''' summaries.
        ''' </summary>
        Public Sub PassResultsToGridRetainingWall(ByRef D As System.Windows.Forms.DataGridView, ByRef R As RT_Wall, ByRef ST() As Stage)
            D.RowHeadersWidth = 140
            Dim S(,) As String
            Try
                GenerateSummaryTable_RT_Wall(R, S, ST, GeneralInfo)
            Catch ex As Exception
            End Try
            'Now copy results to grid
            Dim IMAX, JMAX As Integer
            Dim Sdum() As String
            Dim i, j, ii, jj As Integer
            Try
                IMAX = S.GetUpperBound(1)
                JMAX = S.GetUpperBound(0)
                ReDim Sdum(JMAX - 1)
                For j = 0 To IMAX
                    For jj = 1 To JMAX
                        ii = jj - 1
                        Sdum(ii) = S(jj, j)
                    Next jj
                    D.Rows.Add(Sdum)
                    D.Rows.Item(j).HeaderCell.Value = S(0, j)
                Next j
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Row 0 of S holds the column titles and is read only when InitializeNow is True; data
        ''' rows start at 1, so S row j becomes grid row j - 1. Rows are cleared on every call so
        ''' repeated calls replace the data, while columns are added only on initialisation.
        ''' </summary>
        Public Sub PassResultsToGridSlopeVsStageDS(ByRef D As System.Windows.Forms.DataGridView, ByRef DS As DesignSection, ByRef InitializeNow As Boolean)
            D.RowHeadersWidth = 220
            Dim S(,) As String
            Dim TITLE As String
            Dim SPNmax As Integer = -1

            Try
                GenerateSlopeSummaryTable(DS, S)
            Catch ex As Exception
            End Try
            ' Outside any Try, so a failure here propagates to the caller.
            D.Rows.Clear() 'must be done to refresh and restart from zero when multiple iterations of FS calculations are done
            'Now copy results to grid
            Dim IMAX, JMAX, NCOL, nSP As Integer
            Dim Sdum() As String
            Dim i, j, ii, jj As Integer
            Try
                IMAX = S.GetUpperBound(1)
                JMAX = S.GetUpperBound(0)
                If InitializeNow Then
                    For j = 1 To JMAX
                        nSP = j - 1
                        TITLE = S(j, 0)
                        D.Columns.Add("COL" & nSP, TITLE)
                        D.Columns(nSP).SortMode = DataGridViewColumnSortMode.NotSortable
                        D.Columns(nSP).Width = 50
                    Next j
                End If
                ReDim Sdum(JMAX - 1)
                'rows to be inserted are as many as the DS.Stages
                For j = 1 To IMAX
                    For jj = 1 To JMAX
                        ii = jj - 1
                        Sdum(ii) = S(jj, j)
                    Next jj
                    D.Rows.Add(Sdum)
                    ' The header index is j - 1 because S row 0 was taken for titles.
                    D.Rows.Item(j - 1).HeaderCell.Value = S(0, j)
                Next j
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' A separate WaleBeam instance exists only to reach CreateResultsTableAllWalesCurrentDS;
        ''' there is no Try, so exceptions from the table builder propagate to the caller.
        ''' </summary>
        Public Sub PassWaleBeamResultsOneDS(ByRef DS As DesignSection, ByRef D As System.Windows.Forms.DataGridView, ByRef UpdateHeaders As Boolean)
            Dim S(,) As String
            Dim MyWB As MOD_WaleBeams.WaleBeam = New WaleBeam()
            MyWB.CreateResultsTableAllWalesCurrentDS(DS.WaleBeams, S, WaleSections, DS)
            D.Rows.Clear()
            GenerateGridFromString(D, S, UpdateHeaders)
        End Sub

        ''' <summary>
        ''' A SoilNail instance with fixed constructor arguments exists only to reach
        ''' GenerateResultTableAllStages; exceptions propagate as in PassWaleBeamResultsOneDS.
        ''' </summary>
        Public Sub PassSoilNailresultsOneDScriticalStage(ByRef DS As DesignSection, ByRef D As System.Windows.Forms.DataGridView, ByRef UpdateHeaders As Boolean)
            Dim S(,) As String
            Dim MySN As SoilNail = New SoilNail(0, 0, 0.0, 0.0, 1.0, 1.0, 1)
            MySN.GenerateResultTableAllStages(S, DS.ProjectInfo, DS)
            D.RowHeadersWidth = 100
            D.Rows.Clear()
            GenerateGridFromString(D, S, UpdateHeaders)
        End Sub
        ''' <summary>
        ''' Scans every cell of D, taking row nR to be section DS(nR). In column 0 with
        ''' ColZeroIsStateB the cell turns red when that section's CalculationState exceeds 1. Other
        ''' marked cells are converted from text to Double with the current culture; text such as
        ''' "N/A" throws and stays uncoloured. Cells are only set red, never reset.
        ''' </summary>
        Public Sub ColorDatagridViewCellsAllCellsALlDS(ByRef D As System.Windows.Forms.DataGridView, ByRef ExamineCol() As Boolean, ByRef DS() As DesignSection, ByRef ColLimit() As Double, ByRef RedIfSmallerB() As Boolean, ByRef ColZeroIsStateB As Boolean)
            Dim CellVal As Double
            Dim CellS As String
            Dim nR, nC, MyCOLMAX, MyJMAX As Integer
            Dim MyC As System.Drawing.Color = Drawing.Color.Red
            Dim ShowC As Boolean = False 'Color is False
            Try
                MyCOLMAX = D.Columns.Count - 1
                MyJMAX = D.Rows.Count - 1
                For nR = 0 To MyJMAX 'cell.row
                    For nC = 0 To MyCOLMAX 'Col in row
                        ShowC = False
                        If ExamineCol(nC) Then  'colorare la singola cella
                            If nC = 0 Then
                                If ColZeroIsStateB Then
                                    If DS(nR).CalculationState > 1 Then ShowC = True
                                    GoTo COLORONLY
                                End If
                            End If
                            Try
                                ' Example with RedIfSmallerB True and limit 1.05: "1.02" is
                                ' coloured, "1.10" is not.
                                CellS = D(nC, nR).Value.ToString
                                CellVal = CellS
                                If RedIfSmallerB(nC) Then
                                    If CellVal <= ColLimit(nC) Then
                                        ShowC = True
                                        GoTo COLORONLY
                                    End If
                                Else
                                    If CellVal >= ColLimit(nC) Then
                                        ShowC = True
                                        GoTo COLORONLY
                                    End If
                                End If
                            Catch ex As Exception
                            End Try
                        End If
COLORONLY:
                        If ShowC Then
                            D.Rows(nR).Cells(nC).Style.BackColor = MyC
                        End If
                    Next nC
                Next nR
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Same scan keyed by stages: column 0 turns red when the stage was not calculated, or when
        ''' stage 0 uses springs and this stage's spring analysis did not complete.
        ''' </summary>
        Public Sub ColorDatagridViewCellsAllCellsALlStages(ByRef D As System.Windows.Forms.DataGridView, ByRef ExamineCol() As Boolean, ByRef ST() As Stage, ByRef ColLimit() As Double, ByRef RedIfSmallerB() As Boolean, ByRef ColZeroIsStateB As Boolean)
            Dim CellVal As Double
            Dim CellS As String
            Dim nR, nC, MyCOLMAX, MyJMAX As Integer
            Dim MyC As System.Drawing.Color = Drawing.Color.Red
            Dim ShowC As Boolean = False 'Color is False
            Try
                MyCOLMAX = D.Columns.Count - 1
                MyJMAX = D.Rows.Count - 1
                For nR = 0 To MyJMAX 'cell.row
                    For nC = 0 To MyCOLMAX 'Col in row
                        ShowC = False
                        If ExamineCol(nC) Then  'colorare la singola cella
                            If nC = 0 Then
                                If ColZeroIsStateB Then
                                    If Not ST(nR).IsCalculated Then ShowC = True
                                    If ST(0).UseSprings And Not ST(nR).SpringIsCalculated Then ShowC = True
                                    GoTo COLORONLY
                                End If
                            End If
                            Try
                                CellS = D(nC, nR).Value.ToString
                                CellVal = CellS
                                If RedIfSmallerB(nC) Then
                                    If CellVal <= ColLimit(nC) Then
                                        ShowC = True
                                        GoTo COLORONLY
                                    End If
                                Else
                                    If CellVal >= ColLimit(nC) Then
                                        ShowC = True
                                        GoTo COLORONLY
                                    End If
                                End If
                            Catch ex As Exception
                            End Try
                        End If
COLORONLY:
                        If ShowC Then
                            D.Rows(nR).Cells(nC).Style.BackColor = MyC
                        End If
                    Next nC
                Next nR
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' LangNumber 1 selects Italian labels and any other value English ones. MresultsLine is
        ''' not relabelled here and keeps its construction name.
        ''' </summary>
        Public Sub Reset_Result_language(ByRef R As GlobalResults)
            'WALL
            If LangNumber = 1 Then
                R.Mresults.Name = "Momento"
            Else
                R.Mresults.Name = "Wall Moment"
            End If
            If LangNumber = 1 Then
                R.McheckResults.Name = "TSF Momento"
            Else
                R.McheckResults.Name = "Wall Moment Check"
            End If
            If LangNumber = 1 Then
                R.Mcap.Name = "Momento resistente"
            Else
                R.Mcap.Name = "Wall Moment Capacity"
            End If
            If LangNumber = 1 Then
                R.Vresults.Name = "Taglio"
            Else
                R.Vresults.Name = "Wall Shear"
            End If
            If LangNumber = 1 Then
                R.VresultsLine.Name = "Taglio"
            Else
                R.VresultsLine.Name = "Wall Shear"
            End If
            If LangNumber = 1 Then
                R.VcheckResults.Name = "TSF taglio"
            Else
                R.VcheckResults.Name = "Wall Shear Check"
            End If
            If LangNumber = 1 Then
                R.Vcap.Name = "Taglio resistente"
            Else
                R.Vcap.Name = "Wall Shear Capacity"
            End If
            If LangNumber = 1 Then
                R.Paxial.Name = "Carico assiale"
            Else
                R.Paxial.Name = "Wall Axial Load"
            End If
            If LangNumber = 1 Then
                R.DX.Name = "Spostamenti"
            Else
                R.DX.Name = "Wall Displacements"
            End If
            If LangNumber = 1 Then
                R.DZ.Name = "Cedimenti superficiali"
            Else
                R.DZ.Name = "Surface Settlements"
            End If
            If LangNumber = 1 Then
                R.SupportR.Name = "Reazione supporto"
            Else
                R.SupportR.Name = "Support Reaction"
            End If
            If LangNumber = 1 Then
                R.SupportRL.Name = "Reazione supporto"
            Else
                R.SupportRL.Name = "Support Reaction"
            End If
            If LangNumber = 1 Then
                R.SupportCHK.Name = "Verifica supporto"
            Else
                R.SupportCHK.Name = "Support Check"
            End If
            If LangNumber = 1 Then
                R.SupportCAPgeoSTR.Name = "Verifica GEO supporto"
            Else
                R.SupportCAPgeoSTR.Name = "Support Check GEO"
            End If
            If LangNumber = 1 Then
                R.SupportCAPstrSTR.Name = "Verifica STR supporto"
            Else
                R.SupportCAPstrSTR.Name = "Support Check STR"
            End If
            If LangNumber = 1 Then
                R.WaleCHK.Name = "Verifica trave di ripartizione"
            Else
                R.WaleCHK.Name = "Wale beam check"
            End If
            If LangNumber = 1 Then
                R.ToeFSpas.Name = "FS infissione (eq. limite)"
            Else
                R.ToeFSpas.Name = "Toe FS Passive (Classic)"
            End If
            If LangNumber = 1 Then
                R.ToeFSrot.Name = "FS rotazione (eq. limite)"
            Else
                R.ToeFSrot.Name = "Toe FS Rotation (Classic)"
            End If
            If LangNumber = 1 Then
                R.ToeFSLength.Name = "FS lunghezza di infissione (eq. limite)"
            Else
                R.ToeFSLength.Name = "Toe FS Length (Classic)"
            End If

            If LangNumber = 1 Then
                R.ToeFSpasMob.Name = "FS spinta passiva mob. (analisi NL)"
            Else
                R.ToeFSpasMob.Name = "Toe FS Passive Mob (Paratie)"
            End If
            If LangNumber = 1 Then
                R.ToeLreq.Name = "Infissione occorrente per FS=1 (eq. limite)"
            Else
                R.ToeLreq.Name = "FS 1.0 Req. Embed (Classic)"
            End If
            If LangNumber = 1 Then
                R.FSbasal.Name = "FS fondo scavo (eq. limite)"
            Else
                R.FSbasal.Name = "Basal FS (Classic)"
            End If
            If LangNumber = 1 Then
                R.SlopeFS.Name = "FS stabilità pendio"
            Else
                R.SlopeFS.Name = "Slope Stability FS"
            End If

            If LangNumber = 1 Then
                R.HYD_FS.Name = "FS sifonamento"
            Else
                R.HYD_FS.Name = "Hydraulic Heave FS"
            End If

            If LangNumber = 1 Then
                R.NailR.Name = "Reazione chiodi"
            Else
                R.NailR.Name = "Nail force"
            End If

            If LangNumber = 1 Then
                R.NailCHK.Name = "Verifica chiodi"
            Else
                R.NailCHK.Name = "Nail Check"
            End If

            If LangNumber = 1 Then
                R.NailCAPgeoSTR.Name = "Verifica GEO chiodi"
            Else
                R.NailCAPgeoSTR.Name = "Nail Check GEO"
            End If

            If LangNumber = 1 Then
                R.NailCAPstrSTR.Name = "Verifica STR chiodi"
            Else
                R.NailCAPstrSTR.Name = "Nail Check STR"
            End If
            ' Every per-support entry gets the same label with a leading space; the Try covers
            ' arrays left Nothing when no section has supports.
            Try
                Dim index As Integer
                For index = 0 To R.ISupportR.GetUpperBound(0)
                    If LangNumber = 1 Then
                        R.ISupportR(index).Name = " Reazione vincoli"
                        R.ISupportRL(index).Name = " Reazione vincoli"
                        R.ISupportCHK(index).Name = " Verifica vincoli"
                        R.ISupportCAPgeoSTR(index).Name = " TSF sfilamento tirante"
                        R.ISupportCAPstrSTR(index).Name = " TSF vincolu STR"
                    Else
                        R.ISupportR(index).Name = " Support Reaction "
                        R.ISupportRL(index).Name = " Support Reaction"
                        R.ISupportCHK(index).Name = " Support Check"
                        R.ISupportCAPgeoSTR(index).Name = " Support Check GEO"
                        R.ISupportCAPstrSTR(index).Name = " Support Check STR"
                    End If
                Next index
            Catch ex As Exception

            End Try

        End Sub
    End Class
    ''' <summary>
    ''' One envelope: the running minimum, maximum and largest absolute value of a quantity, each
    ''' with its section, stage, wall and item indexes, plus a display name, unit and active flag.
    ''' An index of -1 means not set or not applicable.
    ''' </summary>
    Public Class LocalResult
        Public Name As String
        Public MyUnit As String
        Public IsActive As Boolean
        'Result can be: +-(Absolute VALUE); +(Max Value), -(Min Value)
        Public Type As Integer '-1 means -, 0 means absolute, 1 means +
        ''' <summary>
        ''' Both start at 0, so a maximum-type result fed only negative values keeps MaxVal 0 with
        ''' indexes -1.
        ''' </summary>
        Public MaxVal, MinVal As Double
        Public MaxABS As Double 'in case of both + and - values
        Public DSindexABS, STindexABS, WindexABS, IndexABS As Integer    'geometry, stage, wall location defined by appropriate index (0,1,2,....,n), (-1 = OMITTED for STindex and Windex,if no wall is present in the design section)
        Public DSindexMIN, STindexMIN, WindexMIN, IndexMIN As Integer    'geometry, stage, wall location defined by appropriate index (0,1,2,....,n) of only minimum values
        Public DSindexMAX, STindexMAX, WindexMAX, IndexMAX As Integer    'geometry, stage, wall location defined by appropriate index (0,1,2,....,n) of only maximum values
        '-1 means group  for wall or geometry

        Sub New(ByVal MyType As Integer, ByVal MyName As String)
            ' MyUnit stays Nothing until a ResetResults overload sets it.
            Name = MyName

            IsActive = False
            Type = MyType
            MaxABS = 0.0
            MaxVal = 0.0
            MinVal = 0.0

            DSindexABS = -1
            STindexABS = -1
            WindexABS = -1
            IndexABS = -1

            DSindexMAX = -1
            STindexMAX = -1
            WindexMAX = -1
            IndexMAX = -1

            DSindexMIN = -1
            STindexMIN = -1
            WindexMIN = -1
            IndexMIN = -1
        End Sub

        ''' <summary>
        ''' Clears LR rather than this instance and leaves LR.IsActive untouched, unlike the
        ''' one-argument overload used by Reset.
        ''' </summary>
        Sub ResetResults(ByRef LR As LocalResult, ByRef MyUS As String)

            If MyUS <> "" Then
                LR.MyUnit = MyUS
            Else
                LR.MyUnit = ""
            End If
            LR.MaxABS = 0.0
            LR.MaxVal = 0.0
            LR.MinVal = 0.0

            LR.DSindexABS = -1
            LR.STindexABS = -1
            LR.WindexABS = -1
            LR.IndexABS = -1

            LR.DSindexMIN = -1
            LR.STindexMIN = -1
            LR.WindexMIN = -1
            LR.IndexMIN = -1

            LR.DSindexMAX = -1
            LR.STindexMAX = -1
            LR.WindexMAX = -1
            LR.IndexMAX = -1
        End Sub
        ''' <summary>
        ''' Clears this instance: IsActive False, values 0, indexes -1. A result tracking a minimum
        ''' needs MinVal raised afterwards, as Reset does.
        ''' </summary>
        Sub ResetResults(ByRef MyUS As String)
            If MyUS <> "" Then
                MyUnit = MyUS
            Else
                MyUnit = ""
            End If
            IsActive = False
            MaxABS = 0.0
            MaxVal = 0.0
            MinVal = 0.0

            DSindexABS = -1
            STindexABS = -1
            WindexABS = -1
            IndexABS = -1

            DSindexMAX = -1
            STindexMAX = -1
            WindexMAX = -1
            IndexMAX = -1

            DSindexMIN = -1
            STindexMIN = -1
            WindexMIN = -1
            IndexMIN = -1

        End Sub
        ''' <summary>
        ''' Does nothing unless LR is active. The minimum is tracked for Type 0 and -1 from ValMin,
        ''' the maximum for Type 0 and 1 from ValMax, and the absolute maximum for Type 0 or when
        ''' CheckABS is set, from |ValMax| and, with IncludeMinInABS, |ValMin|. Comparisons use
        ''' &lt;= and &gt;=, so a later equal value takes over the indexes; each index changes only
        ''' when its argument is non-negative, so -1 keeps the earlier one.
        ''' </summary>
        Sub CheckResult(ByRef LR As LocalResult, ByVal ValMax As Double, ByVal ValMin As Double, ByVal DSIndex1 As Integer, ByVal Windex1 As Integer, ByVal Index1 As Integer, ByVal CheckABS As Boolean, ByVal STindex As Integer, ByVal STindexMIN As Integer, ByVal IncludeMinInABS As Boolean)
            'Check apart the maximum (using include) the minimum (using greater) and the maximum absolute (for + or -)
            'Here we control not only values but also the indexes for cross-reference
            If LR.IsActive Then
                'MINIMUM
                If LR.Type <> 1 Then
                    'Minimum
                    If ValMin <= LR.MinVal Then
                        ' Example for Type 0 after a plain reset with MinVal 0: values 5 and 3
                        ' never satisfy <= 0, so MinVal stays 0 with DSindexMIN -1; positive
                        ' quantities need a minimum sentinel like Reset's 1000000.
                        LR.MinVal = ValMin
                        If DSIndex1 >= 0 Then LR.DSindexMIN = DSIndex1
                        If Windex1 >= 0 Then LR.WindexMIN = Windex1
                        If Index1 >= 0 Then LR.WindexMIN = Windex1
                        ' STindexMIN here is the parameter, shadowing the field of the same name;
                        ' the guard tests STindex, so STindex -1 leaves the minimum's stage
                        ' unchanged even when STindexMIN is valid.
                        If STindex >= 0 Then LR.STindexMIN = STindexMIN
                        If Index1 >= 0 Then LR.IndexMIN = Index1
                    End If
                End If
                If LR.Type <> -1 Then
                    'Maximum
                    If ValMax >= LR.MaxVal Then
                        LR.MaxVal = ValMax
                        If DSIndex1 >= 0 Then LR.DSindexMAX = DSIndex1
                        If Windex1 >= 0 Then LR.WindexMAX = Windex1
                        If Index1 >= 0 Then LR.WindexMAX = Windex1
                        If STindex >= 0 Then LR.STindexMAX = STindex
                        If Index1 >= 0 Then LR.IndexMAX = Index1
                    End If
                End If
                ' This branch also runs for every Type 0 result with CheckABS False, so all Type 0
                ' results maintain MaxABS.
                If LR.Type = 0 Or (CheckABS = True) Then
                    'Maximum absolute: can be for both max and min or only max
                    If Math.Abs(ValMax) >= LR.MaxABS Then
                        LR.MaxABS = Math.Abs(ValMax)
                        If DSIndex1 >= 0 Then LR.DSindexABS = DSIndex1
                        If Windex1 >= 0 Then LR.WindexABS = Windex1
                        If Index1 >= 0 Then LR.WindexABS = Windex1
                        If STindex >= 0 Then LR.STindexABS = STindex
                        If Index1 >= 0 Then LR.IndexABS = Index1
                    End If
                    If IncludeMinInABS Then
                        ' Example: ValMax 80 and ValMin -95 with MaxABS 0 set MaxABS to 80 and
                        ' then 95, and STindexABS takes the minimum's stage.
                        If Math.Abs(ValMin) >= LR.MaxABS Then
                            LR.MaxABS = Math.Abs(ValMin)
                            If DSIndex1 >= 0 Then LR.DSindexABS = DSIndex1
                            If Windex1 >= 0 Then LR.WindexABS = Windex1
                            If Index1 >= 0 Then LR.WindexABS = Windex1
                            If STindex >= 0 Then LR.STindexABS = STindexMIN
                            If Index1 >= 0 Then LR.IndexABS = Index1
                        End If
                    End If
                End If
            End If
        End Sub
        ''' <summary>
        ''' Writes one summary row into S1: slot 0 the name with the unit in brackets, slot 1 the
        ''' figure chosen by Type rounded to three decimals, slots 2–4 "index: name" for section,
        ''' stage and wall, slot 5 the item index. Names come from the global DesignSections, so the
        ''' stored indexes must be valid there; an exception leaves the remaining slots at "N/A".
        ''' </summary>
        Sub PassControlledToLineArray(ByRef LR As LocalResult, ByRef S1() As String, ByRef Type As Integer)
            Dim iC, j, cV, DS, ST, W, INDEX As Integer
            Dim Y As Double
            'S(5,NumResults)
            Try
                cV = 3  'cx valore iniziale
                j = S1.GetUpperBound(0)
                For iC = 1 To j
                    ' Slot 0 is skipped because the name is written into it next.
                    S1(iC) = "N/A"
                Next iC
                'Result Name
                iC = 0
                S1(iC) = LR.Name
                If LR.MyUnit <> "" Then
                    S1(iC) = S1(iC) & " (" & LR.MyUnit & ")"
                End If
                Y = 0.0
                ' Type here is the parameter, shadowing the field: -1 reads the minimum, 0 the
                ' absolute maximum, 1 the maximum, each with its own set of indexes.
                Select Case Type
                    Case -1
                        Y = LR.MinVal
                        DS = LR.DSindexMIN
                        ST = LR.STindexMIN
                        W = LR.WindexMIN
                        INDEX = LR.IndexMIN
                    Case 0
                        Y = LR.MaxABS
                        DS = LR.DSindexABS
                        ST = LR.STindexABS
                        W = LR.WindexABS
                        INDEX = LR.IndexABS
                    Case 1
                        Y = LR.MaxVal
                        DS = LR.DSindexMAX
                        ST = LR.STindexMAX
                        W = LR.WindexMAX
                        INDEX = LR.IndexMAX
                End Select


                iC = 1
                ' Example: MaxABS 123.45678 becomes 123.457 and is stored in the slot as text.
                Y = Math.Round(Y, cV)
                S1(iC) = Y
                iC += 1
                If DS >= 0 Then S1(iC) = DS & ": " & DesignSections(DS).Name
                iC += 1
                ' The stage name comes from section DS's stage list, so a stage index with DS = -1
                ' throws and leaves stage, wall and item at "N/A".
                If ST >= 0 Then S1(iC) = ST & ": " & DesignSections(DS).Stages(ST).Name
                iC += 1
                ' Walls are shown counting from 1: W = 0 prints "1: " followed by that wall's
                ' name.
                If W >= 0 Then S1(iC) = (W + 1) & ": " & DesignSections(DS).MyWall(W).Name
                iC += 1
                If INDEX >= 0 Then S1(iC) = INDEX
            Catch ex As Exception
            End Try
        End Sub
    End Class
End Module
