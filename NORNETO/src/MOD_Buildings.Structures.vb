' Defines value-type records for an idealized building model and routines that copy them. Building
' holds building-wide geometry, loads, template sections and walls, and arrays of Floor,
' BuildingColumn, BuildingBeam and BuildingWall records. Many records carry IsActive arrays, and
' the copy routines use those arrays' bounds to size the other per-entry arrays. Copy_BuildingWall
' and Copy_BuildingBeam copy a single record field by field, copying arrays element by element.
' Copy_BuildingGeneralParameters copies only building-wide values and the three template walls,
' not the member arrays.
Imports NORNETO.MOD_STRUCTURE
Imports NORNETO.MOD_FloorLoads
Imports NORNETO.MOD_Materials
Imports System.Math
Imports NORNETO.MOD_NewDrawingFunctions
Imports NORNETO.MOD_Surcharges

Partial Module MOD_Buildings

    ''' <summary>
    ''' Only the building-wide fields are handled by Copy_BuildingGeneralParameters; Floors,
    ''' Columns, Foot, Beams, Walls, IsActive, DetectPath, UseBaseSlab and BaseArea must be carried
    ''' over separately.
    ''' </summary>
    Public Structure Building
        Dim Name As String
        Dim ShowName, ShortVersion As Boolean
        Dim IsActive() As Boolean
        '........................... Building Geometery 
        '................ X......................Y..................
        Dim X0, Y0, Xwidth, Ywidth As Double
        '................ Number of Fthe Floors in Super structure
        '................ Number of Fthe Floors in Basement 
        Dim nFloors, nBasement As Integer
        '................ Height of the idealized Structure (i.e Altitude of the Roof)
        '................ Height of the Basement
        Dim H As Double
        Dim Hb As Double
        Dim GradeEL As Double
        '........................... Footing and DeadLoads and LiveLoads
        '................DeadLoad............Live Load  
        '................DeadLoad(Basement).Live Load(basement)
        '................Number of Columns, X,Y directions
        '................Footings ( Bx by and depth)
        Dim LL, DL, DLB, LLB As Double
        Dim nXcol, nYcol As Integer
        Dim FootBx, FootBy, FootT As Double
        '................Grade beams
        Dim HasGradeBeams As Boolean
        '................Externality, Basement: Floors(,,)
        Dim Floors(,,) As Floor
        '............... Floor Information (Total Thickness)...............................................
        '............... Thickness of Floors for BASE.
        Dim FloorT, FloorTB, FloorTBase As Double
        '............... Column Information................................................................
        Dim ColSec As Section
        Dim ColDENS As Double
        '.............Beams Parameters................................................................
        Dim BeamSec As Section
        Dim BeamDENS As Double
        Dim HasBeams As Boolean
        '.............. Grade Beams........................................................................
        Dim GradeBeam As Section
        '.............. Walls, Exterior....................................................................
        Dim BasementWall As BuildingWall
        Dim ExteriorWall As buildingWall
        Dim InteriorWall As BuildingWall
        Dim HasBasementWalls As Boolean
        Dim HasExteriorWalls As Boolean
        Dim HasInteriorWalls As Boolean
        '.............. Idealized Structure Parameters.....................................................
        Dim Columns(,,) As BuildingColumn
        Dim Foot(,) As Footing
        Dim Beams() As BuildingBeam
        '.............. Walls
        Dim Walls() As BuildingWall
        '.............. Load Combination Options....................................................
        Dim IncludeReliefLoad As Boolean

        Dim THETA As Double

        '.............. DetectionPath for Constructed Model.........................................
        Dim DetectPath As DetectionPath
        Dim UseBaseSlab As Boolean
        Dim BaseArea As UniformAreaSurcharge
    End Structure

    ''' <summary>
    ''' Beam runs from (X1,Y1,Z1) to (X2,Y2,Z2); R1z and R2z hold one value per IsActive entry, as
    ''' Copy_BuildingBeam copies them with the same index.
    ''' </summary>
    Public Structure BuildingBeam
        Dim IsActive() As Boolean
        Dim SEC As Section
        Dim MAT As StructuralMaterial
        Dim X1, Y1, Z1 As Double
        Dim X2, Y2, Z2 As Double
        Dim R1z() As Double
        Dim R2z() As Double
        Dim W As Double
        Dim Level_N As Integer
        ''' <summary>
        ''' First dimension runs over SupType entries, second over IsActive entries, the same layout
        ''' as SupFL_I, SupFL_J, SupFL_K and SupIndex.
        ''' </summary>
        Dim SupportsItems(,) As Boolean
        Dim SupType() As Integer
        Dim SupFL_I(,) As Integer
        Dim SupFL_J(,) As Integer
        Dim SupFL_K(,) As Integer
        Dim SupIndex(,) As Integer

        Dim IsSupportedOnCol() As Boolean
        Dim Sup_ColIndex1I As Integer
        Dim Sup_ColIndex1J As Integer
        Dim Sup_ColIndex1K As Integer
        Dim Sup_ColIndex2I As Integer
        Dim Sup_ColIndex2J As Integer
        Dim Sup_ColIndex2K As Integer

        Dim IsSupportedOnFooting As Boolean
    End Structure

    ''' <summary>
    ''' Column runs from a top point (Xt,Yt,Zt) to a bottom point (Xb,Yb,Zb); the Bot_ and Top_
    ''' index triplets are I/J/K positions like those in Building.Columns.
    ''' </summary>
    Public Structure BuildingColumn
        Dim Name As String
        Dim Xt, Yt, Zt As Double
        Dim Xb, Yb, Zb As Double
        Dim MAT As StructuralMaterial
        Dim Pt() As Double
        Dim Pb() As Double
        Dim SEC As Section
        Dim W As Double
        Dim IsActive() As Boolean
        Dim MyColor As System.Drawing.Color
        Dim IsSupportedOnCol() As Boolean
        Dim IsSupportingCol() As Boolean
        Dim Bot_ColIndexI As Integer
        Dim Top_ColIndexI As Integer
        Dim Bot_ColIndexK As Integer
        Dim Bot_ColIndexJ As Integer
        Dim Top_ColIndexJ As Integer
        Dim Top_ColIndexK As Integer
        Dim IsSupportedOnFooting() As Boolean
    End Structure

    ''' <summary>
    ''' Wall base line runs from (xb1,yb1) to (xb2,yb2) at elevation zb, with height H and thickness
    ''' T.
    ''' </summary>
    Public Structure BuildingWall

        Dim H As Double
        Dim T As Double
        Dim Type As Integer
        Dim xb1, yb1 As Double
        Dim xb2, yb2 As Double
        Dim zb As Double
        Dim W As Double
        Dim IsActive() As Boolean
        Dim DENS As Double
        Dim MyColor As System.Drawing.Color
        Dim PERcentOpen As Double
        Dim USE_MAT As Boolean
        Dim MAT As StructuralMaterial
        Dim LoadsType As Integer
        Dim Load_I, Load_J, Load_K As Integer
        Dim Load_Index As Integer

        Dim IsInterior, IsExterior, IsBasement As Boolean

    End Structure

    Public Structure Floor
        Dim name As String
        Dim Level_N As Integer
        Dim n As Integer
        Dim X() As Double
        Dim Y() As Double
        Dim Z As Double
        Dim T As Double

        Dim HasBeam(,) As Boolean
        Dim HasWall(,) As Boolean
        Dim BeamIndex() As Integer
        Dim WallIndex() As Integer

        ''' <summary>
        ''' Two-dimensional flag grid with a matching index grid in Sup_WallIndex.
        ''' </summary>
        Dim IsSupportedOnWall(,) As Boolean
        Dim Sup_WallIndex(,) As Integer

        '........ Loads..................................................................
        Dim IsSupportedOnCol(,) As Boolean
        Dim Sup_ColIndexI() As Integer
        Dim Sup_ColIndexJ() As Integer
        Dim Sup_ColIndexK() As Integer
        Dim IsSupportedOnFooting() As Boolean
        Dim LL() As Double
        Dim DL() As Double
        Dim W() As Double
        Dim WLL() As Double
        Dim WDL() As Double

        Dim Type As Integer
        Dim IsActive() As Boolean
    End Structure

    ''' <summary>
    ''' Plain value fields only, so assigning one Section to another copies all its values.
    ''' </summary>
    Public Structure Section
        Dim A As Double
        Dim bx As Double
        Dim by As Double
        Dim r As Double
        Dim IsCircular As Boolean
    End Structure

    ''' <summary>
    ''' Copies every field of b1 into b2; b2's IsActive is rebuilt as a new array rather than
    ''' pointing at b1's.
    ''' </summary>
    Public Sub Copy_BuildingWall(ByRef b1 As BuildingWall, ByRef b2 As BuildingWall)
        Dim i As Integer
        Dim n As Integer
        Try
            ' GetUpperBound on a Nothing array throws, so the catch turns a missing array into n =
            ' -1; an empty array also gives -1.
            n = b1.IsActive.GetUpperBound(0)
        Catch ex As Exception

            n = -1
        End Try


        b2.DENS = b1.DENS
        b2.H = b1.H
        b2.IsBasement = b1.IsBasement
        b2.IsExterior = b1.IsExterior
        b2.IsInterior = b1.IsInterior
        b2.Load_I = b1.Load_I
        b2.Load_Index = b1.Load_Index
        b2.Load_J = b1.Load_J
        b2.Load_K = b1.Load_K
        b2.LoadsType = b1.LoadsType
        b2.MAT = b1.MAT

        b2.MyColor = System.Drawing.Color.AliceBlue
        b2.MyColor = b1.MyColor
        b2.PERcentOpen = b1.PERcentOpen
        b2.T = b1.T
        b2.Type = b1.Type
        b2.USE_MAT = b1.USE_MAT
        b2.W = b1.W
        b2.xb1 = b1.xb1
        b2.xb2 = b1.xb2
        b2.yb1 = b1.yb1
        b2.yb2 = b1.yb2
        b2.zb = b1.zb
        ' Example: four source flags give n = 3, so b2.IsActive is re-dimensioned to 0..3 and each
        ' flag copied; with n = -1 the target array is cleared instead.
        If n >= 0 Then
            ReDim b2.IsActive(n)
            For i = 0 To n
                b2.IsActive(i) = b1.IsActive(i)

            Next
        Else

            b2.IsActive = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Copies B1 into B2, sizing B2's per-entry arrays from B1's IsActive bound (n) and SupType
    ''' bound (m).
    ''' </summary>
    Public Sub Copy_BuildingBeam(ByRef B1 As BuildingBeam, ByRef B2 As BuildingBeam)
        Dim i As Integer
        Dim n As Integer
        Dim j As Integer
        Dim m As Integer
        Try
            n = B1.IsActive.GetUpperBound(0)
        Catch ex As Exception

            n = -1
        End Try
        B2.IsSupportedOnFooting = B1.IsSupportedOnFooting
        B2.Level_N = B1.Level_N
        B2.MAT = B1.MAT
        B2.SEC = B1.SEC
        B2.Sup_ColIndex1I = B1.Sup_ColIndex1I
        B2.Sup_ColIndex1J = B1.Sup_ColIndex1J
        B2.Sup_ColIndex1K = B1.Sup_ColIndex1K
        B2.Sup_ColIndex2I = B1.Sup_ColIndex2I
        B2.Sup_ColIndex2J = B1.Sup_ColIndex2J
        B2.Sup_ColIndex2K = B1.Sup_ColIndex2K
        B2.W = B1.W
        B2.X1 = B1.X1
        B2.X2 = B1.X2
        B2.Y1 = B1.Y1
        B2.Y2 = B1.Y2
        B2.Z1 = B1.Z1
        B2.Z2 = B1.Z2
        ' Unlike IsActive, SupType's bound is read without a guard, so B1.SupType must be
        ' allocated or the call raises an exception.
        m = B1.SupType.GetUpperBound(0)
        ' Must run before the element loops, which write into B2's arrays by index and need at
        ' least n+1 entries and m+1 rows.
        Redim_BuildingBeamForStages(n, B2, m)
        ' Example: three IsActive entries (n = 2) and two SupType entries (m = 1) copy a 2-by-3
        ' grid for each support array, indexed (j, i).
        If n >= 0 Then
            For i = 0 To n
                B2.IsActive(i) = B1.IsActive(i)
                B2.R1z(i) = B1.R1z(i)
                B2.R2z(i) = B1.R2z(i)
                For j = 0 To m
                    B2.SupFL_I(j, i) = B1.SupFL_I(j, i)
                    B2.SupFL_J(j, i) = B1.SupFL_J(j, i)
                    B2.SupFL_K(j, i) = B1.SupFL_K(j, i)
                    B2.SupIndex(j, i) = B1.SupIndex(j, i)
                    B2.SupportsItems(j, i) = B1.SupportsItems(j, i)
                Next
            Next
        End If
        ' Runs even when n is -1, so support types are kept for a beam with no IsActive entries.
        For j = 0 To m
            B2.SupType(j) = B1.SupType(j)
        Next
    End Sub


    ''' <summary>
    ''' Copies building-wide values and the three template walls from B1 to B2, leaving B2's
    ''' generated members and floor data as they were.
    ''' </summary>
    Public Sub Copy_BuildingGeneralParameters(ByRef B1 As Building, ByRef B2 As Building)
        ' Template walls go through Copy_BuildingWall so their IsActive arrays are rebuilt instead
        ' of shared.
        Copy_BuildingWall(B1.BasementWall, B2.BasementWall)
        B2.BeamDENS = B1.BeamDENS
        ' Section is a structure of plain values, so this assignment copies the beam section's
        ' values into B2.
        B2.BeamSec = B1.BeamSec
        B2.ColDENS = B1.ColDENS
        B2.ColSec = B1.ColSec
        B2.DL = B1.DL
        B2.DLB = B1.DLB
        Copy_BuildingWall(B1.ExteriorWall, B2.ExteriorWall)
        B2.FloorT = B1.FloorT
        B2.FloorTB = B1.FloorTB
        B2.FloorTBase = B1.FloorTBase
        B2.FootBx = B1.FootBx
        B2.FootBy = B1.FootBy
        B2.FootT = B1.FootT
        B2.GradeBeam = B1.GradeBeam
        B2.GradeEL = B1.GradeEL
        B2.H = B1.H
        B2.HasBasementWalls = B1.HasBasementWalls
        B2.HasBeams = B1.HasBeams
        B2.HasExteriorWalls = B1.HasExteriorWalls
        B2.HasGradeBeams = B1.HasGradeBeams
        B2.HasInteriorWalls = B1.HasInteriorWalls
        B2.Hb = B1.Hb
        B2.IncludeReliefLoad = B1.IncludeReliefLoad
        Copy_BuildingWall(B1.InteriorWall, B2.InteriorWall)
        B2.LL = B1.LL
        B2.LLB = B1.LLB
        B2.Name = B1.Name
        B2.nBasement = B1.nBasement
        B2.nFloors = B1.nFloors
        B2.nXcol = B1.nXcol
        B2.nYcol = B1.nYcol
        B2.ShortVersion = B1.ShortVersion
        B2.ShowName = B1.ShowName
        B2.THETA = B1.THETA
        B2.X0 = B1.X0
        B2.Xwidth = B1.Xwidth
        B2.Y0 = B1.Y0
        B2.Ywidth = B1.Ywidth

    End Sub


End Module
