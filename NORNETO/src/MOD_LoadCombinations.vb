''' <summary>
''' Decides, for each load in a wall analysis, whether the soil code's unfavorable or favorable load
''' factor applies, and keeps the named combinations that can force that choice. The global
''' LoadCombinations array is written and read record by record through LoadCombination.ToString and
''' FromString, filled in bulk by GenerateLoadCombinationPermutations, and listed in a combo box by
''' UpdateLoadCombList. Each LoadFactor_* function writes a trace header, works out the automatic
''' side rule for its load, and then calls FinishLoadFactor. FinishLoadFactor asks CombinationBehave
''' for the selected combination's entry, picks the factor, optionally standardizes it and closes
''' the trace. Kind numbers 0 to 6 must follow the order of the seven factor lists, the same order
''' GenerateLoadCombinationPermutations uses for its bits.
''' </summary>
Module MOD_LoadCombinations

    ' Load combinations: for each combination, one entry per load of each kind telling how the
    ' load is treated when DS.UseLoadCombination is on and DS.LoadCombinationIndex selects it.
    ' Behave: -1 ignored (LF = 0), 0 unfavorable, 1 favorable, 2 automatic (side rule).
    ' The load factors themselves come from the soil code case (F_LP/F_LPfavor for permanent
    ' loads, F_LV/F_LVfavor for variable ones), as in the slope-stability versions
    ' (SlidingSurface.LoadFactorSlope_*). Every trace line is a PARATIE comment ("* ...").

    Public LoadCombinations() As LoadCombination

    ''' <summary>
    ''' One entry per load. The field initializer is always replaced, because the only constructor
    ''' takes B.
    ''' </summary>
    Public Class LoadCombinationFactor
        Public Behave As Integer = 2
        Public Sub New(ByVal B As Integer)
            Behave = B
        End Sub
    End Class

    ''' <summary>
    ''' Each factor list is indexed like its load list, so entry i of LineLoadFactors governs line
    ''' load i. A Nothing list means no loads of that kind, both when generated and after reading a
    ''' count of 0.
    ''' </summary>
    Public Class LoadCombination
        Implements ILoadRecord
        Public Name As String
        ''' <summary>
        ''' Read by CombinationBehave as Kind 0. The lists below are Kinds 1 to 6 in declaration
        ''' order.
        ''' </summary>
        Public LineLoadFactors() As LoadCombinationFactor
        Public SurchargeFactors() As LoadCombinationFactor
        Public FootingFactors() As LoadCombinationFactor
        Public BuildingFactors() As LoadCombinationFactor
        Public AreaLoads() As LoadCombinationFactor
        Public PointLoads() As LoadCombinationFactor
        Public VehicleFactors() As LoadCombinationFactor

        Public Sub New(ByVal MyName As String)
            Name = MyName
        End Sub

        ' One list: its count, then the Behave values, on one line.
        Private Shared Function FactorsToString(ByRef F() As LoadCombinationFactor, ByVal DIVS As String) As String
            Dim n, i As Integer
            Dim S As String
            ' A Nothing list throws on GetUpperBound, so it is written as the single count "0".
            ' Example: Behave values 0, 1, -1 with DIVS "," give "3,0,1,-1" and CRLF.
            Try : n = F.GetUpperBound(0) : Catch ex As Exception : n = -1 : End Try
            S = CStr(n + 1)
            For i = 0 To n
                S = S & DIVS & F(i).Behave
            Next
            Return S & vbCrLf
        End Function

        ''' <summary>
        ''' Reads one record line at n split by DIVS, where T(0) is the count and T(1..count) are
        ''' the Behave values. Returning Nothing for a count of 0 or less mirrors FactorsToString,
        ''' so a Nothing list survives a save and reload.
        ''' </summary>
        Private Shared Function FactorsFromString(ByRef n As Integer, ByRef e As String, ByVal DIVS As String) As LoadCombinationFactor()
            Dim T() As String = ReadRecordLine(e, n, DIVS)
            Dim nC As Integer = CInt(T(0))
            Dim i As Integer
            If nC <= 0 Then Return Nothing
            Dim F(nC - 1) As LoadCombinationFactor
            For i = 0 To nC - 1
                F(i) = New LoadCombinationFactor(CInt(T(i + 1)))
            Next
            Return F
        End Function

        ''' <summary>Record: the name on one line, then the seven factor lists in declaration order.</summary>
        Public Overloads Function ToString(ByVal DIVS As String) As String Implements ILoadRecord.ToString
            Dim S As String
            S = Name & vbCrLf
            S = S & FactorsToString(LineLoadFactors, DIVS)
            S = S & FactorsToString(SurchargeFactors, DIVS)
            S = S & FactorsToString(FootingFactors, DIVS)
            S = S & FactorsToString(BuildingFactors, DIVS)
            S = S & FactorsToString(AreaLoads, DIVS)
            S = S & FactorsToString(PointLoads, DIVS)
            S = S & FactorsToString(VehicleFactors, DIVS)
            Return S
        End Function

        ''' <summary>
        ''' Name is the text from n up to the next CRLF, and n then skips both CRLF characters. The
        ''' seven lists must be read in the order ToString writes them.
        ''' </summary>
        Public Sub FromString(ByRef n As Integer, ByRef e As String, ByVal MyVER As Double, ByVal DIVS As String) Implements ILoadRecord.FromString
            Dim Mypos As Integer
            ' Without a CRLF after n, IndexOf gives -1 and the Substring below throws to the
            ' caller.
            Mypos = e.IndexOf(vbCrLf, n)
            Name = e.Substring(n, Mypos - n)
            n = Mypos + 2
            LineLoadFactors = FactorsFromString(n, e, DIVS)
            SurchargeFactors = FactorsFromString(n, e, DIVS)
            FootingFactors = FactorsFromString(n, e, DIVS)
            BuildingFactors = FactorsFromString(n, e, DIVS)
            AreaLoads = FactorsFromString(n, e, DIVS)
            PointLoads = FactorsFromString(n, e, DIVS)
            VehicleFactors = FactorsFromString(n, e, DIVS)
        End Sub
    End Class

