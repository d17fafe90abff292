' Computes slab strength checks from beam-style load records. It finds allowable moments for each
' load, a combined demand-to-capacity ratio for each load, and the text block that passes the
' loads to an ACT file. The two check routines first get envelope capacities from MOD_Slabs at
' zero axial load or zero moment. They refine those capacities for each load that carries axial
' force, then write the results into the Concrete_Check entry with the same index. Errors from
' capacity lookups are caught and replaced by zero capacities or a ratio of 100, so a failed
' lookup does not end the loop.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports NORNETO.MODELER_MODULE_GLOBALS

Partial Module MOD_Caver


    Partial Public Class CaverConcrete

        Public Sub SlabAllowableMoments_STRChecks(ByRef WSEC As MOD_Slabs.Slab, ByRef MyL() As MOD_Loads.BeamLoad, ByRef MyBM() As MOD_Concrete.Concrete_Check)

            Dim K As Integer
            ' These hold the capacities at zero axial load, computed once and reused for every
            ' load whose P is exactly zero.
            Dim MxA, MyA
            Try
                '''NOTE::: AT THIS POINT NON-METRIC UNITS FOR input if applicable Units: "in" and ksi
                MOD_Slabs.DetermineAllowableMomentsFromEnvelope(WSEC, MxA, MyA, 0.0#, True)
            Catch ex As Exception
            End Try
            Dim McapX As Double
            Dim McapY As Double
            Try
                ' The loop runs to the upper bound of MyBM but reads MyL at the same index, so MyL
                ' needs at least as many entries. An exception outside the inner Try ends the loop
                ' and leaves the later MyBM entries unchanged.
                For K = 0 To MyBM.GetUpperBound(0)
                    If MyL(K).P = 0.0# Then
                        McapY = MyA
                        McapX = MxA
                    Else
                        Try
                            MOD_Slabs.DetermineAllowableMomentsFromEnvelope(WSEC, McapX, McapY, MyL(K).P, True)
                        Catch ex As Exception
                            ' A failed lookup zeroes both capacities, so a value from the previous
                            ' load is never carried forward.
                            McapY = 0.0#
                            McapX = 0.0#
                        End Try
                    End If
                    ' The second output of the envelope call is stored as the top capacity and the
                    ' first as the bottom.
                    MyBM(K).McapXtop = McapY
                    MyBM(K).McapXbot = McapX
                Next K
            Catch ex As Exception
            End Try

        End Sub

        Public Sub Slab_CombinedSTRChecks(ByRef SL As MOD_Slabs.Slab, ByRef MyL() As MOD_Loads.BeamLoad, ByRef BC() As MOD_Concrete.Concrete_Check, ByRef MyFS As Double, ByRef ResetChecksB As Boolean)

            Dim K, L As Integer
            Dim MtopX, MbotX, PucX, PbcX As Double
            Dim MtopY, MbotY, PucY, PbcY As Double
            Dim MtopZ, MbotZ, PuZ, PucZ, PbcZ As Double
            Dim PZ, MX, MYbotZ As Double
            Dim MtopEnv, MbotEnv As Double
            Dim PucEnv, PbcEnv
            Dim PSTR, MMSTR, MSTR1, MMRATIO As Double
            Dim cFS As Double

            Try   'DO AXIALS
                MOD_Slabs.DetermineAllowableAxialLoadFromEnvelope(SL, PucEnv, PbcEnv, 0.0#, False)
            Catch ex As Exception
            End Try
            Try    'DO MOMENTS
                MOD_Slabs.DetermineAllowableMomentsFromEnvelope(SL, MtopEnv, MbotEnv, 0.0#, True)
            Catch ex As Exception
            End Try

            L = MyL.GetUpperBound(0)
            Try
                ''''''''''STEP 1. CALCULATE THE STR/PMM RATIO
                For K = 0 To L
                    'Store Loads---------
                    PZ = MyL(K).P
                    ' The moment sign is flipped, so a positive MX is later checked against the
                    ' top capacity and a negative MX against the bottom.
                    MX = -MyL(K).Mx
                    MMSTR = 0.0#
                    ' Every load starts again from the envelope values, so capacities refined for
                    ' the previous load do not leak into this one.
                    MbotY = MbotEnv
                    MtopY = MtopEnv
                    PucY = PucEnv
                    PbcY = PbcEnv
                    MtopX = MtopEnv
                    MbotX = MbotEnv
                    PucX = PucEnv
                    PbcX = PbcEnv
                    ' Refinement happens only when both axial load and moment are nonzero. Pure
                    ' bending or pure axial load keeps the envelope capacities.
                    If PZ = 0.0# Then
                    ElseIf MX <> 0.0# Then
                        Try   'DO ALLOWABLE FORCES
                            'NOTE AGAIN LOADS ARE IN NON-METRIC UNITS FROM LOAD COMBINATOR
                            MOD_Slabs.DetermineAllowableMomentsFromEnvelope(SL, MtopY, MbotY, PZ, False)
                        Catch ex As Exception
                            MtopY = 0.0#
                            MbotY = 0.0#
                        End Try
                        Try   'DO ALLOWABLE FORCES
                            MOD_Slabs.DetermineAllowableAxialLoadFromEnvelope(SL, PucY, PbcY, MX, False)
                        Catch ex As Exception
                            PucY = 0.0#
                            PbcY = 0.0#
                        End Try
                        Try   'DO ALLOWABLE FORCES
                            ' This gives the capacity point along the load vector (MX, PZ). If it
                            ' fails, PucX and MtopX keep their envelope values.
                            MOD_Slabs.DetermineAllowableAxialAndMomentsFromEnvelopeAndLoadVector(SL, PucX, MtopX, PbcX, MbotX, MX, PZ, False)
                        Catch ex As Exception
                        End Try
                    End If
                    PucZ = PucY
                    PbcZ = PbcY
                    MtopZ = MtopY
                    MbotZ = MbotY
                    ' PuZ and MYbotZ form the capacity vector used in the combined ratio below.
                    PuZ = PucX
                    MYbotZ = MtopX
                    ' For pure bending the capacity vector shrinks to the moment capacity on the
                    ' side that matches the sign of MX, so the combined ratio becomes abs(MX)
                    ' divided by that capacity.
                    If PZ = 0.0# Then
                        PuZ = 0.0#
                        If MX >= 0.0# Then
                            MYbotZ = Math.Abs(MtopY)
                        Else
                            MYbotZ = Math.Abs(MbotY)
                        End If
                    End If

                    If MyFS = 1.0# Then
                    Else
                        ' All capacities except PucX are divided by MyFS here. PucX stays
                        ' unscaled, which is why the axial check divides it by MyFS itself.
                        cFS = 1.0# / (MyFS)
                        PucZ = PucZ * (cFS)
                        PbcZ = PbcZ * (cFS)
                        MtopZ = MtopZ * (cFS)
                        MbotZ = MbotZ * (cFS)
                        PuZ = PuZ * (cFS)
                        MYbotZ = MYbotZ * (cFS)
                    End If
                    'Now Calculate the Strength Ratio for Each Type of Loading-------------------------------
                    '*** note that here we use the load that was passed for consistency with moments
                    'allowing axial effects of moemnts to be included
                    ''''''''''''STEP 1A: DCR FROM AXIAL LOAD
                    Try
                        ' Example: PZ = 100, PucX = 500 and MyFS = 2 give Pcap = 250 and PSTR =
                        ' 0.4. A negative PZ is instead divided by PbcZ, which is already scaled.
                        If PZ >= 0.0# Then
                            PSTR = PZ / (PucX / MyFS)
                            BC(K).Pcap = PucX / MyFS
                        Else
                            PSTR = PZ / (PbcZ)
                            BC(K).Pcap = PbcZ
                        End If
                    Catch ex As Exception
                        ' Double division by zero produces infinity or NaN instead of an
                        ' exception, so a zero capacity usually reaches the infinity test below
                        ' rather than this fallback.
                        PSTR = 100.0#
                    End Try

                    MMSTR = Math.Max(MMSTR, PSTR)

                    ''''''''''''STEP 1B: DCR FROM MOMENTS  ''Again the signage is backwards in Caver
                    Try
                        If MX >= 0.0# Then
                            MSTR1 = MX / (MtopZ)
                        Else
                            MSTR1 = MX / (MbotZ)
                        End If
                    Catch ex As Exception
                        MSTR1 = 100.0#
                    End Try

                    ''''GET THE MAXIMUM FROM THE PREVIOUS TWO STEPS
                    If Double.IsInfinity(MMSTR) Then
                        ' If the axial ratio is infinite, it is replaced by the moment ratio only
                        ' when that ratio is at least 1; otherwise the infinity stays.
                        If MSTR1 >= 1.0# Then MMSTR = MSTR1
                    Else
                        MMSTR = Math.Max(MMSTR, MSTR1)
                    End If

                    ''''''''''''STEP 1C: COMBINATION DCR
                    Try
                        ' This compares the length of the load vector with the length of the
                        ' capacity vector. Example: PZ = 30 and MX = 40 give 50; PuZ = 60 and
                        ' MYbotZ = 80 give 100; the ratio is 0.5.
                        MMRATIO = Math.Sqrt((PZ) ^ 2 + (MX) ^ 2) / Math.Sqrt((PuZ) ^ 2 + (MYbotZ) ^ 2)
                    Catch ex As Exception
                        MMRATIO = 100.0#
                    End Try
                    MMSTR = Math.Max(MMSTR, MMRATIO)

                    ' When ResetChecksB is false, the stored check keeps the largest ratio across
                    ' repeated calls instead of being overwritten.
                    If ResetChecksB Then
                        BC(K).StressCheck = MMSTR
                    Else
                        BC(K).StressCheck = Math.Max(MMSTR, BC(K).StressCheck)
                    End If
                Next K

            Catch ex As Exception
            End Try
        End Sub

        Public Function PassBeamLoadsToActFile(ByRef W() As MOD_Loads.BeamLoad, ByRef ConvertUnitsToMetric As Boolean, ByRef MyU As Integer, ByRef MyFSloads As Double, ByRef MyDescribe As String) As String

            ''' Subroutine to take current beam loads and convert to active ActFile
            ''' running in DeepExcal...
            ''' Subroutine returns the ActFile syntax in PassBeamLoadsToActFile
            Dim K, N, L As Integer
            ' An empty W has an upper bound of -1, so the loop is skipped and only the header
            ' lines are returned.
            Dim UL As Integer = W.GetUpperBound(0)
            Dim P(), Vx(), Vy(), Mx(), My(), T(), MomentDir() As Double
            ' ReDim Preserve on an unallocated array creates a two-element array. T is never
            ' assigned, so its torsion entries stay zero.
            ReDim Preserve P(1)
            ReDim Preserve Vx(1)
            ReDim Preserve Vy(1)
            ReDim Preserve Mx(1)
            ReDim Preserve My(1)
            ReDim Preserve T(1)
            ReDim Preserve MomentDir(1)
            Dim dum As String
            Dim InnerActFileDataString As String = Nothing
            Dim cFM As Integer = 1000   'for writing act files...
            Dim UC As ModMain.UnitConversion
            Dim cM As Double = 1.0#
            Dim cF As Double = 1.0#
            ' The convertor maps unit system MyU-1 to system 1. MyU = 2 already is system 1, so
            ' the factors stay at 1.
            If ConvertUnitsToMetric And MyU <> 2 Then
                UC = ModMain.DetermineUnitConvertor(ModMain.UnitConvert(MyU - 1), ModMain.UnitConvert(1))
                With UC
                    cF = .F
                    cM = .M
                End With
            End If

            ' In VB, concatenating onto a string that is Nothing acts like concatenating onto an
            ' empty string.
            InnerActFileDataString += "UNIT      SIK" & vbCrLf      'The Base Unit System for transfer to caver
            InnerActFileDataString += "* FOR " & MyDescribe & vbCrLf
            ' The comment line records the load factor only when it differs from 1, matching the
            ' scaling applied below.
            If MyFSloads <> 1.0# Then InnerActFileDataString += "* Results multiplied in .ACT file times " & MyFSloads & ", to obtain appropriate stress checks " & vbCrLf

            For K = 0 To UL
                L = K + 1
                ''NOTE::: AT THIS POINT LOADS ARE IN NON-METRIC UNITS AND LOAD FACTOR IS TAKEN AT 1 Units: KSI and ksi-in
                P(0) = W(K).P * cF * (MyFSloads)
                Mx(0) = W(K).Mx * cM * (MyFSloads)
                Vy(0) = W(K).Vy * cF * (MyFSloads)
                My(0) = W(K).My * cM * (MyFSloads)
                Vx(0) = W(K).Vx * cF * (MyFSloads)
                MomentDir(0) = 0.0#

                ' The second entry repeats P and My but swaps the two shears.
                P(1) = P(0)
                Vy(1) = W(K).Vx * cF * (MyFSloads)   'swap shears due to transforms
                Vx(1) = Vy(0)
                My(1) = My(0)
                ' Mx(1) always has magnitude 1 and the opposite sign to Mx(0). A zero Mx(0) is
                ' replaced by 1, so the pair has definite signs.
                If Mx(0) = 0.0# Then
                    Mx(0) = 1.0#
                    Mx(1) = -1.0#
                Else
                    If Mx(0) > 0.0# Then
                        Mx(1) = -1.0
                    Else
                        Mx(1) = 1.0
                    End If
                End If

                ' Element numbers are one-based, so load index 0 is written as element 1.
                N = L
                dum = SetElementActionNoPOS(N, 1, 0, P, Vy, Vx, T, Mx, My)
                InnerActFileDataString += dum
            Next K
            PassBeamLoadsToActFile = InnerActFileDataString
        End Function
    End Class
End Module
