' Holds the limits and step sizes that the redesign solvers work within, and moves them between
' unit defaults, unit conversions and the project text file. Reset_RedesignParameters fills a
' DEEP_Redesign with defaults for a unit system, and ModifyUnits_RedesignParameters rescales an
' existing set. RedesignToString and StringToRedesign write and read the same fields in the same
' fixed order, so a change to one must be mirrored in the other. RedesignSupport asks the user to
' confirm, then hands one support to the matching solver, first resetting the section's parameters
' if its strut depth limits are zero. The DetCriticalFull routines scan wall results to find, for
' each concrete slab, the node and stage that govern on each face.
Option Strict Off
Option Explicit On

Module MOD_Redesign

    ''' <summary>
    ''' Parameter set kept per design section (RedesignSupport reads DEEP_RED(0)). The STR_ values
    ''' feed the strut and raker solver and the SLB_ values feed the slab solver. Within this module
    ''' the other fields are only set, rescaled and stored.
    ''' </summary>
    Public Structure DEEP_Redesign
        '#Region "STRUCTURAL DESIGN PARAMETERS"
        Dim STR_KeepSame As Boolean
        Dim STR_Dplus As Double
        Dim STR_Dminus As Double
        ''' <summary>
        ''' A zero here or in STR_DPmin is treated by RedesignSupport as an uninitialised set, which
        ''' triggers a full reset before any redesign.
        ''' </summary>
        Dim STR_DPmax As Double
        Dim STR_DPmin As Double
        Dim STR_DPs As Double
        Dim STR_Tpmax As Double
        Dim STR_Tpmin As Double
        Dim STR_TP_DT As Double
        '#End Region

        '#Region "SOLDIER BEAMS DESIGN PARAMETERS"
        Dim SLB_Dmax As Double
        Dim SLB_DSslab As Double
        Dim SLB_DS As Double
        Dim SLB_Increase As Boolean
        Dim SLB_Smax As Double
        Dim SLB_Smin As Double
        ''' <summary>
        ''' The rebar bounds carry a diameter D and an area Ast, which
        ''' ModifyUnits_RedesignParameters scales by the length factor and by its square.
        ''' </summary>
        Dim SLB_MaxBar As MOD_Concrete.Rebar
        Dim SLB_MinBar As MOD_Concrete.Rebar
        '#End Region

        '#Region "TIEBACK DESIGN PARAMETERS"
        Dim TB_Lmax As Double
        Dim TB_Lmin As Double
        Dim TB_DL As Double
        Dim TB_DX As Double
        '#End Region

        '#Region "CONCRETE SLAB DESIGN PARAMETER"
        Dim WL_SLW_Increase As Boolean
        Dim WL_SLW_Dmax As Double
        Dim WL_SLW_DT As Double
        Dim WL_MaxBar As MOD_Concrete.Rebar
        Dim WL_MinBar As MOD_Concrete.Rebar
        '#End Region

        '#Region "STEEL PLATE DESIGN PROPERTIES"
        Dim WL_SP_KeepWithinLimits As Boolean
        Dim WL_SP_Dplus As Double
        Dim WL_SP_Dminus As Double
        '#End Region

        '#Region "DEFAULT PROPERTIES for TOE"
        Dim WL_SH_KeepSameMan As Boolean
        ''' <summary>
        ''' Set to 1.4 on every reset path and not touched by unit conversion.
        ''' </summary>
        Dim Toe_FS As Double
        Dim Use_Toe_FS As Boolean
        Dim Toe_DL As Double
        '#End Region

    End Structure

    ''' <summary>
    ''' Overwrites R with defaults chosen by MyI.UnitSystem. Use_Toe_FS and WL_SH_KeepSameMan are
    ''' not assigned here, so they keep whatever R already held.
    ''' </summary>
    Public Sub Reset_RedesignParameters(ByRef R As DEEP_Redesign, ByVal MyI As ProjectInformation)

        ' Only 1, 2 and values above 2 are handled. A zero or negative unit system matches no
        ' case, so only Toe_FS is set below.
        Select Case MyI.UnitSystem

            Case 1 'Conventional

                R.STR_KeepSame = False
                R.STR_Dplus = 1.5#
                R.STR_Dminus = 1.5#
                R.STR_DPmax = 48.0#
                R.STR_DPmin = 12.0#
                R.STR_DPs = 2.0#
                R.STR_Tpmax = 1.5#
                R.STR_Tpmin = 0.375#
                R.STR_TP_DT = 0.125#

                R.SLB_Dmax = 30.0#
                R.SLB_DSslab = 2.0#
                R.SLB_DS = 1.0#
                R.SLB_Increase = True
                R.SLB_Smax = 12.0#
                R.SLB_Smin = 4.0#

                R.TB_Lmax = 50.0#
                R.TB_Lmin = 10.0#
                R.TB_DL = 5.0#
                R.TB_DX = 1.0#
                R.TB_DL = 5.0#

                R.WL_SLW_Increase = False
                R.WL_SLW_Dmax = 60.0#
                R.WL_SLW_DT = 6.0#

                R.WL_SP_Dminus = 1.5#
                R.WL_SP_Dplus = 1.5#
                R.WL_SP_KeepWithinLimits = False

                R.Toe_DL = 1.0#
                ' Bar bounds are looked up by name in the shared MOD_Concrete.Rebars table, using
                ' the imperial bar names for this unit system.
                R.WL_MinBar = RebarFrom(MOD_Concrete.Rebars, "#6")
                R.WL_MaxBar = RebarFrom(MOD_Concrete.Rebars, "#11")

                R.SLB_MinBar = RebarFrom(MOD_Concrete.Rebars, "#4")
                R.SLB_MaxBar = RebarFrom(MOD_Concrete.Rebars, "#11")

            Case 2 'SI

                R.STR_KeepSame = False
                R.STR_Dplus = 4.0#
                R.STR_Dminus = 4.0#
                R.STR_DPmax = 90.0#
                R.STR_DPmin = 20.0#
                R.STR_DPs = 2.0#
                R.STR_Tpmax = 4.0#
                R.STR_Tpmin = 1.0#
                R.STR_TP_DT = 0.25#

                R.SLB_Dmax = 60.0#
                R.SLB_DSslab = 2.0#
                R.SLB_DS = 1.0#
                R.SLB_Increase = True
                R.SLB_Smax = 30.0#
                R.SLB_Smin = 10.0#


                R.TB_Lmax = 18.0#
                R.TB_Lmin = 4.0#
                R.TB_DL = 0.5#
                R.TB_DX = 0.25#

                R.Toe_DL = 1.0#

                R.WL_SLW_Increase = False
                R.WL_SLW_Dmax = 150.0#
                R.WL_SLW_DT = 10.0#

                R.WL_SP_Dminus = 5.0#
                R.WL_SP_Dplus = 5.0#
                R.WL_SP_KeepWithinLimits = False

                R.Toe_DL = 0.5#
                R.WL_MinBar = RebarFrom(MOD_Concrete.Rebars, "D10")
                R.WL_MaxBar = RebarFrom(MOD_Concrete.Rebars, "D28")

                R.SLB_MinBar = RebarFrom(MOD_Concrete.Rebars, "D10")
                R.SLB_MaxBar = RebarFrom(MOD_Concrete.Rebars, "D20")

            ' Takes the SI numbers times ConvLD/100 for strut, slab and steel plate sizes. For
            ' example, with ConvLD = 10, STR_DPmax becomes 90 × 10 / 100 = 9. With ConvLD = 100
            ' the SI values are reproduced. Tieback, wall slab and toe values are not scaled and
            ' keep their SI numbers.
            Case Is > 2 ' other units might be defined here

                R.STR_KeepSame = False
                R.STR_Dplus = 4.0# * MyI.ConvLD / 100
                R.STR_Dminus = 4.0# * MyI.ConvLD / 100
                R.STR_DPmax = 90.0# * MyI.ConvLD / 100
                R.STR_DPmin = 20.0# * MyI.ConvLD / 100
                R.STR_DPs = 2.0# * MyI.ConvLD / 100
                R.STR_Tpmax = 4.0# * MyI.ConvLD / 100
                R.STR_Tpmin = 1.0# * MyI.ConvLD / 100
                R.STR_TP_DT = 0.25# * MyI.ConvLD / 100

                R.SLB_Dmax = 60.0# * MyI.ConvLD / 100
                R.SLB_DSslab = 2.0# * MyI.ConvLD / 100
                R.SLB_DS = 1.0# * MyI.ConvLD / 100
                R.SLB_Increase = True
                R.SLB_Smax = 30.0# * MyI.ConvLD / 100
                R.SLB_Smin = 10.0# * MyI.ConvLD / 100

                R.TB_Lmax = 18.0#
                R.TB_Lmin = 4.0#
                R.TB_DL = 0.5#
                R.TB_DX = 0.25#

                R.Toe_DL = 0.5#

                R.WL_SLW_Increase = False
                R.WL_SLW_Dmax = 150.0#
                R.WL_SLW_DT = 10.0#

                R.WL_SP_Dminus = 5.0# * MyI.ConvLD / 100
                R.WL_SP_Dplus = 5.0# * MyI.ConvLD / 100
                R.WL_SP_KeepWithinLimits = False

                R.Toe_DL = 0.5#
                R.WL_MinBar = RebarFrom(MOD_Concrete.Rebars, "D10")
                R.WL_MaxBar = RebarFrom(MOD_Concrete.Rebars, "D28")

                R.SLB_MinBar = RebarFrom(MOD_Concrete.Rebars, "D10")
                R.SLB_MaxBar = RebarFrom(MOD_Concrete.Rebars, "D20")

        End Select

        ' Outside the Select, so every unit system, including unmatched ones, ends with the same
        ' toe factor.
        R.Toe_FS = 1.4#

    End Sub

    ''' <summary>
    ''' Rescales R in place: section dimensions use U.Dx and tieback lengths and the toe step use
    ''' U.L. Booleans and Toe_FS are unchanged. Each call multiplies again, so calling it twice on
    ''' the same set compounds the conversion.
    ''' </summary>
    Public Sub ModifyUnits_RedesignParameters(ByRef R As DEEP_Redesign, ByRef U As UnitConversion, ByRef DoROund As Boolean)

        R.STR_Dplus *= U.Dx

        R.STR_Dminus *= U.Dx
        R.STR_DPmax *= U.Dx
        R.STR_DPmin *= U.Dx
        R.STR_DPs *= U.Dx
        R.STR_Tpmax *= U.Dx
        R.STR_Tpmin *= U.Dx
        R.STR_TP_DT *= U.Dx

        R.SLB_Dmax *= U.Dx
        R.SLB_DSslab *= U.Dx
        R.SLB_DS *= U.Dx

        R.SLB_Smax *= U.Dx
        R.SLB_Smin *= U.Dx

        ' Bar area goes with the square of the length factor. With Dx = 2, D goes from 1 to 2 and
        ' Ast goes from 1 to 4.
        R.SLB_MaxBar.D *= U.Dx
        R.SLB_MaxBar.Ast *= (U.Dx ^ 2)

        R.SLB_MinBar.D *= U.Dx
        R.SLB_MinBar.Ast *= (U.Dx ^ 2)

        ' Tieback lengths and length step use the length factor L, while the tieback TB_DX step
        ' below uses the section factor Dx.
        R.TB_Lmax *= U.L
        R.TB_Lmin *= U.L
        R.TB_DL *= U.L
        R.TB_DX *= U.Dx

        R.WL_SLW_Dmax *= U.Dx
        R.WL_SLW_DT *= U.Dx

        R.WL_MaxBar.D *= U.Dx
        R.WL_MaxBar.Ast *= U.Dx ^ 2

        R.WL_MinBar.D *= U.Dx
        R.WL_MinBar.Ast *= U.Dx ^ 2

        R.WL_SP_Dplus *= U.Dx
        R.WL_SP_Dminus *= U.Dx

        R.Toe_DL *= U.L
    End Sub
    ''' <summary>
    ''' Appends seven text lines to e, with fields separated by DIVS and each line closed by vbCrLf.
    ''' Numbers and booleans use VB's default string conversion for the current culture. The field
    ''' order here defines what StringToRedesign expects, so both must change together.
    ''' </summary>
    Public Sub RedesignToString(ByRef e As String, ByRef R As DEEP_Redesign, ByRef DIVS As String, ByRef MyVER As Double)

        e &= R.SLB_Dmax & DIVS & R.SLB_DS & DIVS & R.SLB_DSslab & DIVS & R.SLB_Increase & DIVS & R.SLB_Smax & DIVS & R.SLB_Smin & vbCrLf
        ' The strut line does not end here; it continues on the next statement with Tpmax and
        ' Tpmin before the line break.
        e &= R.STR_Dminus & DIVS & R.STR_Dplus & DIVS & R.STR_DPmax & DIVS & R.STR_DPmin & DIVS & R.STR_DPs & DIVS & R.STR_KeepSame & DIVS & R.STR_TP_DT & DIVS
        e &= R.STR_Tpmax & DIVS & R.STR_Tpmin & vbCrLf

        e &= R.TB_DL & DIVS & R.TB_DX & DIVS & R.TB_Lmax & DIVS & R.TB_Lmin & vbCrLf
        e &= R.Toe_DL & DIVS & R.Toe_FS & DIVS & R.Use_Toe_FS & vbCrLf
        e &= R.WL_SH_KeepSameMan & vbCrLf
        e &= R.WL_SLW_Dmax & DIVS & R.WL_SLW_DT & DIVS & R.WL_SLW_Increase & vbCrLf
        e &= R.WL_SP_Dminus & DIVS & R.WL_SP_Dplus & DIVS & R.WL_SP_KeepWithinLimits & vbCrLf

        ' Files at version 8.185 or later also carry the four rebar bounds, written in the order
        ' WL max, WL min, SLB max, SLB min.
        If MyVER >= 8.185 Then
            e &= RebarToString(R.WL_MaxBar, DIVS)
            e &= RebarToString(R.WL_MinBar, DIVS)

            e &= RebarToString(R.SLB_MaxBar, DIVS)
            e &= RebarToString(R.SLB_MinBar, DIVS)
        Else
            ' For older versions no bars are written. Instead, R's bars, which are passed ByRef,
            ' are overwritten with defaults chosen by the global GeneralInfo.UnitSystem, so the
            ' caller's structure changes.
            If GeneralInfo.UnitSystem > 1 Then
                R.WL_MinBar = RebarFrom(MOD_Concrete.Rebars, "D10")
                R.WL_MaxBar = RebarFrom(MOD_Concrete.Rebars, "D28")

                R.SLB_MinBar = RebarFrom(MOD_Concrete.Rebars, "D10")
                R.SLB_MaxBar = RebarFrom(MOD_Concrete.Rebars, "D20")
            Else
                R.WL_MinBar = RebarFrom(MOD_Concrete.Rebars, "#6")
                R.WL_MaxBar = RebarFrom(MOD_Concrete.Rebars, "#11")

                R.SLB_MinBar = RebarFrom(MOD_Concrete.Rebars, "#4")
                R.SLB_MaxBar = RebarFrom(MOD_Concrete.Rebars, "#11")
            End If

        End If

    End Sub

    ''' <summary>
    ''' Reads the fields written by RedesignToString, starting at position nST in e. It returns the
    ''' position just past the last field read. Each field is taken by GetTextToChar up to the next
    ''' delimiter. The position then advances by the field length plus 1 after DIVS, or plus 2 after
    ''' vbCrLf. This assumes a one-character DIVS. Option Strict Off lets the text convert
    ''' implicitly to Double or Boolean, and non-numeric text raises InvalidCastException.
    ''' </summary>
    Public Function StringToRedesign(ByRef e As String, ByRef nST As Integer, ByRef R As DEEP_Redesign, ByRef DIVS As String, ByRef MyVER As Double) As Integer
        Dim a As String
        StringToRedesign = nST
        With R
            a = GetTextToChar(e, StringToRedesign, e.Length - 1, DIVS, True)
            .SLB_Dmax = a
            ' The first four fields advance by the length of the raw text that was read.
            StringToRedesign += a.Length + 1
            a = GetTextToChar(e, StringToRedesign, e.Length - 1, DIVS, True)
            .SLB_DS = a
            StringToRedesign += a.Length + 1
            a = GetTextToChar(e, StringToRedesign, e.Length - 1, DIVS, True)
            .SLB_DSslab = a
            StringToRedesign += a.Length + 1
            a = GetTextToChar(e, StringToRedesign, e.Length - 1, DIVS, True)
            .SLB_Increase = a
            StringToRedesign += a.Length + 1
            ' From here on, the advance uses the length of the converted value's ToString. This
            ' stays in step only while the stored text equals that reformatted text, as it does
            ' for files written by RedesignToString under the same culture. For example, "12"
            ' becomes 12.0 and then "12" again, for an advance of 3.
            .SLB_Smax = GetTextToChar(e, StringToRedesign, e.Length - 1, DIVS, True)
            a = .SLB_Smax.ToString
            StringToRedesign += a.Length + 1
            .SLB_Smin = GetTextToChar(e, StringToRedesign, e.Length - 1, vbCrLf, True)
            a = .SLB_Smin.ToString
            ' Plus 2 skips the CR and LF that close the slab line.
            StringToRedesign += a.Length + 2

            .STR_Dminus = GetTextToChar(e, StringToRedesign, e.Length - 1, DIVS, True)
            a = .STR_Dminus.ToString
            StringToRedesign += a.Length + 1

            .STR_Dplus = GetTextToChar(e, StringToRedesign, e.Length - 1, DIVS, True)
            a = .STR_Dplus.ToString
            StringToRedesign += a.Length + 1

            .STR_DPmax = GetTextToChar(e, StringToRedesign, e.Length - 1, DIVS, True)
            a = .STR_DPmax.ToString
            StringToRedesign += a.Length + 1

            .STR_DPmin = GetTextToChar(e, StringToRedesign, e.Length - 1, DIVS, True)
            a = .STR_DPmin.ToString
            StringToRedesign += a.Length + 1

            .STR_DPs = GetTextToChar(e, StringToRedesign, e.Length - 1, DIVS, True)
            a = .STR_DPs.ToString
            StringToRedesign += a.Length + 1

            ' A Boolean field reads "True" or "False", and its ToString gives back the same text,
            ' so the advance matches.
            .STR_KeepSame = GetTextToChar(e, StringToRedesign, e.Length - 1, DIVS, True)
            a = .STR_KeepSame.ToString
            StringToRedesign += a.Length + 1

            .STR_TP_DT = GetTextToChar(e, StringToRedesign, e.Length - 1, DIVS, True)
            a = .STR_TP_DT.ToString
            StringToRedesign += a.Length + 1
            .STR_Tpmax = GetTextToChar(e, StringToRedesign, e.Length - 1, DIVS, True)
            a = .STR_Tpmax.ToString
            StringToRedesign += a.Length + 1
            .STR_Tpmin = GetTextToChar(e, StringToRedesign, e.Length - 1, vbCrLf, True)
            a = .STR_Tpmin.ToString
            StringToRedesign += a.Length + 2

            '#Region "TIEBACKS"
            .TB_DL = GetTextToChar(e, StringToRedesign, e.Length - 1, DIVS, True)
            a = .TB_DL.ToString
            StringToRedesign += a.Length + 1
            .TB_DX = GetTextToChar(e, StringToRedesign, e.Length - 1, DIVS, True)
            a = .TB_DX.ToString
            StringToRedesign += a.Length + 1
            .TB_Lmax = GetTextToChar(e, StringToRedesign, e.Length - 1, DIVS, True)
            a = .TB_Lmax.ToString
            StringToRedesign += a.Length + 1
            .TB_Lmin = GetTextToChar(e, StringToRedesign, e.Length - 1, vbCrLf, True)
            a = .TB_Lmin.ToString
            StringToRedesign += a.Length + 2
            '#End Region

            '#Region "DEFAULT TOE"
            .Toe_DL = GetTextToChar(e, StringToRedesign, e.Length - 1, DIVS, True)
            a = .Toe_DL.ToString
            StringToRedesign += a.Length + 1
            .Toe_FS = GetTextToChar(e, StringToRedesign, e.Length - 1, DIVS, True)
            a = .Toe_FS.ToString
            StringToRedesign += a.Length + 1
            ' Last field of the toe line, so the end delimiter is vbCrLf rather than DIVS.
            .Use_Toe_FS = GetTextToChar(e, StringToRedesign, e.Length - 1, vbCrLf, True)
            a = .Use_Toe_FS.ToString
            StringToRedesign += a.Length + 2


            '#End Region

            '#Region "DEFAULT SHORING FRAME"
            .WL_SH_KeepSameMan = GetTextToChar(e, StringToRedesign, e.Length - 1, vbCrLf, True)
            a = .WL_SH_KeepSameMan.ToString
            StringToRedesign += a.Length + 2
            '#End Region

            '#Region "DEFAULT CONCRETE SLAB"
            .WL_SLW_Dmax = GetTextToChar(e, StringToRedesign, e.Length - 1, DIVS, True)
            a = .WL_SLW_Dmax.ToString
            StringToRedesign += a.Length + 1
            .WL_SLW_DT = GetTextToChar(e, StringToRedesign, e.Length - 1, DIVS, True)
            a = .WL_SLW_DT.ToString
            StringToRedesign += a.Length + 1
            .WL_SLW_Increase = GetTextToChar(e, StringToRedesign, e.Length - 1, vbCrLf, True)
            a = .WL_SLW_Increase.ToString
            StringToRedesign += a.Length + 2

            '#End Region

            '#Region "DEFAULT STEEL PLATE PROPERTIES"
            .WL_SP_Dminus = GetTextToChar(e, StringToRedesign, e.Length - 1, DIVS, True)
            a = .WL_SP_Dminus.ToString
            StringToRedesign += a.Length + 1
            .WL_SP_Dplus = GetTextToChar(e, StringToRedesign, e.Length - 1, DIVS, True)
            a = .WL_SP_Dplus.ToString
            StringToRedesign += a.Length + 1
            .WL_SP_KeepWithinLimits = GetTextToChar(e, StringToRedesign, e.Length - 1, vbCrLf, True)

            a = .WL_SP_KeepWithinLimits.ToString
            StringToRedesign += a.Length + 2
            ' Mirrors the writer's version gate. The same position variable is passed to each
            ' rebar read in the order the writer used.
            If MyVER >= 8.185 Then
                RebarFromString(e, .WL_MaxBar, DIVS, StringToRedesign)
                RebarFromString(e, .WL_MinBar, DIVS, StringToRedesign)

                RebarFromString(e, .SLB_MaxBar, DIVS, StringToRedesign)
                RebarFromString(e, .SLB_MinBar, DIVS, StringToRedesign)

            Else 'SET PREVIOUS DEFAULTS
                ' Older files get default bars chosen from the global unit system. A value of 1
                ' gives imperial bar names, and any other value gives metric names.
                If GeneralInfo.UnitSystem = 1 Then
                    .WL_MinBar = RebarFrom(MOD_Concrete.Rebars, "#6")
                    .WL_MaxBar = RebarFrom(MOD_Concrete.Rebars, "#11")

                    .SLB_MinBar = RebarFrom(MOD_Concrete.Rebars, "#4")
                    .SLB_MaxBar = RebarFrom(MOD_Concrete.Rebars, "#11")
                Else
                    .WL_MinBar = RebarFrom(MOD_Concrete.Rebars, "D14")
                    .WL_MaxBar = RebarFrom(MOD_Concrete.Rebars, "D28")

                    .SLB_MinBar = RebarFrom(MOD_Concrete.Rebars, "D10")
                    .SLB_MaxBar = RebarFrom(MOD_Concrete.Rebars, "D20")
                End If
            End If
        End With
    End Function
    ''' <summary>
    ''' Entry point for redesigning one support iSP of design section nDES. It dispatches on the
    ''' support's Type code: 0 for tieback, 1 for strut, 2 for raker, 3 for concrete slab, 4 for
    ''' fixed and 5 for spring. Each redesignable type first asks for Yes/No confirmation, and
    ''' answering No leaves the data unchanged.
    ''' </summary>
    Public Sub RedesignSupport(ByRef DS() As DesignSection, ByRef nDES As Integer, ByRef iSP As Integer, ByRef AskForWarningsB As Boolean)
        Dim msg As String
        Dim iAns As Integer
        Dim i As Integer
        Dim Renamed As Boolean
        Dim oldstrSec As String

        ' A zero depth limit is taken to mean the parameters were never filled. They are reset
        ' from the section's MyInfo before the solver reads them.
        If DS(nDES).DEEP_RED(0).STR_DPmax = 0.0# Or DS(nDES).DEEP_RED(0).STR_DPmin = 0.0# Then Reset_RedesignParameters(DS(nDES).DEEP_RED(0), DS(nDES).MyInfo)

        Select Case DS(nDES).Supports(iSP).Type
            Case 0 'Redesign this tieback

                Beep()
                msg = "This action will redesign support " & iSP & vbCrLf
                msg = msg & "The old support properties will be replaced" & vbCrLf
                msg = msg & "Do you want to proceed?"
                ' MsgBox returns a MsgBoxResult, and comparing it to vbYes relies on the implicit
                ' conversion allowed by Option Strict Off.
                iAns = MsgBox(msg, MsgBoxStyle.YesNo, "DEEP: WARNING")
                If iAns = vbYes Then

                    Dim RENAMED_TB() As Integer
                    Dim RENAMED_SUP() As Integer
                    Dim SolverInfo As String = ""
                    ' The tieback solver works on the global Tiebacks, Soils and first user soil
                    ' code tables and the boring at index 1. It reports back through SolverInfo.
                    Redesign_TiebackSupport(iSP, nDES, Tiebacks, DS(nDES).MyWall(0), DS(nDES).Water(0), Borings(1), DS(nDES).MyInfo, RENAMED_TB, RENAMED_SUP, _
                                            Soils, UserSoilCodes(0), DS, SolverInfo)

                    ' The solver's text is shown only when it left something in SolverInfo.
                    If SolverInfo <> "" Then MsgBox(SolverInfo, MsgBoxStyle.OkOnly, "DeepXcav: Optimization results")
                    Exit Sub

                End If

            Case 1 'Redesign this strut
                Beep()
                msg = "This action will redesign support " & iSP & vbCrLf
                msg = msg & "The old support properties will be replaced" & vbCrLf
                msg = msg & "Do you want to proceed?"
                iAns = MsgBox(msg, MsgBoxStyle.YesNo, "DEEP: WARNING")
                ' The old section name is captured before the solver runs so the result message
                ' can show the old section beside the new one.
                i = DS(nDES).Supports(iSP).Index
                oldstrSec = Struts(i).Section

                If iAns = vbYes Then

                    ' Strut redesign is driven by the section's STR_ depth, thickness and step
                    ' limits and by the support steel code selected for the section.
                    Renamed = Redesign_StrutSupports(iSP, DesignSections(nDES).Supports, Struts, msg, SteelCodes(DesignSections(nDES).MySupportSteelCodeALL), _
DesignSections(nDES).DEEP_RED(0).STR_KeepSame, DesignSections(nDES).DEEP_RED(0).STR_KeepSame, DesignSections(nDES).DEEP_RED(0).STR_Dplus, _
DesignSections(nDES).DEEP_RED(0).STR_Dminus, DesignSections(nDES).DEEP_RED(0).STR_DPmin, DesignSections(nDES).DEEP_RED(0).STR_DPmax, _
DesignSections(nDES).DEEP_RED(0).STR_DPs, DesignSections(nDES).DEEP_RED(0).STR_Tpmin, DesignSections(nDES).DEEP_RED(0).STR_Tpmax, _
DesignSections(nDES).DEEP_RED(0).STR_TP_DT, DesignSections(nDES).MyInfo, DesignSections, nDES)


                    ' A False return means no section was chosen. The user is told to edit the
                    ' support by hand.
                    If Renamed = False Then 'failed unless otherwise - message was set accordingly
                        msg = "Solver failed to optimize steel section-strut support " & iSP & vbCrLf
                        msg = msg & "Try changing support data manually" & vbCrLf

                        MsgBox(msg, MsgBoxStyle.OkOnly, "DEEP: WARNING")
                    Else
                        msg = "Solver optimized steel section for strut support " & iSP & vbCrLf
                        msg = msg & "Old section was: " & oldstrSec & vbCrLf
                        ' The new name is read again through the support's index because the
                        ' solver replaces the section in Struts.
                        msg = msg & "New section is: " & Struts(DesignSections(nDES).Supports(iSP).Index).Section & vbCrLf
                        msg = msg & "Supports with same section have been updated."

                        MsgBox(msg, MsgBoxStyle.OkOnly, "DEEP: Steel Section Optimization")
                    End If
                End If

                Exit Sub

            Case 2  'Redesign this raker

                Beep()
                msg = "This action will redesign support " & iSP & vbCrLf
                msg = msg & "The old support properties will be replaced" & vbCrLf
                msg = msg & "Do you want to proceed?"
                iAns = MsgBox(msg, MsgBoxStyle.YesNo, "DEEP: WARNING")
                ' Rakers share the Struts table and the same solver as struts; only the wording of
                ' the success message differs.
                oldstrSec = Struts(DS(nDES).Supports(iSP).Index).Section

                If iAns = vbYes Then
                    Renamed = Redesign_StrutSupports(iSP, DesignSections(nDES).Supports, Struts, msg, SteelCodes(DesignSections(nDES).MySupportSteelCodeALL), _
DesignSections(nDES).DEEP_RED(0).STR_KeepSame, DesignSections(nDES).DEEP_RED(0).STR_KeepSame, DesignSections(nDES).DEEP_RED(0).STR_Dplus, _
DesignSections(nDES).DEEP_RED(0).STR_Dminus, DesignSections(nDES).DEEP_RED(0).STR_DPmin, DesignSections(nDES).DEEP_RED(0).STR_DPmax, _
DesignSections(nDES).DEEP_RED(0).STR_DPs, DesignSections(nDES).DEEP_RED(0).STR_Tpmin, DesignSections(nDES).DEEP_RED(0).STR_Tpmax, _
DesignSections(nDES).DEEP_RED(0).STR_TP_DT, DesignSections(nDES).MyInfo, DesignSections, nDES)


                    If Renamed = False Then 'failed unless otherwise - message was set accordingly
                        msg = "Solver failed to optimize steel section-strut support " & iSP & vbCrLf
                        msg = msg & "Try changing support data manually" & vbCrLf
                        MsgBox(msg, MsgBoxStyle.OkOnly, "DEEP: WARNING")
                    Else
                        msg = "Solver optimized steel section for raker support " & iSP & vbCrLf
                        msg = msg & "Old section was: " & oldstrSec & vbCrLf
                        msg = msg & "New section is: " & Struts(DesignSections(nDES).Supports(iSP).Index).Section & vbCrLf
                        msg = msg & "Supports with same section have been updated."
                        MsgBox(msg, MsgBoxStyle.OkOnly, "DEEP: Steel Section Optimization")
                    End If
                End If

            Case 3  'Redesign this concrete slab

                Beep()
                msg = "This action will redesign support " & iSP & vbCrLf
                msg = msg & "The old support properties will be replaced" & vbCrLf
                msg = msg & "Do you want to proceed?"
                iAns = MsgBox(msg, MsgBoxStyle.YesNo, "DEEP: WARNING")
                If iAns = vbYes Then

                    Dim oldslbSEC As String

                    ' Any exception from either slab path is caught and its full text is shown, so
                    ' a failed slab redesign does not propagate to the caller.
                    Try
                        ' The concrete code's UseCaver flag selects between the built-in slab
                        ' solver and the Caver-based one.
                        If MOD_Concrete.ConcreteCodes(DS(nDES).ConcCodeIndex).UseCaver = False Then
                            ' Builds a description in the form "RE D x Bw Reinf. N bar" from the
                            ' slab's depth, width and first bottom reinforcement layer, before the
                            ' solver replaces them.
                            oldslbSEC = "RE " & Slabs(DesignSections(nDES).Supports(iSP).Index).D & " x " _
             & Slabs(DesignSections(nDES).Supports(iSP).Index).Bw & " Reinf. " & Slabs(DesignSections(nDES).Supports(iSP).Index).NRbot(0) _
             & " " & Slabs(DesignSections(nDES).Supports(iSP).Index).RBot(0).Name
                            ' Uses the SLB_ spacing, step and depth limits of the section's
                            ' parameter set.
                            Renamed = Redesign_Slab(Slabs(DesignSections(nDES).Supports(iSP).Index), iSP, DesignSections(nDES).Supports, 0.0#, 0.0#, Rebars, _
                                                DesignSections(nDES).DEEP_RED(0).SLB_Smin, DesignSections(nDES).DEEP_RED(0).SLB_Smax, DesignSections(nDES).DEEP_RED(0).SLB_DS, _
                                                DesignSections(nDES).DEEP_RED(0).SLB_Increase, DesignSections(nDES).DEEP_RED(0).SLB_Dmax, DesignSections(nDES).DEEP_RED(0).SLB_DSslab, _
                                                DesignSections(nDES).MyInfo, DesignSections(nDES), Concrete)

                            If Renamed = False Then
                                msg = "Solver failed to optimize concrete slab support " & iSP & vbCrLf
                                msg = msg & "Try changing support data manually" & vbCrLf
                                MsgBox(msg, MsgBoxStyle.OkOnly, "DEEP: WARNING")
                            Else
                                msg = "Solver optimized slab section for support " & iSP & vbCrLf
                                msg = msg & "Old section was: " & oldslbSEC & vbCrLf
                                msg = msg & "New section is: RE " & Slabs(DesignSections(nDES).Supports(iSP).Index).D & " x " _
                                  & Slabs(DesignSections(nDES).Supports(iSP).Index).Bw & " Reinf. " & Slabs(DesignSections(nDES).Supports(iSP).Index).NRbot(0) _
                                  & " " & Slabs(DesignSections(nDES).Supports(iSP).Index).RBot(0).Name & vbCrLf
                                msg = msg & "Supports with same section have been updated."

                                MsgBox(msg, MsgBoxStyle.OkOnly, "DEEP: Slab Section Optimization")
                            End If

                        Else
                            Dim Clvr As New MOD_Caver.CaverConcrete
                            Dim CaverFileName As String
                            Dim CaverDirectory As String
                            ' Caver temp files go under the program's cavr\tempfiles folder,
                            ' unless WriteTemporaryFilesInMyDocuments redirects them to the Caver
                            ' temp directory.
                            CaverDirectory = ParentDirectory
                            CaverDirectory &= "cavr\tempfiles\"
                            If WriteTemporaryFilesInMyDocuments Then CaverDirectory = MOD_Caver.CaverTempFilesDirectory
                            ' One file name per support. For example, support 3 gives "OPTSP3".
                            CaverFileName = "OPTSP" & iSP
                            Renamed = Clvr.Redesign_SlabSupport(DesignSections(nDES).Supports(iSP), Slabs, _
                                                      msg, ConcreteCodes(DesignSections(nDES).ConcCodeIndex), _
                                                      DesignSections(nDES).ConcCodeIndex, DesignSections(nDES).ProjectInfo.UnitSystem, DesignSections, iSP, nDES, CaverDirectory, CaverFileName)

                            If Renamed = False Then
                                msg = "Solver failed to optimize concrete slab support " & iSP & vbCrLf
                                msg = msg & "Try changing support data manually" & vbCrLf
                                MsgBox(msg, MsgBoxStyle.OkOnly, "DEEP: WARNING")
                            Else
                                ' The success heading is placed in front of whatever msg holds
                                ' after the Caver call.
                                msg = "Solver optimized slab section for support " & iSP & vbCrLf & msg
                                MsgBox(msg, MsgBoxStyle.OkOnly, "DEEP: Slab Section Optimization")
                            End If

                        End If


                    Catch ex As Exception
                        MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "DEEP: CONCRETE REDESIGN ERROR")
                    End Try

                End If

            ' Fixed and spring supports only get a notice; no data is changed.
            Case 4 'Fixed support

                Beep()
                msg = "Fixed supports can not be redesigned " & iSP & vbCrLf
                MsgBox(msg, MsgBoxStyle.OkOnly, "DEEP: MESSAGE ")


            Case 5 'Spring support

                Beep()
                msg = "Spring supports can not be redesigned " & iSP & vbCrLf

                MsgBox(msg, MsgBoxStyle.OkOnly, "DEEP: MESSAGE")


            ' Unknown type codes return silently.
            Case Else

                Exit Sub

        End Select

    End Sub
    ''' <summary>
    ''' Selects the stage list by Windex: 0 uses Stages and 1 uses StagesR. Any other value leaves
    ''' all output arrays untouched.
    ''' </summary>
    Public Sub Redesign_Wall_DetCriticalFull(ByRef MyW As Wall, ByRef DS As DesignSection, ByRef MmaxR() As Double, ByRef MmaxL() As Double, ByRef PmaxR() As Double, ByRef PmaxL() As Double, ByRef iCritL() As Integer, ByRef iCritR() As Integer, ByRef nCritL() As Integer, ByRef nCritR() As Integer, ByRef SL_Index() As Integer, ByRef Windex As Integer)
        If Windex = 0 Then
            Redesign_Wall_DetCriticalFull(MyW, DS.Stages, MmaxR, MmaxL, PmaxR, PmaxL, iCritL, iCritR, nCritL, nCritR, SL_Index)
        ElseIf Windex = 1 Then
            Redesign_Wall_DetCriticalFull(MyW, DS.StagesR, MmaxR, MmaxL, PmaxR, PmaxL, iCritL, iCritR, nCritL, nCritR, SL_Index)
        End If
    End Sub


    ''' <summary>
    ''' Fills the outputs with one entry per slab: the node index and stage of the governing left
    ''' and right moments, the absolute moments and the matching axial loads. All outputs are
    ''' ReDimmed, so the caller's arrays are replaced.
    ''' </summary>
    Public Sub Redesign_Wall_DetCriticalFull(ByRef MyW As Wall, ByRef ST() As Stage, ByRef MmaxR() As Double, ByRef MmaxL() As Double, ByRef PmaxR() As Double, ByRef PmaxL() As Double, _
                                             ByRef iCritL() As Integer, ByRef iCritR() As Integer, ByRef nCritL() As Integer, ByRef nCritR() As Integer, ByRef SL_Index() As Integer)

        Dim i As Integer
        Dim k As Integer
        Dim j As Integer
        Dim Slb As Integer
        Dim n As Integer
        Dim x As Double

        Dim CaverMgr As New MOD_Caver.CaverConcrete
        Slb = 0
        Dim MultiSlab As Boolean
        Dim IsConcrete As Boolean, RConcThickness As Double
        ' More than one slab is considered only when the wall uses reinforced concrete with
        ' multiple slabs. Then Slb is the upper bound of the Diaphragm array; otherwise Slb stays
        ' 0.
        If CaverMgr.WallUsesRConcrete(MyW, IsConcrete, RConcThickness, GeneralInfo) Then
            If MyW.UseMultipleSlabs Then
                Slb = MyW.Diaphragm.GetUpperBound(0)
                MultiSlab = True
            End If
        End If

        ReDim SL_Index(Slb)

        Dim iCritLft() As Integer 'index in x direction of critical location (for moments) for slab j
        Dim iCritRght() As Integer
        Dim nCritLft() As Integer  'index in z direction of critical location (for moments) for slab j
        Dim nCritRght() As Integer

        Dim PLeft() As Double
        Dim PRight() As Double
        Dim MLeft() As Double
        Dim Mright() As Double
        Dim k2 As Integer

        ReDim MLeft(Slb)
        ReDim Mright(Slb)
        ReDim PLeft(Slb)
        ReDim PRight(Slb)

        ReDim iCritLft(Slb)
        ReDim iCritRght(Slb)
        ReDim nCritLft(Slb)
        ReDim nCritRght(Slb)

        Dim bShi() As Double, xSl() As Double
        ReDim bShi(Slb)
        ReDim xSl(Slb)

        ' k2 is the last stage index scanned for each node.
        k2 = ST.GetUpperBound(0)

        If MultiSlab = False Then  'single slab - find critical location directly

            ' With one slab the search is delegated, and results land in element 0 of each array.
            Redesign_Wall_DetCritical(MyW, ST, Mright(0), MLeft(0), PRight(0), PLeft(0), 0.0#, 0.0#, iCritLft(0), iCritRght(0), nCritLft(0), nCritRght(0))

        Else 'multiple slabs

            n = MyW.Nd
            'first find the maximum positive M in each slab

            For i = 0 To n
                If MyW.SlabIndex(i) >= 0 Then
                    j = MyW.SlabIndex(i)
                    Exit For
                End If
            Next i

            x = 0.0#

            For i = 0 To n  ' it is assumed that the dimensions of the diaphragm and the wall are the same
                ' j only ever increases, so each node is credited to the highest slab index seen
                ' so far. A node with a lower index is credited to that earlier slab.
                If MyW.SlabIndex(i) > j Then
                    j = MyW.SlabIndex(i)
                    SL_Index(j) = MyW.SlabIndex(i)
                End If
                For k = 0 To k2
                    ' The stage loop stops at the first stage where the node lies above the active
                    ' top or below the active bottom, so later stages are not checked for that
                    ' node.
                    If MyW.EL(i) > ST(k).WallTopActive Then Exit For
                    If MyW.EL(i) < ST(k).WallBottomActive Then Exit For

                    If MyW.MultL(i, k) <> 0.0# Then
                        ' The left face is judged by the ratio of moment to capacity, not by the
                        ' moment alone. For example, M = 120 with MultL = 200 gives 0.6, which
                        ' beats the starting 0. A later M = 150 with MultL = 300 gives 0.5 and
                        ' does not replace it, even though its moment is larger.
                        x = MyW.M(i, k) / MyW.MultL(i, k)

                        If x > bShi(j) Then
                            bShi(j) = x
                            iCritLft(j) = i
                            nCritLft(j) = k
                            PLeft(j) = MyW.P(i, k)
                            MLeft(j) = MyW.M(i, k)
                        End If

                    End If

                    If MyW.MultR(i, k) <> 0.0# Then
                        ' The right face keeps the most negative M/MultR. Because xSl starts at 0,
                        ' only negative ratios register.
                        x = MyW.M(i, k) / MyW.MultR(i, k)
                        If x < xSl(j) Then
                            xSl(j) = x
                            iCritRght(j) = i
                            nCritRght(j) = k
                            PRight(j) = MyW.P(i, k)
                            Mright(j) = MyW.M(i, k)
                        End If
                    End If


                    ' When the capacity is zero no ratio exists. The raw moment is then compared
                    ' with the moment currently held for that slab, which may have come from the
                    ' ratio test.
                    If MyW.MultL(i, k) = 0.0# Then
                        If MyW.M(i, k) > MLeft(j) Then
                            iCritLft(j) = i
                            nCritLft(j) = k
                            PLeft(j) = MyW.P(i, k)
                            MLeft(j) = MyW.M(i, k)
                        End If
                    End If

                    If MyW.MultR(i, k) = 0.0# Then
                        If MyW.M(i, k) < Mright(j) Then
                            iCritRght(j) = i
                            nCritRght(j) = k
                            PRight(j) = MyW.P(i, k)
                            Mright(j) = MyW.M(i, k)
                        End If
                    End If
                Next k
            Next i

        End If

        ' Outputs are sized to Slb + 1 entries only after the search.
        ReDim iCritL(Slb)
        ReDim iCritR(Slb)
        ReDim nCritL(Slb)
        ReDim nCritR(Slb)
        ReDim MmaxL(Slb)
        ReDim MmaxR(Slb)
        ReDim PmaxL(Slb)
        ReDim PmaxR(Slb)

        For j = 0 To Slb
            iCritL(j) = iCritLft(j)
            nCritL(j) = nCritLft(j)
            PmaxL(j) = PLeft(j)
            ' Moments are returned as magnitudes, while axial loads keep their sign.
            MmaxL(j) = System.Math.Abs(MLeft(j))

            iCritR(j) = iCritRght(j)
            nCritR(j) = nCritRght(j)
            PmaxR(j) = PRight(j)
            MmaxR(j) = System.Math.Abs(Mright(j))
        Next j

    End Sub

    ''' <summary>
    ''' Both j and j1 stay at 0, so every output is a one-element array and the single result lands
    ''' at index 0. The wall element's WallIndex chooses the stage list, 0 for Stages and 1 for
    ''' StagesR. Any other value leaves the arrays at zero and False.
    ''' </summary>
    Public Sub Redesign_WallElement_DetCriticalFull(ByRef MyW As WallElement, ByRef DS As DesignSection, ByRef MmaxR() As Double, ByRef MmaxL() As Double, ByRef PmaxR() As Double, ByRef PmaxL() As Double, ByRef iCritL() As Integer, ByRef iCritR() As Integer, ByRef nCritL() As Integer, ByRef nCritR() As Integer, ByRef WpropL() As Integer, ByRef WpropR() As Integer, ByRef UsesConcreteL() As Boolean, ByRef UsesConcreteR() As Boolean)
        Dim j As Integer
        Dim j1 As Integer
        ReDim MmaxR(j1)
        ReDim MmaxL(j1)
        ReDim PmaxR(j1)
        ReDim PmaxL(j1)
        ReDim iCritL(j1)
        ReDim iCritR(j1)
        ReDim nCritL(j1)
        ReDim nCritR(j1)
        ReDim WpropL(j1)
        ReDim WpropR(j1)
        ReDim UsesConcreteL(j1)
        ReDim UsesConcreteR(j1)
        Dim EL() As Double
        Dim El2() As Double
        ReDim EL(j1)
        ReDim El2(j1)
        If MyW.WallIndex = 0 Then
            MyW.Redesign_WallElement_DetCritical(DS.Stages, MmaxR(j), MmaxL(j), PmaxR(j), PmaxL(j), EL(j), El2(j), iCritL(j), iCritR(j), nCritL(j), nCritR(j), UsesConcreteL(j), UsesConcreteR(j), WpropL(j), WpropR(j))
        End If

        If MyW.WallIndex = 1 Then
            MyW.Redesign_WallElement_DetCritical(DS.StagesR, MmaxR(j), MmaxL(j), PmaxR(j), PmaxL(j), EL(j), El2(j), iCritL(j), iCritR(j), nCritL(j), nCritR(j), UsesConcreteL(j), UsesConcreteR(j), WpropL(j), WpropR(j))
        End If

    End Sub

End Module