#Region "PROJECT FILE"
    ''' <summary>Upper bound on the first line (-1 for none), then the combinations.</summary>
    Public Function LoadCombinationsToString(ByRef LC() As LoadCombination, ByVal DIVS As String) As String
        Return LoadListToString(LC, DIVS)
    End Function

    Public Sub StringToLoadCombinations(ByRef LC() As LoadCombination, ByRef n As Integer, ByRef e As String, ByVal DIVS As String, ByVal MyVER As Double)
        ' The lambda supplies a blank combination for each record read. n is passed on ByRef, so
        ' reading continues from where the list ends.
        LoadListFromString(e, n, LC, Function() New LoadCombination(""), MyVER, DIVS)
    End Sub

    ''' <summary>
    ''' Every permutation of unfavorable (0) and favorable (1) over the loads the load factors read
    ''' for section DS: its line loads and strip surcharges, then the footings, buildings, area
    ''' loads, point loads and vehicles. n loads give 2^n combinations, named "LC 1", "LC 2", ...
    ''' </summary>
    Public Function GenerateLoadCombinationPermutations(ByRef DS As DesignSection) As LoadCombination()
        ' This order sets which bit of the combination number belongs to which load. The line
        ' loads and surcharges come from this section, the other five lists from module-wide
        ' collections.
        Dim Lists() As Array = {DS.LineLoads, DS.Surcharges, ModMain.Footings, MOD_Buildings.Buildings, MOD_Surcharges.UniformAreaSurcharges, MOD_Surcharges.PointLoads, MOD_Surcharges.Vehicles}
        Dim Counts(6) As Integer
        Dim n, c, k, i, Bit As Integer
        For k = 0 To 6
            ' A Nothing list counts as zero loads.
            If Lists(k) IsNot Nothing Then Counts(k) = Lists(k).Length
            n += Counts(k)
        Next
        ' With no loads there is nothing to permute. A Nothing result in LoadCombinations later
        ' makes CombinationBehave fall into its catch and return 2.
        If n = 0 Then Return Nothing
        ' The count doubles with every load: 20 loads already give 1,048,576 combinations. From 31
        ' loads up, 2^n exceeds Integer and CInt throws OverflowException.
        Dim LC(CInt(2 ^ n) - 1) As LoadCombination
        For c = 0 To LC.GetUpperBound(0)
            ' A fresh set of arrays per combination, so no two combinations share factor objects.
            Dim F(6)() As LoadCombinationFactor
            Bit = 0
            For k = 0 To 6
                ' Kinds without loads keep F(k) = Nothing, which is the same shape
                ' FactorsFromString produces for a count of 0.
                If Counts(k) > 0 Then ReDim F(k)(Counts(k) - 1)
                For i = 0 To Counts(k) - 1
                    ' Bit b of c gives the Behave of the b-th load overall. Example with one line
                    ' load, one surcharge and one footing: c = 5 (binary 101) makes the line load
                    ' 1, the surcharge 0 and the footing 1. c = 0 makes every load unfavorable,
                    ' and the last c makes every load favorable.
                    F(k)(i) = New LoadCombinationFactor((c >> Bit) And 1)
                    Bit += 1
                Next
            Next
            ' Names count from 1 while array positions count from 0, so combination 4 is "LC 5".
            LC(c) = New LoadCombination("LC " & c + 1)
            LC(c).LineLoadFactors = F(0) : LC(c).SurchargeFactors = F(1) : LC(c).FootingFactors = F(2) : LC(c).BuildingFactors = F(3)
            LC(c).AreaLoads = F(4) : LC(c).PointLoads = F(5) : LC(c).VehicleFactors = F(6)
        Next
        Return LC
    End Function

    ''' <summary>Lists the combination names ("index: name") in the ribbon combo box.</summary>
    Public Sub UpdateLoadCombList(ByRef LC() As LoadCombination, ByRef CBX As Elegant.Ui.ComboBox)
        Dim i, n As Integer
        CBX.Items.Clear()
        ' An empty or Nothing list leaves the box cleared. Otherwise item i corresponds to
        ' LoadCombinations index i.
        Try : n = LC.GetUpperBound(0) : Catch ex As Exception : n = -1 : End Try
        For i = 0 To n
            CBX.Items.Add(i & ": " & LC(i).Name)
        Next
    End Sub
#End Region

#Region "LOAD FACTORS"
    ' Shared steps of every load factor: soil code factors (LFunfav/LFfav), then the selected
    ' combination's Behave for this load (Lookup returns it, or 2 when there is none), then the
    ' automatic side rule given by the caller (IsUnfavorable), then standardization.
    Private Function CombinationBehave(ByRef DS As DesignSection, ByVal Kind As Integer, ByVal MyIndex As Integer, ByRef Echo As String, ByVal Sp As String) As Integer
        Dim NC, LoadCombI As Integer
        ' When combinations are off or no index is chosen, 2 is returned without any trace line,
        ' so only the side rule decides.
        If Not (DS.UseLoadCombination = True And DS.LoadCombinationIndex >= 0) Then Return 2
        Try
            NC = LoadCombinations.GetUpperBound(0)
            LoadCombI = DS.LoadCombinationIndex
            ' NC is the upper bound of the list, which is the number printed in the message.
            If LoadCombI > NC Then
                Echo += Sp & "* Load combination " & LoadCombI & " does not exist, combinations available are " & NC & vbCrLf
                Echo += Sp & "* Normal load factors used, with automatic selection." & vbCrLf
                Return 2
            End If
            ' A list that is Nothing, or shorter than MyIndex, throws here and reaches the catch.
            ' Example: combinations generated with 2 line loads, now 3, so line load 2 gets the
            ' message and the automatic rule.
            Dim C As LoadCombination = LoadCombinations(LoadCombI)
            Select Case Kind
                Case 0 : Return C.LineLoadFactors(MyIndex).Behave
                Case 1 : Return C.SurchargeFactors(MyIndex).Behave
                Case 2 : Return C.FootingFactors(MyIndex).Behave
                Case 3 : Return C.BuildingFactors(MyIndex).Behave
                Case 4 : Return C.AreaLoads(MyIndex).Behave
                Case 5 : Return C.PointLoads(MyIndex).Behave
                ' Kind 6 and any other Kind value read the vehicle list.
                Case Else : Return C.VehicleFactors(MyIndex).Behave
            End Select
        Catch ex As Exception
            Echo += Sp & "* Load combination " & DS.LoadCombinationIndex & " does not exist." & vbCrLf
            Echo += Sp & "* Normal load factors used, with automatic selection." & vbCrLf
            Return 2
        End Try
    End Function

    ''' <summary>
    ''' LF and LFfav come from row SoilCase1 of the user code, with permanent or variable factors
    ''' chosen by IsPerm. CombinationBehave is called after the caller's header is in MyEcho, so its
    ''' messages appear between that header and the decision line.
    ''' </summary>
    Private Function FinishLoadFactor(ByVal Kind As Integer, ByVal MyIndex As Integer, ByRef DS As DesignSection, ByVal IsPerm As Boolean,
                                      ByRef tempUserCode As General_SoilCode, ByVal SoilCase1 As Integer, ByVal AutoUnfavorable As Boolean,
                                      ByVal AutoText As String, ByRef MyEcho As String, ByVal UseStandardFactorB As Boolean,
                                      ByVal StandardFactor As Double, ByVal Sp As String, ByVal LoadText As String) As Double
        Dim LF, LFfav, LFbase As Double
        Dim Reason As String
        If IsPerm Then
            Reason = " permanent load"
            LF = tempUserCode.S(SoilCase1).F_LP
            LFfav = tempUserCode.S(SoilCase1).F_LPfavor
        Else
            Reason = " variable load"
            LF = tempUserCode.S(SoilCase1).F_LV
            LFfav = tempUserCode.S(SoilCase1).F_LVfavor
        End If
        Dim B As Integer = CombinationBehave(DS, Kind, MyIndex, MyEcho, Sp)
        ' Any Behave other than -1, 0 or 1, including 2, falls to the automatic branch and uses
        ' the caller's AutoUnfavorable.
        Select Case B
            Case -1
                LFbase = 0.0
                MyEcho += Sp & "* Load is ignored in load combination " & DS.LoadCombinationIndex & ". LF= 0" & vbCrLf
            Case 0
                LFbase = LF
                MyEcho += Sp & "* Load is treated as unfavorable" & Reason & " in load combination " & DS.LoadCombinationIndex & ". LF= " & LFbase & vbCrLf
            Case 1
                LFbase = LFfav
                MyEcho += Sp & "* Load is treated as favorable" & Reason & " in load combination " & DS.LoadCombinationIndex & ". LF= " & LFbase & vbCrLf
            Case Else
                If AutoUnfavorable Then
                    LFbase = LF
                    MyEcho += Sp & "* Auto Procedure: " & AutoText & ". Load is treated as unfavorable" & Reason & " LF=" & LFbase & vbCrLf
                Else
                    LFbase = LFfav
                    MyEcho += Sp & "* Auto Procedure: " & AutoText & ". Load is treated as favorable" & Reason & " LF=" & LFbase & vbCrLf
                End If
        End Select
        ' Example: LFbase 1.5 with StandardFactor 1.35 gives 1.111. Because this is Double
        ' division, a StandardFactor of 0 gives Infinity or NaN rather than an exception.
        If UseStandardFactorB Then
            Dim F0 As Double = LFbase
            LFbase = LFbase / StandardFactor
            MyEcho += Sp & "* Load factors standardized by LF= LFbase / LFstandard = " & Math.Round(F0, 3) & "/" & Math.Round(StandardFactor, 3) & "= " & Math.Round(LFbase, 3) & vbCrLf
        End If
        MyEcho += Sp & "***** END determination of load factors for " & LoadText & " " & MyIndex & vbCrLf
        Return LFbase
    End Function

    ' Side rule for a load at Xload: DR_Side <= 0 (excavation on the right) makes a load at or left
    ' of the wall unfavorable; DR_Side > 0 mirrors it.
    Private Function SideUnfavorable(ByVal Xload As Double, ByVal Xwall As Double, ByVal DR_Side As Integer, ByRef AutoText As String) As Boolean
        ' Example: wall at X = 10 and DR_Side = -1, a load at 8 is unfavorable and one at 12
        ' favorable. With DR_Side = 1 the results swap. A load exactly at the wall is unfavorable
        ' for DR_Side <= 0 and favorable otherwise, and DR_Side = 0 counts as excavation on the
        ' right.
        If DR_Side <= 0 Then
            AutoText = "Excavation on the right, load is on " & If(Xload <= Xwall, "left side", "right side")
            Return Xload <= Xwall
        Else
            AutoText = "Excavation on the left, load is on " & If(Xload <= Xwall, "left side", "right side")
            Return Xload > Xwall
        End If
    End Function

    ''' <summary>
    ''' An index outside DS.MyWall falls back to wall 0. If MyWall itself has no wall 0, the second
    ''' access throws to the caller.
    ''' </summary>
    Private Function WallX(ByRef DS As DesignSection, ByVal Windex As Integer) As Double
        Try
            Return DS.MyWall(Windex).X
        Catch ex As Exception
            Return DS.MyWall(0).X
        End Try
    End Function

    ''' <summary>
    ''' Load factor of line load MyIndex at stage MyN1. On the wall, or without Pz, the sign of Px
    ''' decides (pushing toward the excavation is unfavorable); off the wall a vertical load is judged
    ''' by its side of the wall and an inclined one by the sign of (wall - X)·Px·DR_Side. The trace, each line prefixed by MySpaceS,
    ''' is appended to EchoString.
    ''' </summary>
    Public Function LoadFactor_LineLoad(ByRef MyN1 As Integer, ByRef MyL As LineLoad, ByRef MyIndex As Integer, ByRef DS As DesignSection, ByRef ST As Stage,
                                        ByRef tempUserCode As General_SoilCode, ByRef SoilCase1 As Integer, ByRef EchoString As String, ByRef DR_Side As Integer,
                                        ByRef UseStandardFactorB As Boolean, ByRef StandardFactor As Double, ByRef MySpaceS As String) As Double
        ' The stage number is clamped to the load's last stored stage. Example: a load with 3
        ' stage entries examined at stage 5 uses entry 2.
        Dim k As Integer = Math.Min(MyN1, MyL.IsActive.GetUpperBound(0))
        Dim MyEcho As String = vbCrLf
        Dim AutoText As String = ""
        Dim Unfav As Boolean
        MyEcho += MySpaceS & "* Stage: " & MyN1 & ", examine Line load " & MyIndex & " at Elev. " & Math.Round(MyL.Z(k), 3) & ", Px = " & Math.Round(MyL.Px(k), 3) & ", Pz= " & Math.Round(MyL.Pz(k), 3) & vbCrLf
        ' Example with DR_Side = -1: Px = 5 is unfavorable and Px = -5 favorable. Px = 0 counts as
        ' unfavorable for either side. A load with both Px and Pz equal to 0 also takes this
        ' branch.
        If MyL.IsOnWall Or MyL.Pz(k) = 0 Then
            If DR_Side <= 0 Then
                Unfav = (MyL.Px(k) >= 0)
                AutoText = "Excavation on the right, load is pushing to the " & If(Unfav, "right", "left")
            Else
                Unfav = (MyL.Px(k) <= 0)
                AutoText = "Excavation on the left, load is pushing to the " & If(Unfav, "left", "right")
            End If
        ElseIf MyL.Px(k) = 0 Then
            Unfav = SideUnfavorable(MyL.X, WallX(DS, MyL.WallIndex), DR_Side, AutoText)
        Else
            ' Inclined load off the wall: sign of (wall - load) · Px, scaled by DR_Side.
            Unfav = ((WallX(DS, MyL.WallIndex) - MyL.X) * MyL.Px(k) * DR_Side <= 0)
            ' Example for the test above: wall X 10, load X 6, Px 3 and DR_Side -1 give (10 - 6) *
            ' 3 * (-1) = -12 <= 0, so the load is unfavorable. With Px = -3 the product is 12 and
            ' the load is favorable.
            AutoText = "Inclined load, Px= " & Math.Round(MyL.Px(k), 3) & " at x= " & Math.Round(MyL.X, 3)
        End If
        ' Kind 0 selects LineLoadFactors. MyL.IsPerm picks the permanent or variable factors.
        Dim LF As Double = FinishLoadFactor(0, MyIndex, DS, MyL.IsPerm, tempUserCode, SoilCase1, Unfav, AutoText, MyEcho, UseStandardFactorB, StandardFactor, MySpaceS, "line load")
        EchoString += MyEcho
        Return LF
    End Function

    ''' <summary>
    ''' Load factor of strip surcharge MyIndex: on the wall by the sign of the summed qX, otherwise
    ''' by the side of the wall of the strip's mid point.
    ''' </summary>
    Public Function LoadFactor_StripSurcharge(ByRef MyN1 As Integer, ByRef MyL As Surcharge, ByRef MyIndex As Integer, ByRef DS As DesignSection, ByRef ST As Stage,
                                              ByRef tempUserCode As General_SoilCode, ByVal SoilCase1 As Integer, ByRef EchoString As String, ByRef DR_Side As Integer,
                                              ByRef UseStandardFactorB As Boolean, ByRef StandardFactor As Double, ByRef MySpaceS As String) As Double
        Dim k As Integer = Math.Min(MyN1, MyL.IsActive.GetUpperBound(0))
        Dim MyEcho As String = vbCrLf
        Dim AutoText As String = ""
        Dim Unfav As Boolean
        Dim qxm As Double
        MyEcho += MySpaceS & "* Stage: " & MyN1 & ", examine surcharge load " & MyIndex & " 1st point at Elev. " & Math.Round(MyL.Z(0, k), 3) & ", x= " & Math.Round(MyL.X(0), 3) & ", qx = " & Math.Round(MyL.qX(0, k), 3) & ", qz= " & Math.Round(MyL.qZ(0, k), 3) & vbCrLf
        MyEcho += MySpaceS & "*                                   2nd point at Elev. " & Math.Round(MyL.Z(1, k), 3) & ", x= " & Math.Round(MyL.X(1), 3) & ", qx = " & Math.Round(MyL.qX(1, k), 3) & ", qz= " & Math.Round(MyL.qZ(1, k), 3) & vbCrLf
        If MyL.IsOnWall Then
            ' The two end values are summed without averaging, and only the sign matters. Example:
            ' qX 2 and -5 give -3, which is favorable for DR_Side <= 0.
            qxm = MyL.qX(0, k) + MyL.qX(1, k)
            If DR_Side <= 0 Then
                Unfav = (qxm >= 0)
                AutoText = "Excavation on the right, load is pushing to the " & If(Unfav, "right", "left")
            Else
                Unfav = (qxm <= 0)
                AutoText = "Excavation on the left, load is pushing to the " & If(Unfav, "left", "right")
            End If
        Else
            ' Example: ends at X = 4 and X = 8 give a mid point of 6, which is compared with the
            ' strip's own wall.
            Unfav = SideUnfavorable((MyL.X(0) + MyL.X(1)) / 2, WallX(DS, MyL.WallIndex), DR_Side, AutoText)
        End If
        Dim LF As Double = FinishLoadFactor(1, MyIndex, DS, MyL.IsPerm, tempUserCode, SoilCase1, Unfav, AutoText, MyEcho, UseStandardFactorB, StandardFactor, MySpaceS, "strip surcharge load")
        EchoString += MyEcho
        Return LF
    End Function

    ''' <summary>Footings are permanent loads, judged by the side of the wall of their centre.</summary>
    Public Function LoadFactor_Footing(ByRef MyN1 As Integer, ByRef MyL As Footing, ByRef MyIndex As Integer, ByRef DS As DesignSection, ByRef ST As Stage,
                                       ByRef tempUserCode As General_SoilCode, ByRef SoilCase1 As Integer, ByRef EchoString As String, ByRef DR_Side As Integer,
                                       ByRef UseStandardFactorB As Boolean, ByRef StandardFactor As Double) As Double
        Dim k As Integer = Math.Min(MyN1, MyL.IsActive.GetUpperBound(0))
        Dim MyEcho As String = vbCrLf
        Dim AutoText As String = ""
        ' Footing, building, area, point and vehicle traces get no line prefix; FinishLoadFactor
        ' receives "" for them.
        MyEcho += "* Stage: " & MyN1 & ", examine footing " & MyIndex & ", name:" & MyL.Name & " at Elev. " & Math.Round(MyL.z(k), 3) & ", x = " & Math.Round(MyL.x, 3) & ", y = " & Math.Round(MyL.y, 3) & ", P= " & Math.Round(MyL.P(k), 3) & vbCrLf
        ' The footing is compared with its own wall via WallX. Footings are always passed as
        ' permanent loads below.
        Dim Unfav As Boolean = SideUnfavorable(MyL.x, WallX(DS, MyL.WallIndex), DR_Side, AutoText)
        Dim LF As Double = FinishLoadFactor(2, MyIndex, DS, True, tempUserCode, SoilCase1, Unfav, AutoText, MyEcho, UseStandardFactorB, StandardFactor, "", "footing")
        EchoString += MyEcho
        Return LF
    End Function

    ''' <summary>Buildings are permanent loads, judged by the side of the wall of X0.</summary>
    Public Function LoadFactor_Building(ByRef MyN1 As Integer, ByRef MyL As Building, ByRef MyIndex As Integer, ByRef DS As DesignSection, ByRef ST As Stage,
                                        ByRef tempUserCode As General_SoilCode, ByRef SoilCase1 As Integer, ByRef EchoString As String, ByRef DR_Side As Integer,
                                        ByVal UseStandardFactorB As Boolean, ByVal StandardFactor As Double) As Double
        Dim MyEcho As String = vbCrLf
        Dim AutoText As String = ""
        MyEcho += "* Stage: " & MyN1 & ", Examine building" & MyIndex & ", name:" & MyL.Name & vbCrLf
        ' Buildings are always compared with wall 0, whichever wall they stand near.
        Dim Unfav As Boolean = SideUnfavorable(MyL.X0, WallX(DS, 0), DR_Side, AutoText)
        Dim LF As Double = FinishLoadFactor(3, MyIndex, DS, True, tempUserCode, SoilCase1, Unfav, AutoText, MyEcho, UseStandardFactorB, StandardFactor, "", "building")
        EchoString += MyEcho
        Return LF
    End Function

    ''' <summary>Area surcharges: by the side of the wall of the polygon's mean X.</summary>
    Public Function LoadFactor_UniformAreaSurcharge(ByVal MyN1 As Integer, ByRef MyL As UniformAreaSurcharge, ByVal MyIndex As Integer, ByRef DS As DesignSection, ByVal Xwall As Double,
                                                    ByRef tempUserCode As General_SoilCode, ByVal SoilCase1 As Integer, ByRef EchoString As String, ByVal DR_Side As Integer,
                                                    ByVal UseStandardFactorB As Boolean, ByVal StandardFactor As Double) As Double
        Dim k As Integer = Math.Min(MyN1, MyL.IsActive.GetUpperBound(0))
        Dim MyEcho As String = vbCrLf
        Dim AutoText As String = ""
        Dim Xm As Double = 0
        Dim i As Integer
        ' The plain mean of the vertex X values is used, not the area centroid. Example: vertices
        ' at X 0, 0, 10, 10 give 5. An empty array gives 0/0 = NaN, and every comparison in
        ' SideUnfavorable is False for NaN, so the load is treated as favorable.
        For i = 0 To MyL.X.GetUpperBound(0)
            Xm += MyL.X(i)
        Next
        Xm /= (MyL.X.GetUpperBound(0) + 1)
        MyEcho += "* Stage: " & MyN1 & ", examine area load " & MyIndex & ", name:" & MyL.Name & " at Elev. " & Math.Round(MyL.Z(k), 3) & ", qz= " & Math.Round(MyL.qZ(k), 3) & vbCrLf
        Dim Unfav As Boolean = SideUnfavorable(Xm, Xwall, DR_Side, AutoText)
        Dim LF As Double = FinishLoadFactor(4, MyIndex, DS, MyL.IsPerm, tempUserCode, SoilCase1, Unfav, AutoText, MyEcho, UseStandardFactorB, StandardFactor, "", "area load")
        EchoString += MyEcho
        Return LF
    End Function

    ''' <summary>
    ''' Point loads are judged by their X against the Xwall the caller passes in, and are permanent
    ''' or variable as MyL.IsPerm says.
    ''' </summary>
    Public Function LoadFactor_PointLoad(ByVal MyN1 As Integer, ByRef MyL As PointLoad, ByVal MyIndex As Integer, ByRef DS As DesignSection, ByVal Xwall As Double,
                                         ByRef tempUserCode As General_SoilCode, ByVal SoilCase1 As Integer, ByRef EchoString As String, ByVal DR_Side As Integer,
                                         ByVal UseStandardFactorB As Boolean, ByVal StandardFactor As Double) As Double
        Dim k As Integer = Math.Min(MyN1, MyL.IsActive.GetUpperBound(0))
        Dim MyEcho As String = vbCrLf
        Dim AutoText As String = ""
        MyEcho += "* Stage: " & MyN1 & ", examine point load " & MyIndex & ", name:" & MyL.Name & " at Elev. " & Math.Round(MyL.Z(k), 3) & ", x = " & Math.Round(MyL.X, 3) & ", y = " & Math.Round(MyL.Y, 3) & ", Pz= " & Math.Round(MyL.Pz(k), 3) & vbCrLf
        Dim Unfav As Boolean = SideUnfavorable(MyL.X, Xwall, DR_Side, AutoText)
        Dim LF As Double = FinishLoadFactor(5, MyIndex, DS, MyL.IsPerm, tempUserCode, SoilCase1, Unfav, AutoText, MyEcho, UseStandardFactorB, StandardFactor, "", "point load")
        EchoString += MyEcho
        Return LF
    End Function

    ''' <summary>Vehicles are variable loads, judged by the side of the wall of the vehicle's X.</summary>
    Public Function LoadFactor_Vehicle(ByVal MyN1 As Integer, ByRef MyL As Vehicle, ByVal MyIndex As Integer, ByRef DS As DesignSection, ByVal Xwall As Double,
                                       ByRef tempUserCode As General_SoilCode, ByVal SoilCase1 As Integer, ByRef EchoString As String, ByVal DR_Side As Integer,
                                       ByVal UseStandardFactorB As Boolean, ByVal StandardFactor As Double) As Double
        Dim k As Integer = Math.Min(MyN1, MyL.IsActive.GetUpperBound(0))
        Dim MyEcho As String = vbCrLf
        Dim AutoText As String = ""
        MyEcho += "* Stage: " & MyN1 & ", examine vehicle " & MyIndex & ", name:" & MyL.name & " at x = " & Math.Round(MyL.X(k), 3) & ", y = " & Math.Round(MyL.Y(k), 3) & vbCrLf
        ' A vehicle's position is stored per stage, so X(k) of the clamped stage is used. Vehicles
        ' are always passed as variable loads below.
        Dim Unfav As Boolean = SideUnfavorable(MyL.X(k), Xwall, DR_Side, AutoText)
        Dim LF As Double = FinishLoadFactor(6, MyIndex, DS, False, tempUserCode, SoilCase1, Unfav, AutoText, MyEcho, UseStandardFactorB, StandardFactor, "", "vehicle")
        EchoString += MyEcho
        Return LF
    End Function
#End Region

End Module
