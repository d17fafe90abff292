' Holds the groundwater input and output structures and the functions that judge water uplift
' under a base slab for a design section. Slab_CalculateUbottom does most of the work. It filters
' out stages and supports where uplift does not apply, finds the slab bottom elevation and picks a
' wall and side from the support angle and wall count. It then reads the pore pressure at that
' elevation from the wall's stored pressure table. The other two functions take the same design
' section and stage index and report through ByRef arguments and sentinel values.
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.FileIO

Partial Module MODwater


    ''' <summary>
    ''' Groundwater input for a design section; the array members are indexed by stage, as
    ''' UseLining(MyN) is read per stage in Slab_CalculateUbottom.
    ''' </summary>
    Structure GroundWater
        Dim X As Double
        Dim Y As Double
        Dim g As Double
        Dim Z() As Double
        Dim Type() As Integer 'define type of water: 0 none, 1 constant, 2 traingle, 3 step
        Dim Zexc() As Double
        Dim Dexc() As Double
        Dim Mode() As Integer
        Dim Vary As Boolean
        Dim DetectPathL As DetectionPath
        Dim DetectPathR As DetectionPath
        Dim UseLining() As Boolean
        Dim UpdatePressures() As Boolean
        Dim CustomSurface() As SurfaceLine
        Dim UseCustomSurface() As Boolean
        Dim ConstantHead() As Boolean
        Dim UsePorePressureLines() As Boolean
    End Structure

    ''' <summary>
    ''' Per-node result record for the seepage solution, holding coordinates, permeabilities, heads
    ''' and pressures.
    ''' </summary>
    Structure GroundWaterPoint 'container for output
        Dim X As Double 'coordinates
        Dim Y As Double 'coordinates
        Dim kx As Double 'permeability in X direction
        Dim ky As Double 'permeability in Y direction
        Dim u As Double 'pore pressure at node
        Dim H As Double 'potential head at node
        Dim Ho As Double
        Dim Hp As Double
        Dim IsActive As Boolean 'this node is currently part of the water solution
        Dim ClosedFlow As Boolean
        Dim DefinedHead As Boolean
        Dim n As Integer
        Dim I() As Integer
        Dim J() As Integer
        Dim Fr() As Double
        Dim IsAboveGWT As Boolean
        Dim SVT As Double
        Dim SVE As Double
        Dim qZ As Double
        Dim qZtemp As Double
        Dim qZperm As Double 'used for slope analyses, but can be used elsewhere
        Dim FS As Double 'used for liner seepage analyses
        Dim FShyd As Double
        Dim OnWallIndex As Integer
        Dim nPoisson As Double
    End Structure


''' <summary>
''' Compares the uplift U with the factored resistance FS times the sum of slab and field surcharge,
''' then branches on wall count, wall index and side.
''' </summary>
Public Function Liner_ExamineRecommend(ByRef U As Double, ByRef FS As Double, qSlab As Double, ByRef qField As Double, ByRef Windex As Integer, ByRef Side As Integer, ByRef DS As DesignSection, ByRef MyItemIndex As Integer) As Integer

    ' MyItemIndex is set to -1 first, so callers see -1 unless a branch assigns it.
    MyItemIndex = -1

    If U >= FS * (qSlab + qField) Then
        If DS.UseRightWall = 0 Then
            Select Case Side
                Case -1 'left side, under field, single wall
                Case 1 'right side, under field, single wall
            End Select
        Else
            Select Case Windex
                Case 0 'left side
                    Select Case Side
                        Case -1 'left side, under field, double wall
                        Case 1 'right side, under field, double wall
                    End Select
                Case 1 'right side
                    Select Case Side
                        Case -1 'left side, under field, double wall
                        Case 1 'right side, under field, double wall
                    End Select
            End Select
        End If
    End If


