' Fills the wall form's unit labels and selection lists from the current project and design
' section. UpdateMyUnits copies unit strings from a ProjectInformation value onto many labels,
' building per-length units by joining two unit strings with a slash. UpdateYieldStrengths
' replaces the concrete, rebar and steel strength choices with fixed values, but only when the
' current section's UnitSystem is 2 or more. UpdateShapeLists refills the sheet-pile, rebar and
' steel-member combo boxes, filtering them by the design section's SizeStandard and by the beam
' shape of the wall selected in LST.
Option Strict Off
Option Explicit On
Imports System.Math
Partial Public Class FRM_Wall
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
#End Region

    ''' <summary>
    ''' Only label text changes here and no values are converted, so this must run again whenever
    ''' the project's unit choices change, or the labels will show the old units.
    ''' </summary>
    Private Sub UpdateMyUnits(ByVal MyI As MODprojectInfo.ProjectInformation)
        Dim MyDISP, MyI1, MySx, MyA As String
        Dim MyFy, MyE As String
        Dim MyWL As String
        Dim MyAL As String
        Dim MyIL As String
        Dim MySxL As String

        MyDISP = MyI.UnitD
        MyI1 = MyI.UnitI
        MySx = MyI.UnitSxx
        MyA = MyI.UnitA
        MyFy = MyI.UnitFy
        MyE = MyI.UnitE
        MyWL = MyI.UnitWL
        ' Per-length units are plain text joins, so a UnitA of "in2" with a UnitL of "ft" gives
        ' "in2/ft"; inertia and section modulus per length follow the same pattern.
        MyAL = MyI.UnitA & "/" & MyI.UnitL
        MyIL = MyI.UnitI & "/" & MyI.UnitL
        MySxL = MyI.UnitSxx & "/" & MyI.UnitL

        ' The displacement unit gets a literal 6 appended, so "mm" is shown as "mm6".
        LAB_Cw.Text = MyI.UnitD & "6"
        ''Areas:
        LAB_A1.Text = MyA
        LAB_A2.Text = MyA
        LAB_A3.Text = MyA
        LAB_A4.Text = MyA
        LAB_A6.Text = MyA

        LAB_AL1.Text = MyAL


        'Deflections:
        LAB_D1.Text = MyDISP
        LAB_D2.Text = MyDISP
        LAB_D3.Text = MyDISP
        LAB_D4.Text = MyDISP
        LAB_D5.Text = MyDISP
        LAB_D6.Text = MyDISP
        LAB_D7.Text = MyDISP
        LAB_D8.Text = MyDISP
        LAB_D9.Text = MyDISP
        LAB_D10.Text = MyDISP
        LAB_D11.Text = MyDISP
        LAB_D12.Text = MyDISP
        LAB_D13.Text = MyDISP
        LAB_D14.Text = MyDISP
        LAB_D15.Text = MyDISP
        LAB_D16.Text = MyDISP
        LAB_D17.Text = MyDISP
        LAB_D18.Text = MyDISP
        LAB_D21.Text = MyDISP
        LAB_D20.Text = MyDISP
        LAB_D22.Text = MyDISP
        LAB_D23.Text = MyDISP

        LAB_DX40.Text = MyDISP
        LAB_DX41.Text = MyDISP
        LAB_DX50.Text = MyDISP
        LAB_DX60.Text = MyDISP
        LAB_DX61.Text = MyDISP
        LAB_DX55.Text = MyDISP
        'Length:
        LAB_L1.Text = MyI.UnitL
        LAB_L2.Text = MyI.UnitL
        LAB_L3.Text = MyI.UnitL
        LAB_L4.Text = MyI.UnitL
        LAB_L5.Text = MyI.UnitL
        LAB_L6.Text = MyI.UnitL
        LAB_L7.Text = MyI.UnitL
        LAB_L8.Text = MyI.UnitL
        LAB_L9.Text = MyI.UnitL
        LAB_L10.Text = MyI.UnitL
        LAB_L11.Text = MyI.UnitL
        LAB_L15.Text = MyI.UnitL
        LAB_L20.Text = MyI.UnitL
        'SECTION MODULUS
        LAB_SX1.Text = MySx
        LAB_SX2.Text = MySx
        LAB_SX3.Text = MySx
        LAB_SX4.Text = MySx
        LAB_SXL1.Text = MySxL
        'I
        LAB_I1.Text = MyI1
        LAB_I2.Text = MyI1
        LAB_I3.Text = MyI1
        Label71.Text = MyI1
        LAB_IL1.Text = MyIL
        'FY
        LAB_Fc1.Text = MyFy
        LAB_Fc2.Text = MyFy
        LAB_FC3.Text = MyFy
        'E
        LAB_E1.Text = MyE
        LAB_E2.Text = MyE

        'LOADS
        LAB_WL1.Text = MyI.UnitWDL

    End Sub
    Private Sub UpdateYieldStrengths()
        ' When UnitSystem is below 2, the three combo lists keep whatever items they already hold;
        ' they are replaced only at 2 or above.
        If ModMain.DesignSections(nSectionCur).MyInfo.UnitSystem < 2 Then
            Exit Sub
        End If

        'REMOVE METRIC ONES
        CBX_Fc.Items.Clear()
        ' Each list is cleared before items are added, so repeated calls never duplicate entries;
        ' the items are added as numbers, not strings.
        CBX_Fc.Items.Add(15)
        CBX_Fc.Items.Add(17.5)
        CBX_Fc.Items.Add(20)
        CBX_Fc.Items.Add(22.5)
        CBX_Fc.Items.Add(25)
        CBX_Fc.Items.Add(30)


        CBX_fyRebar.Items.Clear()
        CBX_fyRebar.Items.Add(310)
        CBX_fyRebar.Items.Add(414)
        CBX_fyRebar.Items.Add(550)


        CBX_FySteel.Items.Clear()
        CBX_FySteel.Items.Add(250)
        CBX_FySteel.Items.Add(345)
        CBX_FySteel.Items.Add(550)

    End Sub

    Private Sub UpdateShapeLists()
        MOD_SheetPiles.PopulateSheetPileList(CBX_SheetPile)
        MOD_SheetPiles.PopulateSheetPileList(CBX_SheetPile1)

        ' All rebar lists share the Rebars source and the active section's SizeStandard, so this
        ' must be called again after the standard changes for the lists to match it.
        MOD_Concrete.UploadARebarCBX(CBX_Rbot, MOD_Concrete.Rebars, DesignSections(nDesignSection).SizeStandard)

        MOD_Concrete.UploadARebarCBX(CBX_Rtop, MOD_Concrete.Rebars, DesignSections(nDesignSection).SizeStandard)

        MOD_Concrete.UploadARebarCBX(CBX_Rv, MOD_Concrete.Rebars, DesignSections(nDesignSection).SizeStandard)


        ' If one column bar list fails, the later column lists are skipped and the error is
        ' discarded, while the wall rebar lists above stay filled.
        Try
            MOD_Concrete.UploadARebarCBX(COL_LBAR, MOD_Concrete.Rebars, DesignSections(nDesignSection).SizeStandard)

            MOD_Concrete.UploadARebarCBX(COL_R_Bar, MOD_Concrete.Rebars, DesignSections(nDesignSection).SizeStandard)

            MOD_Concrete.UploadARebarCBX(COL_RV_Bar, MOD_Concrete.Rebars, DesignSections(nDesignSection).SizeStandard)
        Catch ex As Exception

        End Try

        Dim IsChan As Boolean
        Dim IsH As Boolean


        'populate soldier piles list //// C/c shapes
        'check if selected item is a channel
        IsH = False
        ' IsChan stays False unless the selected wall's beam is a channel, and IsH stays False, so
        ' beam lists are requested with the H flag off. Any exception in this block, such as from
        ' the selected-index lookup, is swallowed and leaves the lists as far as they got.
        Try

            If MyW1(LST.SelectedIndex).Beam.IsChannel = True Then
                IsChan = True
                IsH = False
            Else
                IsChan = IsChan
            End If


            If MyW1(LST.SelectedIndex).Beam.IsPipe = False Then
                MOD_SteelBeams.UpdateBeamListFromDataBase(CBX_SoldierPile1, DesignSections(nDesignSection).SizeStandard, ReadMetricSteelMemberDatabase, IsChan, IsH)
                MOD_SteelBeams.UpdateBeamListFromDataBase(CBX_SteelSection, DesignSections(nDesignSection).SizeStandard, ReadMetricSteelMemberDatabase, IsChan, IsH)
            Else
                ' In the pipe branch both lists are emptied first, then UpdatePipeListFromDB fills
                ' them using the "~" argument and the section's SizeStandard.
                CBX_SoldierPile1.Items.Clear()
                CBX_SteelSection.Items.Clear()
                MOD_SteelBeams.UpdatePipeListFromDB("~", CBX_SoldierPile1, DesignSections(nDesignSection).SizeStandard)
                MOD_SteelBeams.UpdatePipeListFromDB("~", CBX_SteelSection, DesignSections(nDesignSection).SizeStandard)

            End If
        Catch ex As Exception

        End Try

    End Sub
End Class
