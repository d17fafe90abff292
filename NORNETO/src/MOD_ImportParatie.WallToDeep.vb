' Builds one analysis wall record (MyW) from an imported wall description (WIN_W) and its
' placement and restraint data (WIN_B). It picks one of four construction paths from WIN_W.Type
' and scales section properties by a unit factor chosen from MyU. It resolves the wall material by
' name through the parallel arrays MAT_NAME, MAT_E, MAT_TypeDeep and MAT_IndexDeep, which are
' indexed alike. When a material has no usable match of the right kind, it appends a copy of entry
' 0 of the Concrete or Steel array and records the source index in MAT_PARC or MAT_PARS. Common
' diaphragm values, the active-step flags and the end restraints are then written for every type.
Imports NORNETO.ModMain
Imports NORNETO.MOD_UTILITY
Imports NORNETO.MODsoils
Imports NORNETO.MOD_RET_MAIN
Imports NORNETO.MOD_MSG
Imports NORNETO.MOD_TEE
Imports NORNETO.MOD_ELLE
Imports NORNETO.CRIPI_APS_V2_MODULE
Imports System.Threading.Thread

Partial Module MOD_ImportParatie

    ''' <summary>
    ''' Fills MyW in place; MyU 1 is the English unit case and 2 is SI, and nST is the highest
    ''' construction step index, so IsActive ends with nST+1 entries. The Concrete and Steel arrays
    ''' must already hold an entry 0, because new material entries are copied from it.
    ''' </summary>
    Public Sub WINPARA_WALL_TODEEP(ByRef WIN_W As WINPARA_WallProp, ByRef WIN_B As WINPARA_Beam,
                                   ByRef MyW As Wall, ByRef MAT_E() As Double, ByRef MAT_NAME() As String, ByRef MyU As Integer,
                                   ByRef MAT_TypeDeep() As Integer,
                                   ByRef MAT_IndexDeep() As Integer, ByRef MAT_PARS() As Integer, ByRef MAT_PARC() As Integer,
                                   ByRef MAT_PARR() As Integer, ByRef nST As Integer)

        Dim s As Integer
        Dim i As Integer
        ' Factor that multiplies every input length before section quantities are formed: 12 for
        ' the English case and 100 for SI, so a 0.8 thickness becomes a depth of 80 in SI. Areas
        ' therefore scale by its square and inertias by its fourth power.
        Dim mmForce As Double = 100.0
        Dim dmmForce As Double = 1000.0
        ' Any MyU other than 1 or 2 keeps the SI factor of 100, but the later MyU tests then set
        ' no strengths or moduli at all, so those fields keep whatever MyW already held.
        Select Case MyU
            Case 1 ' ENGLISH
                mmForce = 12.0
            Case 2 ' SI
                mmForce = 100.0
        End Select

        ' Placeholder labels; any type branch that does not overwrite them leaves "NA/N" in the
        ' record.
        MyW.Sheet.Designation = "NA/N"
        MyW.Beam.DES = "NA/N"
        MyW.Beam.Name = "NA/N"
        MyW.Beam.Section = "NA/N"

        ' Only index 0 of the diaphragm array is used anywhere below, so the array is cut down to
        ' (or created with) a single entry.
        ReDim Preserve MyW.Diaphragm(0)
        MyW.UseCover = False ' SMALL ERROR 06 MAY 2019

        ReDim Preserve MyW.Diaphragm(0)
        MyW.Diaphragm(0).UseMultipleLayers = False
        MyW.Diaphragm(0).nLtop = 0
        MyW.Diaphragm(0).nLbot = 0

        ' Called with zero top and zero bottom layers. The RBot(0), RTop(0), NRbot(0) and similar
        ' writes further down rely on index 0 existing after this call.
        Call SlabResetReinforcementLayers(MyW.Diaphragm(0), 0, 0)
        ' Any exception here is swallowed, leaving the shear bar fields as they were; Ast rounds
        ' to 1.131 for the 1.2 diameter (π·1.44/4 ≈ 1.13097).
        Try
            MyW.Diaphragm(0).Rv.Name = "D12" ' add only shear reinforcement
            MyW.Diaphragm(0).Rv.D = 1.2
            MyW.Diaphragm(0).Rv.Ast = Math.Round((Math.PI * MyW.Diaphragm(0).Rv.D ^ 2 / 4), 3)
            MyW.Diaphragm(0).Sv = 15.0
            MyW.Diaphragm(0).Sh = 15.0
        Catch ex As Exception
        End Try

        ' Length is measured downward from the top elevation, e.g. top 0 and bottom -12 give L =
        ' 12.
        MyW.Top = WIN_B.TopElevation
        MyW.L = MyW.Top - WIN_B.BottomElevation
        ' ReDim without Preserve clears every flag to False before the active range is set.
        ReDim MyW.IsActive(nST)
        ' Both step bounds are clamped into 0..nST, e.g. from 2 and to 99 with nST = 5 marks steps
        ' 2 through 5. If the clamped start exceeds the clamped end the loop does not run and the
        ' wall is inactive at every step. Errors are swallowed, leaving whatever flags were set.
        Try
            Dim iS1 As Integer = WIN_B.LCActiveToStep
            iS1 = Math.Min(iS1, nST)
            iS1 = Math.Max(iS1, 0)
            Dim iS2 As Integer = WIN_B.LCActiveFromStep
            iS2 = Math.Min(iS2, nST)
            iS2 = Math.Max(iS2, 0)
            Dim isx As Integer
            For isx = iS2 To iS1
                MyW.IsActive(isx) = True
            Next
        Catch ex As Exception
        End Try
        ' Types 0 and 1 are unit-width plates (WallType 4), type 2 is a reinforced pile row and
        ' type 3 a tubular pile row (both WallType 3). Any other type skips straight to the common
        ' settings after End Select.
        Select Case WIN_W.Type
            Case 0
                MyW.WallType = 4 ' sheet
                ' Spacing fixed at 1 so every property below is per unit width of wall.
                MyW.W = Math.Round(WIN_W.Thickness, 4)
                MyW.S = 1 ' stpe unitario  della parete
                MyW.Sact = 1
                MyW.Spass = 1
                MyW.Name = WIN_B.WallProperty

                'LOAD SNAP VALUES 
                MyW.Sheet.Designation = WIN_B.WallProperty
                ' Rectangular plate properties in scaled units. With thickness 0.8 in SI: Ixx =
                ' 0.512/12·100^4 ≈ 4,266,666.67, A = 0.8·100² = 8000, Tf = 8000/(1.707·100) ≈
                ' 46.87, Sxx = 100·80²/6 ≈ 106,666.67 and h = 80.
                MyW.Sheet.Ixx = Math.Round(MyW.S * WIN_W.Thickness ^ 3 / 12 * mmForce ^ 4, 2)
                MyW.Sheet.A = Math.Round(WIN_W.Thickness * MyW.S * (mmForce) ^ 2, 2)
                MyW.Sheet.Tf = Math.Round((MyW.Sheet.A / (1.707 * MyW.S * mmForce)), 2)
                MyW.Sheet.Tw = MyW.Sheet.Tf
                MyW.Sheet.b = MyW.S * mmForce
                MyW.Sheet.Country = "None"
                ' Replaces the WallProperty designation assigned a few lines above, so the sheet
                ' keeps "none" unless the steel-material branch further down sets it from the
                ' description.
                MyW.Sheet.Designation = "none"
                MyW.Sheet.HotRolled = " "
                MyW.Sheet.Interlock = " "
                MyW.Sheet.Manufacturer = " "
                MyW.Sheet.W = 0.0
                MyW.Sheet.Sxx = Math.Round(MyW.S * mmForce * (MyW.W * mmForce) ^ 2 / 6.0, 2)
                MyW.Sheet.h = MyW.W * mmForce

                'ASSIGN RECTANGULAR CONCRETE BEAM
                MyW.Diaphragm(0).IsRect = True
                MyW.Diaphragm(0).IsSpiral = False

                MyW.Diaphragm(0).IsRect = True
                MyW.Diaphragm(0).IsSpiral = False
                ' The same plate is also described as a rectangular concrete section of width
                ' S·factor and depth W·factor; for the 0.8 SI example A = 100·80 = 8000.
                MyW.Diaphragm(0).Bf = (MyW.S * mmForce)
                MyW.Diaphragm(0).Bw = (MyW.S * mmForce)
                MyW.Diaphragm(0).D = MyW.W * mmForce
                MyW.Diaphragm(0).A = Math.Round(MyW.Diaphragm(0).Bf * MyW.Diaphragm(0).D, 3)
                MyW.Diaphragm(0).Tw = 0
                MyW.Diaphragm(0).Tf = 0

                ' Default longitudinal steel is 8 bars of 2.5 diameter top and bottom, each of
                ' area π·6.25/4 ≈ 4.909, giving AsBot = AsTop ≈ 39.27 with cover 7.
                MyW.Diaphragm(0).RBot(0).Name = "D25"
                MyW.Diaphragm(0).RBot(0).D = 2.5
                MyW.Diaphragm(0).RBot(0).Ast = Math.PI * MyW.Diaphragm(0).RBot(0).D ^ 2 / 4.0
                MyW.Diaphragm(0).RTop(0) = MyW.Diaphragm(0).RBot(0)
                MyW.Diaphragm(0).NRbot(0) = 8.0
                MyW.Diaphragm(0).NRtop(0) = 8.0
                MyW.Diaphragm(0).AsBot(0) = MyW.Diaphragm(0).RBot(0).Ast * MyW.Diaphragm(0).NRbot(0)
                MyW.Diaphragm(0).AsTop(0) = MyW.Diaphragm(0).RTop(0).Ast * MyW.Diaphragm(0).NRtop(0)
                MyW.Diaphragm(0).Cbot(0) = 7.0
                MyW.Diaphragm(0).Ctop(0) = 7.0

                MyW.Diaphragm(0).Rv.Name = "D12" ' add only shear reinforcement
                MyW.Diaphragm(0).Rv.D = 1.2
                MyW.Diaphragm(0).Rv.Ast = Math.PI * MyW.Diaphragm(0).Rv.D ^ 2 / 4
                MyW.Diaphragm(0).Sv = 15
                MyW.Diaphragm(0).Sh = 15

                ' Same value as the sheet Ixx but without rounding.
                MyW.Diaphragm(0).Ixx = 1.0 / 12.0 * (MyW.S * mmForce) * (MyW.W * mmForce) ^ 3
                MyW.Diaphragm(0).Iyy = 0.0

                ' The first name match wins because of Exit For; with no match Econc, the material
                ' indexes and the wall type stay as they came in. MAT_TypeDeep 1 reuses an
                ' existing concrete index, 0 treats the wall as steel (WallType 1), and any other
                ' value appends a renamed copy of Concrete(0) carrying the imported modulus.
                ' MAT_PARC is then grown to the new concrete upper bound and maps that entry back
                ' to import index s.
                For s = 0 To MAT_NAME.GetUpperBound(0)
                    If MAT_NAME(s) = WIN_W.MaterialName Then
                        MyW.Econc = MAT_E(s)
                        MyW.Diaphragm(0).E = MAT_E(s)
                        If MAT_TypeDeep(s) = 1 Then
                            MyW.ConcMatIndex = MAT_IndexDeep(s)
                            MyW.SteelMatIndex = 0
                        ElseIf MAT_TypeDeep(s) = 0 Then
                            MyW.ConcMatIndex = 0
                            MyW.SteelMatIndex = MAT_IndexDeep(s)
                            MyW.WallType = 1
                            MyW.Esteel = MAT_E(s)
                        Else
                            i = Concrete.GetUpperBound(0)
                            i = i + 1
                            ReDim Preserve Concrete(i)
                            Copy_Material(Concrete(0), Concrete(i))
                            Concrete(i).E = MAT_E(s)
                            Concrete(i).Name = "From Paratie_copy_" + MAT_NAME(s)
                            MyW.ConcMatIndex = i
                            MyW.SteelMatIndex = 0
                            ReDim Preserve MAT_PARC(i)
                            MAT_PARC(i) = s
                        End If
                        Exit For
                    End If
                Next s
                ' Concrete strength is derived from the concrete modulus. SI: with Econc 30000,
                ' 0.145·30000/57 ≈ 76.316, squared ≈ 5824.1, divided by 0.145 ≈ 40166.2, then
                ' /1000 gives Fc ≈ 40.166. English: 3600/57 squared ≈ 3988.9, so Fc ≈ 3.9889.
                If MyW.WallType <> 1 Then
                    If MyU = 2 Then
                        MyW.Esteel = 200100.0
                        MyW.Fc = Math.Round((((0.145 * MyW.Econc) / 57.0) ^ 2) / 0.145, 1) / 1000.0
                        MyW.FyRebar = 515.0
                        MyW.FySteel = 275.0
                    ElseIf MyU = 1 Then
                        MyW.Esteel = 29000.0
                        MyW.Fc = Math.Round((MyW.Econc / 57.0) ^ 2, 1) / 1000.0
                        MyW.FyRebar = 60.0
                        MyW.FySteel = 36.0
                    End If
                Else
                    ' For a steel sheet, Econc was taken from the steel modulus in the loop above,
                    ' so fixed concrete values (20000 SI, 3600 English) replace it here; Esteel
                    ' keeps the imported modulus.
                    MyW.Sheet.Designation = WIN_W.Description
                    If MyU = 2 Then
                        MyW.Econc = 20000.0
                        MyW.Fc = Math.Round((((0.145 * MyW.Econc) / 57.0) ^ 2) / 0.145, 1) / 1000.0
                        MyW.FyRebar = 515.0
                        MyW.FySteel = 275.0
                    ElseIf MyU = 1 Then
                        MyW.Econc = 3600.0
                        MyW.Fc = Math.Round((MyW.Econc / 57.0) ^ 2, 1) / 1000.0
                        MyW.FyRebar = 60.0
                        MyW.FySteel = 36.0
                    End If
                End If

                ReDim MyW.UserBeams(0)
                MyW.UserBeams(0).E = MyW.Econc
                MyW.UserBeams(0).I = 1.0 / 12.0 * MyW.W ^ 3 * MyW.S
                MyW.UserBeams(0).Ztop = MyW.Top
                MyW.UserBeams(0).Zbot = MyW.Top - MyW.L
                MyW.UserBeams(0).ERC1 = 0
                MyW.UserBeams(0).ERC2 = 0

            ' Plate built like type 0 except that W is not rounded and no sheet properties are
            ' written.
            Case 1
                MyW.WallType = 4 ' sheet
                MyW.W = (WIN_W.Thickness)
                MyW.S = 1.0 ' stpe unitario  della parete   
                MyW.Sact = 1.0
                MyW.Spass = 1.0
                MyW.Name = WIN_B.WallProperty
                ' ASSIGN RECTANGULAR CONCRETE BEAM
                MyW.Diaphragm(0).IsRect = True
                MyW.Diaphragm(0).IsSpiral = False
                MyW.Diaphragm(0).Bf = (MyW.S * mmForce)
                MyW.Diaphragm(0).Bw = (MyW.S * mmForce)
                MyW.Diaphragm(0).D = MyW.W * mmForce
                MyW.Diaphragm(0).A = Math.Round(MyW.Diaphragm(0).Bf * MyW.Diaphragm(0).D, 3)
                MyW.Diaphragm(0).Tw = 0
                MyW.Diaphragm(0).Tf = 0
                MyW.Diaphragm(0).RBot(0).Name = "D25"
                MyW.Diaphragm(0).RBot(0).D = 2.5
                MyW.Diaphragm(0).RBot(0).Ast = Math.PI * MyW.Diaphragm(0).RBot(0).D ^ 2 / 4.0
                MyW.Diaphragm(0).RTop(0) = MyW.Diaphragm(0).RBot(0)
                MyW.Diaphragm(0).NRbot(0) = 8.0
                MyW.Diaphragm(0).NRtop(0) = 8.0
                MyW.Diaphragm(0).AsBot(0) = MyW.Diaphragm(0).RBot(0).Ast * MyW.Diaphragm(0).NRbot(0)
                MyW.Diaphragm(0).AsTop(0) = MyW.Diaphragm(0).RTop(0).Ast * MyW.Diaphragm(0).NRtop(0)
                MyW.Diaphragm(0).Cbot(0) = 7.0
                MyW.Diaphragm(0).Ctop(0) = 7.0

                MyW.Diaphragm(0).Ixx = 1.0 / 12.0 * (MyW.S * mmForce) * (MyW.W * mmForce) ^ 3
                MyW.Diaphragm(0).Iyy = 0.0
                ' Unlike type 0, only MAT_TypeDeep 1 reuses an index; every other type, steel
                ' included, appends a concrete copy, so this wall never switches to WallType 1.
                For s = 0 To MAT_NAME.GetUpperBound(0)
                    If MAT_NAME(s) = WIN_W.MaterialName Then
                        MyW.Econc = MAT_E(s)
                        MyW.Diaphragm(0).E = MAT_E(s)
                        If MAT_TypeDeep(s) = 1 Then
                            MyW.ConcMatIndex = MAT_IndexDeep(s)
                            MyW.SteelMatIndex = 0
                        Else
                            i = Concrete.GetUpperBound(0)
                            i = i + 1
                            ReDim Preserve Concrete(i)
                            Copy_Material(Concrete(0), Concrete(i))
                            Concrete(i).E = MAT_E(s)
                            Concrete(i).Name = "From Paratie_copy_" + MAT_NAME(s)
                            MyW.ConcMatIndex = i
                            MyW.SteelMatIndex = 0
                            ReDim Preserve MAT_PARC(i)
                            MAT_PARC(i) = s
                        End If
                        Exit For
                    End If
                Next s

                ' Steel modulus and strengths come from the unit system only; Fc follows the same
                ' conversion of Econc as in type 0.
                If MyU = 2 Then
                    MyW.Esteel = 200100.0
                    MyW.Fc = Math.Round((((0.145 * MyW.Econc) / 57.0) ^ 2) / 0.145, 1) / 1000.0
                    MyW.FyRebar = 515.0
                    MyW.FySteel = 275.0
                ElseIf MyU = 1 Then
                    MyW.Esteel = 29000.0
                    MyW.Fc = Math.Round((MyW.Econc / 57.0) ^ 2, 1) / 1000.0
                    MyW.FyRebar = 60.0
                    MyW.FySteel = 36.0
                End If
                ReDim MyW.UserBeams(0)
                MyW.UserBeams(0).E = MyW.Econc
                MyW.UserBeams(0).I = 1.0 / 12.0 * MyW.W ^ 3 * MyW.S
                MyW.UserBeams(0).Ztop = MyW.Top
                MyW.UserBeams(0).Zbot = MyW.Top - MyW.L
                MyW.UserBeams(0).ERC1 = 0
                MyW.UserBeams(0).ERC2 = 0
            ' Pile row: W is the pile diameter rounded to 2 decimals and S the pile spacing, used
            ' for active and passive widths alike.
            Case 2
                MyW.WallType = 3
                MyW.W = Math.Round((WIN_W.PileDiameter), 2)
                MyW.S = WIN_W.PileStep
                MyW.Sact = MyW.S
                MyW.Spass = MyW.S
                MyW.Name = WIN_B.WallProperty
                ' Inertia comes from an equivalent plate of width S and the wall Thickness, not
                ' from the pile diameter. With S 1.2, thickness 0.6 and factor 100: 120·60³/12 =
                ' 2,160,000; Sxx divides by half the scaled diameter, e.g. W 0.8 gives
                ' 2,160,000/40 = 54,000.
                MyW.Beam.Ixx = Math.Round(MyW.S * mmForce * WIN_W.Thickness ^ 3 * mmForce ^ 3 / 12, 2)
                MyW.Beam.Iyy = MyW.Beam.Ixx
                MyW.Beam.Sxx = MyW.Beam.Ixx / ((MyW.W * mmForce) * 0.5)
                MyW.Beam.Syy = MyW.Beam.Sxx
                MyW.UseReinforcement = True
                ' Area is that of the full circle, π·80²/4 ≈ 5026.55 for W 0.8 in SI.
                MyW.Beam.A = Math.Round(Math.PI * (MyW.W * mmForce) ^ 2 / 4.0, 4)
                MyW.Beam.T = 0.0001
                MyW.Beam.Zyy = 0
                MyW.Beam.Zxx = 0
                MyW.Beam.tw = 0
                MyW.Beam.tf = 0
                MyW.Beam.rY = 1
                MyW.Beam.rX = 1
                MyW.Beam.rT = 0
                MyW.Beam.Section = "None"

                ' The concrete section is flagged rectangular with side equal to the scaled
                ' diameter, but its A, Ixx and Iyy are copied from the circular beam values.
                MyW.Diaphragm(0).IsSpiral = False
                MyW.Diaphragm(0).IsRect = True
                MyW.Diaphragm(0).D = Math.Round(MyW.W * mmForce, 3)
                MyW.Diaphragm(0).Bf = MyW.Diaphragm(0).D
                MyW.Diaphragm(0).Bw = MyW.Diaphragm(0).Bf
                MyW.Diaphragm(0).A = MyW.Beam.A
                MyW.Diaphragm(0).Ixx = MyW.Beam.Ixx
                MyW.Diaphragm(0).Iyy = MyW.Beam.Iyy
                MyW.Diaphragm(0).Rv.Name = "D12" ' add only shear reinforcement
                MyW.Diaphragm(0).Rv.D = 1.2
                MyW.Diaphragm(0).Rv.Ast = Math.PI * MyW.Diaphragm(0).Rv.D ^ 2 / 4
                MyW.Diaphragm(0).Sv = 15
                MyW.Diaphragm(0).Sh = 15

                ' As in type 1, only MAT_TypeDeep 1 reuses an existing index; any other match
                ' appends a copy of Concrete(0) and records it in MAT_PARC.
                For s = 0 To MAT_NAME.GetUpperBound(0)
                    If MAT_NAME(s) = WIN_W.MaterialName Then
                        MyW.Econc = MAT_E(s)
                        MyW.Diaphragm(0).E = MAT_E(s)
                        If MAT_TypeDeep(s) = 1 Then
                            MyW.ConcMatIndex = MAT_IndexDeep(s)
                            MyW.SteelMatIndex = 0
                        Else
                            i = Concrete.GetUpperBound(0)
                            i = i + 1
                            ReDim Preserve Concrete(i)
                            Copy_Material(Concrete(0), Concrete(i))
                            Concrete(i).E = MAT_E(s)
                            Concrete(i).Name = "From Paratie_copy_" + MAT_NAME(s)
                            MyW.ConcMatIndex = i
                            MyW.SteelMatIndex = 0
                            ReDim Preserve MAT_PARC(i)
                            MAT_PARC(i) = s
                        End If
                        Exit For
                    End If
                Next s
                If MyU = 2 Then
                    MyW.Esteel = 200100.0
                    MyW.Fc = Math.Round((((0.145 * MyW.Econc) / 57.0) ^ 2) / 0.145, 1) / 1000.0
                    MyW.FyRebar = 515.0
                    MyW.FySteel = 275.0
                    MyW.Esteel = 200100.0
                ElseIf MyU = 1 Then
                    MyW.Esteel = 29000.0
                    MyW.Fc = Math.Round((MyW.Econc / 57.0) ^ 2, 1) / 1000.0
                    MyW.FyRebar = 60.0
                    MyW.FySteel = 36.0
                    MyW.Esteel = 29000.0
                End If

                MyW.Diaphragm(0).Tw = 0.0
                MyW.Diaphragm(0).Tf = 0
                MyW.Diaphragm(0).AsBot(0) = 1
                MyW.Diaphragm(0).AsTop(0) = 1
                MyW.Diaphragm(0).RBot(0).Name = "D25"
                MyW.Diaphragm(0).RBot(0).D = 2.5
                MyW.Diaphragm(0).RBot(0).Ast = Math.PI *
                                               MyW.Diaphragm(0).RBot(0).D ^ 2 / 4.0
                MyW.Diaphragm(0).RTop(0) = MyW.Diaphragm(0).RBot(0)
                MyW.Diaphragm(0).NRbot(0) = 8.0
                MyW.Diaphragm(0).NRtop(0) = 8.0
                MyW.Diaphragm(0).Rv.Name = "D12" ' add only shear reinforcement
                MyW.Diaphragm(0).Rv.D = 1.2
                MyW.Diaphragm(0).Rv.Ast = Math.PI * MyW.Diaphragm(0).Rv.D ^ 2 / 4
                MyW.Diaphragm(0).Sv = 15
                ' With 8 bars of area ≈ 4.909 top and bottom, AsBot and AsTop both come to ≈
                ' 39.27.
                MyW.Diaphragm(0).AsBot(0) = MyW.Diaphragm(0).RBot(0).Ast * MyW.Diaphragm(0).NRbot(0)
                MyW.Diaphragm(0).AsTop(0) = MyW.Diaphragm(0).RTop(0).Ast * MyW.Diaphragm(0).NRtop(0)

                ' Cover is 7 for SI and 2.5 for English; any other MyU leaves the cover values
                ' from earlier in the routine.
                Select Case MyU
                    Case 2
                        MyW.Diaphragm(0).Cbot(0) = 7.0
                        MyW.Diaphragm(0).Ctop(0) = 7.0
                    Case 1
                        MyW.Diaphragm(0).Cbot(0) = 2.5
                        MyW.Diaphragm(0).Ctop(0) = 2.5
                End Select
            ' Tubular pile row without reinforcement.
            Case 3
                MyW.WallType = 3
                MyW.W = Math.Round(WIN_W.Diameter, 5)
                MyW.S = WIN_W.PileStep

                ' Zero diameter falls back to the spacing and zero spacing to 1. W is tested
                ' first, so when both are zero W stays 0 while S becomes 1.
                If MyW.W = 0 Then MyW.W = MyW.S
                If MyW.S = 0 Then MyW.S = 1.0

                MyW.Sact = MyW.S
                MyW.Spass = MyW.S
                MyW.Name = WIN_B.WallProperty
                MyW.UseReinforcement = False
                MyW.Beam.IsPipe = True
                MyW.Beam.IsBeam = False
                ' Inertia again comes from an equivalent plate of width S and the wall Thickness,
                ' scaled by the factor to the fourth power.
                MyW.Beam.Ixx = Math.Round(MyW.S * mmForce * WIN_W.Thickness ^ 3 * mmForce ^ 3 / 12, 2)
                MyW.ConcreteEffectI = 0.0

                ' With homogenisation, Ixx is scaled by Epile/Ec, and only when both moduli are
                ' found. The loop has no Exit For, so for duplicate names the last match wins.
                ' Without homogenisation the tube is marked as concrete filled instead.
                If WIN_W.HomegeneizeToOuterPileMaterial = 1 Then
                    Dim Ec As Double = 0.0
                    Dim Epile As Double = 0.0
                    For s = 0 To MAT_NAME.GetUpperBound(0)
                        If MAT_NAME(s) = WIN_W.MaterialName Then
                            Ec = MAT_E(s)
                        End If
                        If MAT_NAME(s) = WIN_W.MaterialOuterPileName Then
                            Epile = MAT_E(s)
                        End If
                    Next s
                    If Epile <> 0 And Ec <> 0 Then
                        MyW.Beam.Ixx *= (Epile / Ec)
                    End If
                Else
                    MyW.FillWConcrete = True
                End If

                MyW.Beam.Iyy = MyW.Beam.Ixx
                MyW.Beam.Sxx = MyW.Beam.Ixx / ((MyW.W * mmForce) * 0.5)
                MyW.Beam.Syy = MyW.Beam.Sxx

                ' T is the wall thickness of a tube of outer diameter D whose inertia equals Ixx,
                ' from Ixx = π(D⁴ − (D−2T)⁴)/64. Example: D 100 and Ixx ≈ 1,688,113 give an inner
                ' diameter of 90 and T = 5.
                MyW.Beam.D = MyW.W * mmForce
                ' tP equals T. When 64·Ixx/π exceeds D^4, Math.Pow of a
                ' negative base to 0.25 returns NaN, and that NaN flows into A, tw, tf and rY.
                MyW.Beam.T = (MyW.Beam.D - (MyW.Beam.D ^
                                              4 - 64 * MyW.Beam.Ixx / Math.PI) ^
                             0.25) / 2
                ' Ring area for the example: π(100² − 90²)/4 ≈ 1492.26, so rY =
                ' √(1,688,113/1492.26) ≈ 33.63.
                MyW.Beam.A = Math.Round(Math.PI *
                                        (MyW.Beam.D ^ 2 -
                                         (MyW.Beam.D - 2 *
                                          MyW.Beam.T) ^ 2) / 4, 4)
                MyW.Beam.tP = MyW.Beam.T
                MyW.Beam.Zyy = Math.Round(MyW.Beam.Sxx, 3)
                MyW.Beam.Zxx = Math.Round(MyW.Beam.Sxx, 3)
                MyW.Beam.tw = Math.Round(MyW.Beam.T, 3)
                MyW.Beam.tf = Math.Round(MyW.Beam.T, 3)
                MyW.Beam.bf = Math.Round(MyW.Beam.D * 0.5, 3)
                MyW.Beam.rY = Math.Sqrt(MyW.Beam.Ixx / MyW.Beam.A)
                MyW.Beam.rX = MyW.Beam.rY
                MyW.Beam.rT = MyW.Beam.rY
                MyW.Beam.Section = "From Paratie"
                MyW.Beam.DES = "From Paratie"

                ' The concrete section uses WIN_W.PileDiameter, while the steel tube above uses
                ' WIN_W.Diameter.
                MyW.Diaphragm(0).IsRect = True
                MyW.Diaphragm(0).IsSpiral = False
                MyW.Diaphragm(0).Bf = WIN_W.PileDiameter * mmForce
                MyW.Diaphragm(0).Bw = WIN_W.PileDiameter * mmForce
                MyW.Diaphragm(0).D = WIN_W.PileDiameter * mmForce
                MyW.Diaphragm(0).A = Math.Round(Math.PI / 4 * MyW.Diaphragm(0).D ^ 2, 3)
                MyW.Diaphragm(0).Tw = 0.0
                MyW.Diaphragm(0).Tf = 0
                MyW.Diaphragm(0).AsBot(0) = 1
                MyW.Diaphragm(0).AsTop(0) = 1
                MyW.Diaphragm(0).NRbot(0) = 0
                MyW.Diaphragm(0).NRtop(0) = 0
                MyW.Diaphragm(0).RBot(0).Name = "D25"
                MyW.Diaphragm(0).RBot(0).D = 2.5
                MyW.Diaphragm(0).RBot(0).Ast = Math.PI * MyW.Diaphragm(0).RBot(0).D ^ 2 / 4.0
                MyW.Diaphragm(0).RTop(0) = MyW.Diaphragm(0).RBot(0)
                ' These counts of 8 are replaced below whenever the bar-layout test succeeds.
                MyW.Diaphragm(0).NRbot(0) = 8.0
                MyW.Diaphragm(0).NRtop(0) = 8.0

                MyW.Diaphragm(0).Rv.Name = "D12" ' add only shear reinforcement
                MyW.Diaphragm(0).Rv.D = 1.2
                MyW.Diaphragm(0).Rv.Ast = Math.PI * MyW.Diaphragm(0).Rv.D ^ 2 / 4
                MyW.Diaphragm(0).Sv = 15
                MyW.Diaphragm(0).AsBot(0) = MyW.Diaphragm(0).RBot(0).Ast * MyW.Diaphragm(0).NRbot(0)
                MyW.Diaphragm(0).AsTop(0) = MyW.Diaphragm(0).RTop(0).Ast * MyW.Diaphragm(0).NRtop(0)
                Select Case MyU
                    Case 2
                        MyW.Diaphragm(0).Cbot(0) = 7.0
                        MyW.Diaphragm(0).Ctop(0) = 7.0
                    Case 1
                        MyW.Diaphragm(0).Cbot(0) = 2.5
                        MyW.Diaphragm(0).Ctop(0) = 2.5
                End Select

                MyW.Diaphragm(0).Ixx = MyW.Beam.Ixx
                MyW.Diaphragm(0).Iyy = MyW.Beam.Ixx

                ' Bars are placed on the circle at cover depth with spacing twice the cover. For D
                ' 80 and cover 7 in SI: π·66 ≈ 207.35, /14 ≈ 14.81, rounded to 15 bars.
                ' AwayFromZero sends an exact half such as 14.5 to 15 instead of 14. Bar area is
                ' then Iact divided by the squared radius to the bars, (40 − 7)² = 1089, so an
                ' Iact of 5445 gives Ast 5.0 and a diameter of √(20/π) ≈ 2.523, named "D2.523".
                Dim Iact As Double = WIN_W.Inertia * mmForce ^ 4
                Dim ires As Double = Math.PI * (MyW.Diaphragm(0).D - 2 * MyW.Diaphragm(0).Cbot(0))
                If ires >= 0 Then
                    ires = ires / (2 * MyW.Diaphragm(0).Cbot(0))
                    ires = Math.Round(ires, 0, MidpointRounding.AwayFromZero)
                    MyW.Diaphragm(0).NRbot(0) = ires
                    MyW.Diaphragm(0).NRtop(0) = 0
                    ires = Iact / ((MyW.Diaphragm(0).D * 0.5 - MyW.Diaphragm(0).Cbot(0)) ^ 2)
                    MyW.Diaphragm(0).RBot(0).Ast = Math.Round(ires, 2)
                    MyW.Diaphragm(0).RBot(0).D = Math.Round(Math.Sqrt(4 * MyW.Diaphragm(0).RBot(0).Ast / Math.PI), 3)
                    MyW.Diaphragm(0).RBot(0).Name = "D" & MyW.Diaphragm(0).RBot(0).D
                    MyW.Diaphragm(0).RTop(0) = MyW.Diaphragm(0).RBot(0)
                Else
                    ires = 0
                    MyW.Diaphragm(0).NRtop(0) = 0
                    MyW.Diaphragm(0).NRbot(0) = 0
                End If
                ' Only a bottom layer is carried; the top area is forced to 0 even though RTop
                ' copies the bar.
                MyW.Diaphragm(0).AsBot(0) = MyW.Diaphragm(0).RBot(0).Ast * MyW.Diaphragm(0).NRbot(0)
                MyW.Diaphragm(0).AsTop(0) = 0
                ' Flag values 0 and 1 run the same mapping; any other flag value skips material
                ' mapping entirely. MAT_TypeDeep 0 reuses an existing steel index, and any other
                ' matched type appends a renamed copy of Steel(0) with MAT_PARS mapping it back to
                ' import index s.
                If WIN_W.HomegeneizeToOuterPileMaterial = 0 Then
                    For s = 0 To MAT_NAME.GetUpperBound(0)
                        If MAT_NAME(s) = WIN_W.MaterialName Then
                            If MAT_TypeDeep(s) = 0 Then
                                MyW.ConcMatIndex = 0
                                MyW.SteelMatIndex = MAT_IndexDeep(s)
                                MyW.Esteel = MAT_E(s)
                            Else
                                i = Steel.GetUpperBound(0)
                                i = i + 1
                                ReDim Preserve Steel(i)
                                Copy_Material(Steel(0), Steel(i))
                                Steel(i).E = MAT_E(s)
                                MyW.Esteel = MAT_E(s)
                                Steel(i).Name = "From Paratie_copy_" + MAT_NAME(s)
                                MyW.ConcMatIndex = 0
                                MyW.SteelMatIndex = i
                                ReDim Preserve MAT_PARS(i)
                                MAT_PARS(i) = s
                            End If
                            Exit For
                        End If
                    Next s
                End If
                If WIN_W.HomegeneizeToOuterPileMaterial = 1 Then
                    For s = 0 To MAT_NAME.GetUpperBound(0)
                        If MAT_NAME(s) = WIN_W.MaterialName Then
                            If MAT_TypeDeep(s) = 0 Then
                                MyW.ConcMatIndex = 0
                                MyW.SteelMatIndex = MAT_IndexDeep(s)
                                MyW.Esteel = MAT_E(s)
                            Else
                                i = Steel.GetUpperBound(0)
                                i = i + 1
                                ReDim Preserve Steel(i)
                                MOD_Materials.Copy_Material(Steel(0), Steel(i))
                                Steel(i).E = MAT_E(s)
                                MyW.Esteel = MAT_E(s)
                                Steel(i).Name = "From Paratie_copy_" + MAT_NAME(s)
                                MyW.ConcMatIndex = 0
                                MyW.SteelMatIndex = i
                                ReDim Preserve MAT_PARS(i)
                                MAT_PARS(i) = s
                            End If
                            Exit For
                        End If
                    Next s
                End If

                ' UseReinforcement was set False for this type, so Econc becomes one eighth of the
                ' steel modulus, e.g. 200000 gives 25000 and an SI Fc of about 27.89. The reset of
                ' Esteel is skipped, so the imported steel modulus is kept.
                If MyU = 2 Then
                    If MyW.UseReinforcement = False Then
                        MyW.Econc = Math.Round(MyW.Esteel / 8.0, 2)
                    End If
                    MyW.Fc = Math.Round((((0.145 * MyW.Econc) / 57.0) ^ 2) / 0.145, 1) / 1000.0
                    MyW.FyRebar = 515.0
                    MyW.FySteel = 275.0
                    If MyW.UseReinforcement = True Then
                        MyW.Esteel = 200100.0
                    End If
                ElseIf MyU = 1 Then
                    If MyW.UseReinforcement = False Then
                        MyW.Econc = Math.Round(MyW.Esteel / 8.0, 2)
                    End If
                    MyW.Fc = Math.Round((MyW.Econc / 57.0) ^ 2, 1) / 1000.0
                    MyW.FyRebar = 60.0
                    MyW.FySteel = 36.0
                    If MyW.UseReinforcement = True Then
                        MyW.Esteel = 29000.0
                    End If
                End If
        End Select

        ' Runs for every type and overwrites the shear bar data written in the Try block and in
        ' the branches, leaving no shear bar area. The section takes its strength from FySteel,
        ' not FyRebar, and its modulus from Econc, which replaces the value set in the material
        ' loops.
        MyW.Diaphragm(0).Sh = 25.0
        MyW.Diaphragm(0).Sv = 12.0
        MyW.Diaphragm(0).Rv.Ast = 0.0
        MyW.Diaphragm(0).Rv.D = 1.0
        MyW.Diaphragm(0).Rv.Name = " "
        MyW.Diaphragm(0).Fc = MyW.Fc
        MyW.Diaphragm(0).Fy = MyW.FySteel
        MyW.Diaphragm(0).E = MyW.Econc


        ' Each restraint is fixed only when its flag equals 1; any other value leaves that end
        ' free.
        If WIN_B.BottomRotation = 1 Then
            MyW.FIX_ROT_bot = True
        Else
            MyW.FIX_ROT_bot = False
        End If
        If WIN_B.BottomTranstion = 1 Then
            MyW.FIX_TR_bot = True
        Else
            MyW.FIX_TR_bot = False
        End If


        If WIN_B.TopRotation = 1 Then
            MyW.FIX_ROT_top = True
        Else
            MyW.FIX_ROT_top = False
        End If
        If WIN_B.TopTranslation = 1 Then
            MyW.FIX_TR_top = True
        Else
            MyW.FIX_TR_top = False
        End If

        ' Water width follows the active width: 1 for the plate types and the pile spacing for
        ' pile rows.
        MyW.Swater = MyW.Sact
        mmForce = mmForce

    End Sub

End Module