End Function
''' <summary>
''' Sets the result to -2 first, which is what callers get when the section has no surcharges.
''' </summary>
Public Function ReturnActiveFieldSurchargeOnSide(ByRef MyN As Integer, ByRef DS As DesignSection, ByRef MySide As Integer) As Integer
    Dim s As Integer
    ReturnActiveFieldSurchargeOnSide = -2
    If DS.Surcharges Is Nothing Then Exit Function
    Try
        For s = 0 To DS.Surcharges.GetUpperBound(0)
        Next
    Catch ex As Exception

    End Try

End Function
''' <summary>
''' Returns the water pressure at the slab bottom for stage MyN, or the Double default of 0 when any
''' guard below fails.
''' </summary>
Public Function Slab_CalculateUbottom(ByRef MyN As Integer, ByRef SP As Support, ByRef DS As DesignSection) As Double
    Dim DL As Double
    Dim DR As Double

    ' Uplift is only taken when lining is enabled for this stage, the support is active, it is
    ' type 3, and the slab is treated as a plug.
    If DS.Water(0).UseLining(MyN) = False Then Exit Function
    If SP.IsActive(MyN) = False Then Exit Function
    If SP.Type <> 3 Then Exit Function
    If SP.TreatSlabAsPlug(MyN) = False Then Exit Function '"SP.TreatSlabAsPlug" - Change on Oct 17, 2019, to account for raised slab on slope

    ' Slab bottom elevation is the support elevation minus half the scaled slab thickness; with
    ' Z=10, D=2 and ConvDX=1, el is 9.
    Dim el As Double = SP.Z - Slabs(SP.Index).D * DS.MyInfo.ConvDX / 2.0
    ' The sign of the cosine of the support angle picks the side: positive (angles between -90 and
    ' 90 degrees) reads the left-plugged branch, otherwise the right.
    Dim Cos As Double = Math.Cos(SP.Angle * Math.PI / 180.0)
    Dim dlow As Double
    Dim iW As Integer

    ' Single-wall handling applies when there is no right wall or the support has no end wall.
    ' WallIndex 0 reads Stages and wall 0, and 1 reads StagesR and wall 1.
    If DS.UseRightWall = False Or SP.WallIndexEnd < 0 Then
        Select Case SP.WallIndex
            Case 0
                If Cos > 0.0# Then
                    'surcharge on right side.
                    If DS.Stages(MyN).WaterIsPluggedLeft Then

                            dlow = Water_EL(MyN, DS.MyWall(0).X, DS, iW)
                            ' Water elevation is the Y of the last point of the left surface line.
                            Dim ELw As Double = DS.Stages(MyN).SurfaceL(DS.Stages(MyN).SurfaceL.GetUpperBound(0)).Y
                            ' Pressure is taken only when the water level lies between the slab
                            ' bottom and SP.Z. With el=9, Z=10 and ELw=9.5, the wall pressure at
                            ' the node for el is used. With ELw=11, the result stays 0.
                            If el <= ELw And SP.Z >= ELw Then
                                iW = Find_iAtEL(DS.MyWall(0), el)
                                Slab_CalculateUbottom = DS.MyWall(0).WpresL(iW, MyN)
                            Else

                            End If
                    Else
                    End If
                Else

                    If DS.Stages(MyN).WaterIsPluggedRight Then
                        dlow = Water_EL(MyN, DS.Stages(MyN).SurfaceR(0).X, DS, iW)
                        ' On the right side, the water elevation is the Y of the first point of
                        ' the right surface line.
                        Dim ELw As Double = DS.Stages(MyN).SurfaceR(0).Y
                        If el <= ELw And SP.Z >= ELw Then
                            iW = Find_iAtEL(DS.MyWall(0), el)
                            Slab_CalculateUbottom = DS.MyWall(0).WpresR(iW, MyN)
                        Else

                        End If

                    Else
                    End If
                End If

            Case 1
                If Cos > 0.0# Then
                    'surcharge on right side.
                    If DS.StagesR(MyN).WaterIsPluggedLeft Then

                            dlow = Water_EL(MyN, DS.MyWall(1).X, DS, iW)
                            Dim ELw As Double = DS.StagesR(MyN).SurfaceL(DS.StagesR(MyN).SurfaceL.GetUpperBound(0)).Y
                            If el <= ELw And SP.Z >= ELw Then
                                iW = Find_iAtEL(DS.MyWall(1), el)
                                Slab_CalculateUbottom = DS.MyWall(1).WpresL(iW, MyN)
                            Else

                            End If
                    Else
                    End If
                Else
                    If DS.StagesR(MyN).WaterIsPluggedRight Then

                            dlow = Water_EL(MyN, DS.StagesR(MyN).SurfaceR(0).X, DS, iW)
                            Dim ELw As Double = DS.StagesR(MyN).SurfaceR(0).Y
                            If el <= ELw And SP.Z >= ELw Then
                                iW = Find_iAtEL(DS.MyWall(1), el)
                                Slab_CalculateUbottom = DS.MyWall(1).WpresR(iW, MyN)
                            Else

                            End If
                    Else
                    End If
                End If
        End Select

    Else 'two walls
        ' With two walls, the right-side pressure on wall 0 and the left-side pressure on wall 1
        ' are both read at the slab bottom.
        If DS.Stages(MyN).WaterIsPluggedRight Then
            dlow = Water_EL(MyN, DS.Stages(MyN).SurfaceR(0).X, DS, iW)
            Dim ELw As Double = DS.Stages(MyN).SurfaceR(0).Y
            If el <= ELw And SP.Z >= ELw Then
                iW = Find_iAtEL(DS.MyWall(0), el)
                DR = DS.MyWall(0).WpresR(iW, MyN)
            Else

            End If


            dlow = Water_EL(MyN, DS.MyWall(1).X, DS, iW)
            ELw = DS.StagesR(MyN).SurfaceL(DS.StagesR(MyN).SurfaceL.GetUpperBound(0)).Y
            If el <= ELw And SP.Z >= ELw Then
                iW = Find_iAtEL(DS.MyWall(1), el)
                DL = DS.MyWall(1).WpresL(iW, MyN)
            Else

            End If

            ' The result is their mean. If only one level falls in range, the other stays 0, so
            ' DR=20 and DL=0 give 10.
            Slab_CalculateUbottom = 0.5 * (DR + DL)
        Else
        End If
    End If

End Function

End Module
