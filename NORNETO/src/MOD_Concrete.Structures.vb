Partial Module MOD_Concrete

    ''' <summary>
    ''' Check results for one position. This is a value type: an element copied out of an array is
    ''' independent, so updates must go through the array element itself or a ByRef parameter.
    ''' </summary>
    Public Structure Concrete_Check
        Dim AnA, AnB As Double 'factored area under the B.M diagram witrhesper to memBerpos and neg
        Dim UseAngleA As Boolean 'is the envelope B.M based on sagging (true) or hogging moments
        Dim IncludeWeight As Boolean 'MemBer self weight; same for all combos
        Dim Position As Double 'position along memBer (distance from left end)
        Dim Lx As Double 'effective length to check crippling,x dir
        Dim Ly As Double 'effective length to check crippling, y dir
        Dim Ltotal As Double 'maximum effective length, x or y dir (cannot be smaller than Lx or Ly)
        Dim Kx As Double 'Effective Length factor, x direction; note primary control; for y direction note Beta
        Dim Ky As Double 'Effective Length factor, y direction; note primary control; for y direction note Beta
        Dim StressCheck As Double 'stress ratio for length (1 is same as yielding of fixed-fixed column with k=0.5 ,L=4d)
        Dim StressCheckM As Double
        Dim StressCheckV As Double 'stress ratio for length (1 is same as yielding of fixed-fixed column with k=0.5 ,L=4d) -- around y axis
        Dim StressCheckVX As Double
        Dim FIC As Double 'Factor of Insecurity for compression
        Dim FIS As Double 'Factor of insecurity for reinforcing steel - compute for each combo
        Dim Pcap As Double 'the lesser of either concrete crushing capacity of the compressed zone or steel. uses maximum from rebalanced design
        Dim McapXtop As Double 'moment capacity for rebalanced design (zero compression steel)
        'for circular memBers only
        Dim McapXbot As Double
        Dim McapYtop As Double
        Dim McapYbot As Double
        Dim VcapX As Double 'shear capacity, around X axis
        Dim VcapY As Double 'shear capacity, around y axis
        'Shear Stirrups
        Dim Shear_MinShearAreaCode As Double 'minimum shear area required by code
        Dim Shear_ShearAreaProvided As Double 'actual shear area provided in design
        Dim Shear_MaxSpaceV As Double 'maximum spacing allowable to meet min shear area
        Dim Shear_MinSpacev As Double 'minimum spacing of stirrups from code
        Dim Shear_MinSize As Double 'minimum size of stirrups in designtype.minsize
        Dim Shear_MeetsSpacing As Boolean 'true if design meets code spacing requirements
        Dim Shear_MeetsMinSize As Boolean 'true if design meets minimum size for stirrups
        'Crack widths
        Dim Crack_Checked As Boolean
        Dim Crack_IsTop As Boolean
        Dim Crack_Good As Boolean
        ''' <summary>
        ''' Crack_Good is True when Crack_Width did not exceed the allowable width for the load
        ''' duration used.
        ''' </summary>
        Dim Crack_Width As Double
    End Structure

    Public Structure DesignCode
        Dim Name As String          'name of the design code
        Dim Edition As String       'code edition
        Dim IsForConcrete As Boolean 'true if code is for concrete
        Dim IsForSteel As Boolean     'true if code is for steel
        Dim IsAllowable As Boolean 'true if code is set up for allowable stress design
        Dim Fb As Double        'allowable bending fb.'allowable bending stress             (mpa)
        Dim Fv As Double        'allowable shear fv.'allowable shear stress                (mpa)
        Dim Fa As Double        'allowable axial      (not used in dimensioning - too small, contains the safety factor)`
        Dim Ft As Double        'allowable tension    (fy/SF)
    End Structure

    Public Structure Rebar
        Dim Name As String          'Name of the rebar (e.g. #5 or 16mmdia or #2 metric bar)
        Dim D As Double         'diameter in m
        Dim Ast As Double       'cross sectional area of 1 bar in m^2
        Dim Standard As Integer 'rebar standard; see rebarstandards:  eurocode or ACI
    End Structure

End Module
