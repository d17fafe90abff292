Imports NORNETO.MOD_NewDrawingFunctions

Partial Module MOD_SlopeStabl




    ''' <summary>
    ''' Results for one trial slip surface. Because this is a Structure, assigning it copies the
    ''' fields. The arrays inside are references, though, so a copy shares them with the original.
    ''' Allocate new arrays before changing one copy alone.
    ''' </summary>
    Structure SlopeSurface
        Dim DR_Side As Integer
        ''' <summary>
        ''' Every array field is Nothing until it is allocated.
        ''' </summary>
        Dim xs As Double()
        Dim ys As Double()
        Dim c As Double()

        Dim fr As Double()
        Dim xt As Double()          ' x-coord. of top of slices 
        Dim ytL As Double()         ' y-coord. of top of slices, left side
        Dim ytR As Double()         ' y-coord. of top of slices, right side
        Dim r As Double()    ' radii

        Dim ub As Double()          ' pore pressures bottom of slices 
        Dim ut As Double()          ' pore pressures top of slices 
        Dim st As Double()          ' soil tension 
        Dim sve As Double()         ' vertical effective stresses 
        Dim Pn As Double()          ' "horizontal" driving forces
        Dim Tn As Double()          ' "vertical" driving forces  from plate bearing
        Dim rs As Double()          ' normal stress in cell
        Dim Narm As Double()        ' normal force in shear zone of cell

        Dim fra As Double()         ' angles
        Dim ca As Double()          ' between cell and horizontal
        Dim an As Double()          ' between cell and normal to radius
        Dim Tr As Double()          ' "horizontal" resisting forces
        Dim TrSupU As Double()      ' shear resistance from support at slice bottom condenced in slice itself
        Dim Nr As Double()          ' "vertical" resisting forces
        Dim Ln As Double()

        Dim Wn As Double()          ' weights 
        Dim PySUP As Double()      ' forces from support at slice bottom 
        Dim PxSUP As Double()      ' forces from support at slice bottom 
        Dim UbF As Double()          ' bottom interslice forces
        Dim UtF As Double()          ' top interslice forces
        Dim UlF As Double()          ' lean force used for modified Lowe-Karafiath
        Dim UlR As Double()          ' rigth force used for modified Lowe-Karafiath
        Dim DT As Double()
        Dim DP As Double()
        Dim Qy As Double()
        Dim Qx As Double()

        ''' <summary>
        ''' Read FSrot and FSslide only when the matching flag is True. Otherwise that factor was
        ''' not computed and still holds its default of zero.
        ''' </summary>
        Dim FSrotExists As Boolean
        Dim FSslideExists As Boolean

        Dim FSrot As Double         ' factor of safety from moments 
        Dim FSslide As Double       ' factor of safety from forces 
        Dim SumForceDP As Double    ' Sigma FS
        Dim DetectPath() As MOD_NewDrawingFunctions.DetectionPath
    End Structure

End Module
