' Declares the state of a partial user control: mouse position and button flags, current-item
' indices, double-buffered drawing objects, selection arrays and temporary model objects, with no
' methods in this part.
Imports DEEPEX
Imports DeepExCloud
Partial Public Class FormMainNew
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

#End Region
#Region "&Private Members"
    Private MouseCur As Drawing.Point
    Private Xo, Zo As Integer
    Private ZB_Tlb As Integer
    Private Xcur, Zcur As Double
    Private Xpix, Ypix As Integer
    Private SCLLOAD, SCLlineLoad As Double
    Friend ClickIs As Integer
    Private ButtonIsLeft As Boolean
    Private ButtonIsRight As Boolean
    Private UserDoubleClick As Boolean
    Private CurrentBoring, CurrentSupport, CurrentWall, CurrentSurcharge, CurrentLineLoad, CurrentFooting, CurrentBuilding As Integer
    ''' <summary>
    ''' A BufferedGraphicsContext is the object that allocates BufferedGraphics instances such as
    ''' myBuffer.
    ''' </summary>
    Private currentContext As Drawing.BufferedGraphicsContext
    Private CurrentItemType As Integer
    Private CurrentItemIndex As Integer
    Private CurrentGenMenuCommand As Integer
    Private UserIsPressingDeleteB As Boolean
    ''' <summary>
    ''' The only flag given a starting value; the other Boolean fields start False by default.
    ''' </summary>
    Private UpdateTabStagesNow As Boolean = True

#End Region
    Public nSectionCur As Integer
    Dim limYmin, limYmax As Double
    Dim doNotRepaint As Boolean

    Dim myBuffer As System.Drawing.BufferedGraphics

    ''' <summary>
    ''' Declared without bounds, so both arrays are Nothing until they are sized with ReDim or
    ''' assigned.
    ''' </summary>
    Dim PointSelectX() As Double
    Dim PointSelectY() As Double
    Dim SEL_T, SEL_N, SEL_i, SEL_j, SEL_k As Integer
    Dim Object_Dragging As Boolean
    Dim Object_X As Double
    Dim Object_Z As Double
    Dim TempLineLoad As LineLoad
    Dim TempSupport As Support
    Dim tempSurcharge As Surcharge
    Dim tempFooting As Footing
    Dim tempPrescribed As PrescribedLoad
    Dim tempMomentLoad As MomentLoad
    Dim tempWallElement As WallElement
    ''' <summary>
    ''' Created here with all-zero constructor arguments, unlike the temporary fields above, which
    ''' have no New.
    ''' </summary>
    Dim tempSoilNail As New SoilNail(0, 0, 0, 0, 0, 0, 0)
    Dim tempSoilsNails() As SoilNail
    ''' <summary>
    ''' Also built at declaration with all-zero arguments, so it exists before any other code
    ''' assigns it.
    ''' </summary>
    Dim tempSoilR As New SoilReinforcement(0, 0, 0, 0, 0, 0, 0, 0)
    Dim tempSoilRS() As SoilReinforcement
    Dim tempSlope As SlopeSearch
    Dim tempSlopeSurface As SlidingSurface
    Dim tempWaleBeam As WaleBeam
    Dim UserIsZooming As Boolean
    Dim InitialX, InitialZ As Double

    Private components As System.ComponentModel.IContainer

End Class
