' Defines plain value-type records for the 2D plan module: wall segments grouped into wall
' perimeters, 3D surfaces, perimeters, slabs and struts. None of the types has methods. They refer
' to one another and to outside collections only through integer index fields such as PER_Index,
' DS_Index, WP_Index and SP_Index. Because they are Structures, assigning one copies its scalar
' fields, but array fields are references, so the copy shares the same SEGS, IsActive or NFIX
' array as the original.
Option Explicit On
Imports ModMain.General.DrawingComponents.Geometry

Partial Module MOD_Draw2DPlan

    Public Structure WallSegment
        Public Name As String
        Public N1 As Integer
        Public IsVar1 As Boolean
        Public N2 As Integer
        Public IsVar2 As Boolean
        Public L1 As Double
        Public L2 As Double
        Public ToeType As Integer
    End Structure
    Public Structure WallPerimeter
        Public Name As String
        ''' <summary>
        ''' Declared without bounds, so it is Nothing in a new WallPerimeter until it is assigned or
        ''' sized with ReDim.
        ''' </summary>
        Public SEGS() As WallSegment
        Public DS_Index As Integer
        Public W_Index As Integer
        Public UserActive As Boolean
        Public IsActive() As Boolean
        Public UsePerimeterOnly As Boolean
        Public PER_Index As Integer
    End Structure
    Public Structure Surface3D
        Public Name As String
        Public UsePerimeter As Boolean 'false = creata da stage, true = usa perimetro
        Public iPER As Integer
        Public ForceZ As Boolean
        Public ForceZfix As Boolean
        Public ForceZvar As Boolean
        Public ForceZper As Boolean
        Public NFIX() As Integer
        Public NVAR() As Integer
        Public Z As Double
        Public Zper As Double
        Public Zfix As Double
        Public Zvar As Double
        Public IsNatural As Boolean
        Public IsExcavation As Boolean
        Public MyColor As Color
        Public IsActive() As Boolean
        Public Zuser() As Double
        Public UserZ As Boolean
        Public UseWallOffset As Boolean
        Public WP_Index As Integer
    End Structure
    Public Structure Perimeter3D
        Public Name As String
        ''' <summary>
        ''' N1, OFF and IsVAR are separate parallel arrays, and nothing in the structure keeps their
        ''' lengths equal, so code that indexes them together must size them together.
        ''' </summary>
        Public N1() As Integer 'vertici----lunghezza= me.ProgettoPAC.wallPLN(DS_index).Perimeters(iPER).n1.length
        Public OFF() As Double 'offset dal lato-----lunghezza= me.ProgettoPAC.wallPLN(DS_index).Perimeters(iPER).off.length
        Public IsVAR() As Boolean
        Public IsOpen As Boolean
    End Structure
    Public Structure Slab3D
        Public Name As String
        Public Type As Integer
        Public SL_Index As Integer
        Public DS_Index As Integer
        Public SUR_Index As Integer
        Public PER_Index As Integer
        Public SP_Index As Integer
        Public ACT_SUR As Boolean
        Public UserZ As Boolean
        Public Z As Double
        Public RelateToDS As Boolean
        Public AutoSupZ As Boolean
        Public Allign As Integer
        Public Zoff As Double
        Public UserActive As Boolean
        ''' <summary>
        ''' Like every unsized array field here, IsActive is Nothing in a fresh Slab3D, so test it
        ''' before indexing.
        ''' </summary>
        Public IsActive() As Boolean
    End Structure
    Public Structure Strut3D
        Public Name As String
        Public SP_Index As Integer
        Public IsConcrete As Boolean
        Public N1 As Integer
        Public UseWaleN1 As Boolean
        Public WL1_Index As Integer
        Public OFFset1 As Double
        Public N2 As Integer
        Public UseWaleN2 As Boolean
        Public WL2_Index As Integer
        Public OFFset2 As Double
        Public UserActive As Boolean
        Public IsActive() As Boolean
        Public GenMultiple As Boolean
        Public S As Double
        Public IsRaker As Boolean
        Public AngleZ As Double
        Public AngleXY As Double
        Public UseCustomL As Boolean
        Public Luser As Double
    End Structure
End Module
