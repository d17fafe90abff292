' Defines plain record structures for wall, soil, support, water and load input, a helper that
' finds the highest ground-surface elevation over all stages, and the MomentLoad class. A
' MomentLoad holds one position plus three parallel per-stage arrays (active flag, moment value,
' favorable flag) indexed by construction stage, and its stage editors resize all three together.
' The arrays must exist, from the constructor or FromString, before any per-stage method runs.
' ToString and FromString write and read the same delimited text layout, and Return_ParatieString
' calls FindMoment to turn a stage value into a factored "load step" line.
Imports System.Drawing
Imports System.Math

Partial Module MOD_PARATIE
    Public Structure SOIL_CHANGE
        ' Keeps track of changes to soil properties in construction stages
        Dim TYPE As Integer
        ''' <summary>
        ''' Fields declared with Dim inside a Structure are public in VB, so these behave like the
        ''' Public fields of the other structures.
        ''' </summary>
        Dim Soil_Index As Integer
        Dim VAR As Integer
        Dim VAL As Double
        Dim nACT As Integer
        Dim nFIN As Integer
        Dim IsAppliedToLayer As Boolean ' indicates if applies to whole soil or to a particular layer
        Dim nLayer As Integer         ' this is an integer indicating the layer index 
    End Structure
    '******************************************
    Structure PARATIE_UTAB
        Public wname As String
        Public Side As String
        Public Z As Double
        Public u As Double
    End Structure
    '******************************************
    Structure PARATIE_STRIP
        Public wname As String
        Public Tstart As Integer
        Public tend As Integer
        Public Dy As Double
        Public B As Double
        Public Zf As Double
        Public Qf As Double
        Public Beta As Double
        Public STEP1 As Integer
        Public STEP2 As Integer
        Public Windex As Integer
    End Structure
    '******************************************
    Structure PARATIE_NODE
        Public nname As String
        Public wname As String
        Public z As Double
    End Structure
    Structure PARATIE_ELPL
        Public ename As String
        Public wname As String
        Public z As Double 'depth/elevation
        Public mat As String 'material
        Public a_L As Double  ' earth pressure coefficient a/L
        Public Pinit As Double ' initial tension
        Public Pminus As Double ' maximum compressive capacity
        Public Pplus As Double ' maximum tensile reistance
        Public alpha As Double 'thermal expansion factor
        Public STEP1 As Integer
        Public STEP2 As Integer
        Public kt As Double ' linear elastic stiffness [F/L^2]
        Public kr As Double ' rotational spring stiffness
        Public Windex As Integer ' wall index
    End Structure

    Structure PARATIE_TRUS
        Public ename As String
        Public z As Double
        Public th As Double
        Public GAP As String
        Public OnlyCompression As Boolean
        Public Pinit As Double
        Public mat As String
        Public STEP1 As Integer
        Public STEP2 As Integer
    End Structure
    Structure PARATIE_SLAB
        Public ename As String     'element or part id
        Public mat As String       'element material
        Public area As Double      ' length by depth of the cross section area
        Public inertia As Double   ' moment of inertia (if any)
        Public load As Double      ' distributed load
        Public STEP1 As Integer
        Public STEP2 As Integer
        Public Z As Double
    End Structure
    Structure PARATIE_WIRE
        Public ename As String
        Public wname As String
        Public mat As String
        Public a_L As Double
        Public pinit As Double
        Public alpha As Double
        Public Z As Double
        Public A As Double
        Public STEP1 As Integer
        Public STEP2 As Integer
        Public mySTEP As Integer
        Public L As Double
        Public Windex As Integer
    End Structure


    Structure PARATIE_VARIABLE
        Dim ename As String
        Dim Param1 As String
        Dim Param2 As String
        Dim Param3 As String
        Dim Param4 As String
        Dim Param5 As String
        Dim Param6 As String
        Dim Param7 As String
        Dim Param8 As String

    End Structure
    Structure PARATIE_MATE
        Dim mname As String       'name of a material
        Dim E As Double           ' modulus of elasticity 
    End Structure

    Structure PARATIE_WOOD
        Dim Pbott As Double      ' Water pressure at bottom
        Dim Ptop As Double       'Water pressure at top
        Dim Zbott As Double      ' Elevation at bottom
        Dim Ztop As Double       ' Elevation at top
    End Structure

    Structure PARATIE_EQK
        Dim Kh As Double
        Dim kvuh As Double
        Dim kvDh As Double
        Dim Buh As Double  'up bearing reduction factor
        Dim Bdh As Double  'down bearing reduction factor
        Dim dFRdh As Double
        Dim Kflag As Integer 'seismic Ka,Kp selector=0 do not use EQ, otherwise use
        Dim Ru As Double  ' oil Gap dimension 
        Dim Pos As String
    End Structure

    Structure PARATIE_WATER
        Dim zwt As Double
        Dim dzwt As Double
        Dim Zbalance As Double
        Dim Lining_option As String
        Dim Update_option As String
    End Structure
    Structure PARATIE_SURCHARGE
        Dim Q As Double        'surcharges 
        Dim Zq As Double       'Elevation of Pres, stage of Pres*
        Dim Qs As Double      'Elevation of min pres 
        Dim Zqs As Double  'stage of min pres
        Dim STEP1 As Integer
        Dim STEP2 As Integer 'STEP2>=0 means that this load is added after the near field earth has been added
        Dim Windex As Integer 'update  nov 11,2007 adding the wall index association 
    End Structure
    Structure PARATIE_SlabLoad
        Public idxLC As Integer
        Public SlabID As String
        Public Value As Double
        Public LCActiveFromStep As Integer
        Public LCActiveToStep As Integer
    End Structure
    Structure PARATIE_LOAD
        Dim type As String
        Dim wname As String 'wall name
        Dim zeta As Double   'elevation or depth in terms of wall elevation Zel=Z1+Z2*X(ist) 
        Dim idir As Integer  '1=horizontal to the right is positive, 2=vertical  downward is positive, 3=moment clockwise +
        Dim value As Double  'value of Load, unit of moment must be converted to F-L/RunFt
        Dim STEP1 As Integer
        Dim STEP2 As Integer  '2 means that separation will be enforced during step STEP1-1, STEP1
        Dim Windex As Integer
    End Structure
    Structure PARATIE_PRESCRIBE
        Dim wname As String
        Dim zeta As Double   'elevation or depth in terms of wall elevation Zel=Z1+Z2*X(ist)
        Dim idir As Integer  '1=horizontal to the right is positive, 2=vertical  downward is positive, 3=moment clockwise +
        Dim value As Double
        Dim Type As String
        Dim Step1 As Integer
        Dim Step2 As Integer
    End Structure
    Structure PARATIE_DLOAD
        Dim type As String
        Dim wname As String
        ''' <summary>
        ''' In VB.NET the single As Double clause applies to all four names, so Z1, P1, Z2 and P2
        ''' are all Double.
        ''' </summary>
        Dim Z1, P1, Z2, P2 As Double
        Dim STEP1 As Integer
        Dim STEP2 As Integer 'STEP2>=0 means that this load is added after the near field earth has been added
        Dim Windex As Integer
    End Structure
    Structure PPARATIE_CELA
        Dim ename As String
        Dim wname As String
        Dim z As Double 'depth/elevation
        Dim kt As Double
        Dim kr As Double
        Dim cos1 As Double
        Dim cos2 As Double
        Dim STEP1 As Integer
        Dim STEP2 As Integer
        Dim mat As String
        Dim Windex As Integer 'update nov 11, 2007
    End Structure

    ''' <summary>
    ''' Starts from MyInitialVal and raises it to the largest of, for each stage, the Y of the last
    ''' SurfaceL point and the Y of the first SurfaceR point. For example, with MyInitialVal 0 and
    ''' stages whose values are 5/4 and 6/3, the result is 6. Any exception, such as an empty stage
    ''' or surface array, ends the loop silently and returns the maximum found so far.
    ''' </summary>
    Public Function PAR_GetTopSurfaceEL(ByRef ST() As ModMain.Stage, ByRef MyInitialVal As Double) As Double
        Dim i, n As Integer
        PAR_GetTopSurfaceEL = MyInitialVal
        Try
            For i = 0 To ST.GetUpperBound(0)
                n = ST(i).SurfaceL.GetUpperBound(0)
                PAR_GetTopSurfaceEL = Math.Max(PAR_GetTopSurfaceEL, ST(i).SurfaceL(n).Y)
                PAR_GetTopSurfaceEL = Math.Max(PAR_GetTopSurfaceEL, ST(i).SurfaceR(0).Y)
            Next i
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Index i of IsActive, M and IsFavorable all refer to construction stage i, so every method
    ''' that adds, removes or reads a stage touches the three arrays together. The upper bound of
    ''' IsActive is taken as the stage count.
    ''' </summary>
    Public Class MomentLoad
        Public name As String
        Public IsActive() As Boolean
        Public X As Double
        Public Z As Double
        Public M() As Double
        Public WallIndex As Integer
        Public IsPerm As Boolean
        Public IsFavorable() As Boolean
        Public DetectPath As MOD_NewDrawingFunctions.DetectionPath
        ''' <summary>
        ''' ReDim M(nST) gives indices 0..nST. Only stages iST..nST are switched on with a unit
        ''' moment of 1 and unfavorable. Earlier stages keep the defaults False and 0, so the load
        ''' appears starting at stage iST.
        ''' </summary>
        Sub New(ByVal MyName As String, ByVal iST As Integer, ByVal nST As Integer, ByRef Windex As Integer, ByRef MyZ As Double, ByRef MyW As ModMain.Wall)
            ReDim M(nST)
            ReDim IsFavorable(nST)
            ReDim IsActive(nST)
            Dim i As Integer
            For i = iST To nST
                IsActive(i) = True
                IsFavorable(i) = False
                M(i) = 1
            Next i
            Z = MyZ
            ' The load is placed at the horizontal center of the wall. For example, a wall at X=10
            ' with W=2 gives X=11.
            X = MyW.X + MyW.W / 2
            WallIndex = Windex
            IsPerm = False
            name = MyName
        End Sub
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Appends one stage and copies into it the active flag, moment and favorable flag of the
        ''' previous last stage. For example, an upper bound of 4 becomes 5, and entry 5 repeats
        ''' entry 4.
        ''' </summary>
        Public Sub AddStage()
            Dim j, n As Integer
            j = IsActive.GetUpperBound(0)
            n = j
            j = j + 1
            ReDim Preserve IsActive(j)
            ReDim Preserve M(j)
            ReDim Preserve IsFavorable(j)
            IsActive(j) = IsActive(n)
            IsFavorable(j) = IsFavorable(n)
            M(j) = M(n)
        End Sub

        Public Sub DeleteStage(ByVal iST As Integer)
            Dim i As Integer
            i = IsActive.GetUpperBound(0)
            ' Removal happens only when more than one stage exists, so the arrays never become
            ' empty here. Errors from Array_RemoveItem are swallowed.
            If i > 0 Then
                Try
                    Array_RemoveItem(IsActive, iST)
                    Array_RemoveItem(IsFavorable, iST)
                    Array_RemoveItem(M, iST)
                Catch ex As Exception
                End Try
            End If
        End Sub
        ''' <summary>
        ''' Each array gets stage iST's current value inserted at index iST, so a newly inserted
        ''' stage starts with the same settings as the stage it is placed before.
        ''' </summary>
        Public Sub InsertStage(ByVal iST As Integer)
            Array_InsertPoint(IsActive, IsActive(iST), iST)
            Array_InsertPoint(IsFavorable, IsFavorable(iST), iST)
            Array_InsertPoint(M, M(iST), iST)
        End Sub
        ''' <summary>
        ''' When AllB is True the range i1..i2 is replaced by the full range 0..last stage. Both
        ''' bounds are clipped to the last stage with Min. For example, with last stage 5, i1=3 and
        ''' i2=9, stages 3..5 change. If i1 exceeds the clipped i2, nothing changes.
        ''' </summary>
        Public Sub SetState(ByRef AllB As Boolean, ByVal i1 As Integer, ByVal i2 As Integer, ByRef tempAct As Boolean)
            Dim i, j As Integer
            j = IsActive.GetUpperBound(0)
            If AllB Then
                i1 = 0
                i2 = j
            End If
            For i = Min(i1, j) To Min(i2, j)
                IsActive(i) = tempAct
            Next i
        End Sub
        ''' <summary>
        ''' Same range rules as the other overload, but sets the moment value and the favorable flag
        ''' as well as the active flag on each stage in the range.
        ''' </summary>
        Public Sub SetState(ByRef AllB As Boolean, ByVal i1 As Integer, ByVal i2 As Integer, ByRef tempAct As Boolean, ByRef M1 As Double, ByRef IsFavB As Boolean)
            Dim i, j As Integer
            j = IsActive.GetUpperBound(0)
            If AllB Then
                i1 = 0
                i2 = j
            End If
            For i = Min(i1, j) To Min(i2, j)
                IsActive(i) = tempAct
                M(i) = M1
                IsFavorable(i) = IsFavB
            Next i
        End Sub
        Public Sub Draw(ByRef g As Graphics, ByRef P As MomentLoad,
                      ByRef MyN As Integer, ByRef SCLX As Double, ByRef SCLY As Double,
                      ByRef Xo As Double, ByRef Zo As Double,
                      ByRef MyI As MODprojectInfo.ProjectInformation, ByRef SCLP As Double, ByRef MyF As Font)
            'Draws the moment load acting on the wall
            Dim MyColor As Color = Color.Red
            Dim X, Z As Double
            Dim xs, Zs As Single
            Dim xx, zz As Integer
            Dim tempS As String
            Dim MyPen As New Pen(Color.Red)
            Dim MyDSET As DataSeriesSettings
            Dim MyBrush As New SolidBrush(Color.White)
            MyDSET.AutoLine = False
            MyDSET.MarkStyle = MODgraphs.MarkType.st_Circle
            MyDSET.MyPen = New Pen(Color.DarkGray)
            MyDSET.MyPen.Width = 2.0#
            MyDSET.UseBackColor = True
            MyDSET.BackColor = Color.White
            MyDSET.ForeColor = Color.DarkGray

            ' Converts model coordinates to pixels: X grows right from MyI.Left, and Z is measured
            ' down from MyI.Top, so higher elevations are drawn higher on screen.
            X = Xo + SCLX * (P.X - MyI.Left)
            Z = Zo + (MyI.Top - P.Z) * SCLY 'P.Z must be less than MyI.Top
            tempS = Math.Round(P.M(MyN), 3) & " " & MyI.UnitM & "/" & MyI.UnitL
            ' An inactive load is still drawn, in light gray and with a blank label, so its
            ' position stays visible in stages where it does not act.
            If P.IsActive(MyN) = False Then
                MyColor = Color.LightGray
                MyPen.Color = Color.LightGray
                tempS = " "
            Else
                MyColor = Color.Red
                MyPen.Color = Color.Red
                MyDSET.ForeColor = Color.Red
            End If

            xx = CInt(X)
            zz = CInt(Z)
            xs = CSng(X - 3)
            Zs = CSng(Z - 3)
            ' A filled white circle 6 pixels wide centered on the load point, with a colored
            ' outline, followed by a 20-pixel horizontal tick to the right.
            g.FillEllipse(MyBrush, xs, Zs, 6, 6)
            g.DrawEllipse(MyPen, xs, Zs, 6, 6)

            g.DrawLine(MyPen, xx, zz, xx + 20, zz)
            '*****************************************************************
            If M(MyN) >= 0 Then
                ' The sign test reads this instance's M while the label reads P.M. DrawAll passes
                ' the same object as both. The leader points at -45 degrees for a non-negative
                ' moment and +45 degrees for a negative one.
                MODgraphs.DrawLeaderAngle(g, X, Z, 0, -Math.PI / 4, 2, 10, 20, tempS, MyColor, MyF)
            Else
                MODgraphs.DrawLeaderAngle(g, X, Z, 0, Math.PI / 4, 2, 10, 20, tempS, MyColor, MyF)
            End If
            MyPen.Dispose()
            MyBrush.Dispose()
            MyDSET.MyPen.Dispose()
        End Sub

        ''' <summary>
        ''' Builds a fresh MomentLoad in M2 and copies the three per-stage arrays element by
        ''' element, so M2 does not share array storage with M1. The scalar fields and DetectPath
        ''' are then assigned.
        ''' </summary>
        Public Sub Copy(ByRef M1 As MomentLoad, ByRef M2 As MomentLoad)
            Dim i, n As Integer
            n = M1.IsActive.GetUpperBound(0)
            M2 = New MomentLoad
            ReDim M2.IsActive(n)
            ReDim M2.IsFavorable(n)
            ReDim M2.M(n)
            For i = 0 To n
                M2.IsActive(i) = M1.IsActive(i)
                M2.IsFavorable(i) = M1.IsFavorable(i)
                M2.M(i) = M1.M(i)
            Next i
            M2.name = M1.name
            M2.X = M1.X
            M2.Z = M1.Z
            M2.WallIndex = M1.WallIndex
            M2.IsPerm = M1.IsPerm
            M2.DetectPath = M1.DetectPath
        End Sub

        ''' <summary>
        ''' Calls the single-object Copy for each element, which allocates each M2(i) anew. If M1 is
        ''' Nothing or any element copy throws, n is set to -1 and M2 ends as Nothing rather than
        ''' partly filled.
        ''' </summary>
        Public Sub Copy(ByRef M1() As MomentLoad, ByRef M2() As MomentLoad)
            Dim i, n As Integer
            Try
                n = M1.GetUpperBound(0)
                ReDim M2(n)
                For i = 0 To n
                    M1(i).Copy(M1(i), M2(i))
                Next i
            Catch ex As Exception
                n = -1
            End Try
            If n < 0 Then
                Try
                    M2 = Nothing
                Catch ex As Exception
                End Try
            End If
        End Sub
        ''' <summary>
        ''' The stage count of the new load comes from ML(0), so ML must already hold at least one
        ''' element. The name uses the new index. For example, with three loads (upper bound 2) the
        ''' new one is "New Moment3" at index 3, because + binds tighter than &amp;.
        ''' </summary>
        Public Sub AddMomentLoad(ByRef ML() As MomentLoad, ByVal iST As Integer, ByRef Windex As Integer, ByRef MyZ As Double, ByRef MyW As ModMain.Wall)
            'adds a moment load to the moment loads array 
            Dim j, n As Integer
            n = ML(0).IsActive.GetUpperBound(0)
            j = ML.GetUpperBound(0)
            ReDim Preserve ML(j + 1)
            ML(j + 1) = New MomentLoad("New Moment" & j + 1, iST, n, Windex, MyZ, MyW)
        End Sub
        ''' <summary>
        ''' Removing the only element sets ML to Nothing. Otherwise each later element is
        ''' deep-copied one slot down, starting at Index, and the array is shortened by one. Errors
        ''' such as ML being Nothing are swallowed.
        ''' </summary>
        Public Sub DeleteMomentLoad(ByRef ML() As MomentLoad, ByVal Index As Integer)
            '*******************************************************
            ' Deletes an MomentLoad from the ML() array
            '********************************************************
            Dim j, n As Integer
            Try
                n = ML.GetUpperBound(0)
                If n = 0 Then
                    ML = Nothing
                Else
                    For j = Index To n - 1
                        Copy(ML(j + 1), ML(j))
                    Next j
                    ReDim Preserve ML(n - 1)
                End If
            Catch ex As Exception
            End Try

        End Sub
        ''' <summary>
        ''' Writes a first line of name and last stage index n, a second line of Z, X, WallIndex and
        ''' IsPerm, then n+1 lines of IsActive, M and IsFavorable per stage, all separated by DIV.
        ''' FromString reads back this exact order. When IsActive is Nothing, n is written as -1 and
        ''' no stage lines follow.
        ''' </summary>
        Public Function ToString(ByVal DIV As String, ByVal MyVER As Double) As String
            Dim i, n As Integer
            If name = "" Then name = " " & vbCrLf
            Try
                n = IsActive.GetUpperBound(0)
            Catch ex As Exception
                n = -1
            End Try
            ToString = ToString & name & DIV & n & vbCrLf
            ToString = ToString & Me.Z & DIV & Me.X & DIV & Me.WallIndex & DIV & Me.IsPerm & vbCrLf
            If n >= 0 Then
                For i = 0 To n
                    ToString = ToString & Me.IsActive(i) & DIV & Me.M(i) & DIV & Me.IsFavorable(i) & vbCrLf
                Next i
            End If
        End Function
        ''' <summary>
        ''' Parses one record in the layout written by ToString, starting at character position n.
        ''' Because n is ByRef, the caller's cursor ends just past this record, ready for the next
        ''' one. Each field advances n by its length plus 1 for DIV or plus 2 for vbCrLf, so DIV is
        ''' assumed to be one character, and a name containing DIV would split early.
        ''' </summary>
        Public Sub FromString(ByRef ML As MomentLoad, ByRef e As String,
                  ByRef n As Integer, ByRef DIV As String, ByRef MyVER As Double, ByRef nST As Integer)
            'reads a moment load from a string
            Dim tempS As String
            Dim p As Integer
            Dim n1, i As Integer
            p = e.IndexOf(DIV, n)
            tempS = e.Substring(n, p - n)
            ML.name = tempS
            ' For example, with DIV "," and text "M1,3" followed by a line break from n=0: p=2,
            ' the name is "M1" and n becomes 3. The next read finds "3" and sets n to 6.
            n += tempS.Length + 1
            p = e.IndexOf(vbCrLf, n)
            tempS = e.Substring(n, p - n)
            n1 = CInt(tempS)
            n = n + tempS.Length + 2
            p = e.IndexOf(DIV, n)

            tempS = e.Substring(n, p - n)
            ML.Z = CDbl(tempS)
            n = n + tempS.Length + 1
            p = e.IndexOf(DIV, n)
            tempS = e.Substring(n, p - n)
            ML.X = CDbl(tempS)
            n = n + tempS.Length + 1
            p = e.IndexOf(DIV, n)
            tempS = e.Substring(n, p - n)
            ML.WallIndex = CInt(tempS)
            n = n + tempS.Length + 1
            p = e.IndexOf(vbCrLf, n)
            tempS = e.Substring(n, p - n)
            ML.IsPerm = CBool(tempS)
            n = n + tempS.Length + 2
            '*******************************************************
            If n1 >= 0 Then
                ReDim ML.M(n1)
                ReDim ML.IsActive(n1)
                ReDim ML.IsFavorable(n1)
                For i = 0 To n1
                    p = e.IndexOf(DIV, n)
                    tempS = e.Substring(n, p - n)
                    ML.IsActive(i) = CBool(tempS)
                    n = n + tempS.Length + 1
                    p = e.IndexOf(DIV, n)
                    tempS = e.Substring(n, p - n)
                    ML.M(i) = CDbl(tempS)
                    n = n + tempS.Length + 1
                    p = e.IndexOf(vbCrLf, n)
                    tempS = e.Substring(n, p - n)
                    ML.IsFavorable(i) = CBool(tempS)
                    n = n + tempS.Length + 2
                Next i
            Else
                ReDim ML.M(nST)
                ReDim ML.IsActive(nST)
                ReDim ML.IsFavorable(nST)
            End If
        End Sub
        ''' <summary>
        ''' Draws each load through its own Draw call with the graph's X and Y scales. An exception
        ''' from any load, including P being Nothing, stops drawing the rest without raising.
        ''' </summary>
        Public Sub DrawAll(ByRef g As Graphics, ByRef P() As MomentLoad, ByRef MyN As Integer,
                         ByRef MyG As GraphSetting, ByRef Xo As Double,
                         ByRef Zo As Double, ByRef MyI As MODprojectInfo.ProjectInformation,
                         ByRef SCLP As Double, ByRef MyF As Font)
            'draws all moment loads acting on a wall for construction stage N
            'SCLP=scale factor
            Dim i As Integer
            Try
                For i = 0 To P.GetUpperBound(0)
                    P(i).Draw(g, P(i), MyN, MyG.ScaleX, MyG.ScaleY, Xo, Zo, MyI, SCLP, MyF)
                Next i
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Returns 0 for an inactive stage, the default Double, and leaves tempEcho unchanged.
        ''' Otherwise it multiplies the stage moment by a partial factor picked from tempCase: F_LV
        ''' or F_LVfavor when IsPerm is False, F_LP or F_LPfavor when True. With
        ''' UseGlobalMultiplierInParatie the factor is divided by F_DriveEarth. For example, M=20,
        ''' factor 1.5 and F_DriveEarth 1.2 give 25. The echo text listing these choices is returned
        ''' through tempEcho.
        ''' </summary>
        Public Function FindMoment(ByRef MyN As Integer, ByRef tempCase As MOD_SoilCodes.SoilCodeCase, ByRef tempEcho As String)
            Dim tempL, Ml As Double
            Dim tempEch0 As String
            Ml = 1
            ' This function finds the moment corresponding to stage MyN
            If Me.IsActive(MyN) = False Then
                Return tempL
            Else
                tempL = Me.M(MyN) 'moment load value at stage MyN
            End If
            If Me.IsPerm = False Then
                tempEch0 = "* Moment Load " & Me.name & " M= " & Me.M(MyN) & " " & MODprojectInfo.GeneralInfo.UnitM & "/" & MODprojectInfo.GeneralInfo.UnitL & " is permanent "
                If Me.IsFavorable(MyN) = True Then
                    tempEch0 = tempEch0 & " favorable "
                    Ml = tempCase.F_LVfavor
                Else
                    tempEch0 = tempEch0 & " unfavorable "
                    Ml = tempCase.F_LV
                End If
            Else
                tempEch0 = "* Moment Load " & Me.name & " M= " & Me.M(MyN) & " " & MODprojectInfo.GeneralInfo.UnitM & "/" & MODprojectInfo.GeneralInfo.UnitL & " is temporary "
                If Me.IsFavorable(MyN) = True Then
                    tempEch0 = tempEch0 & " favorable "
                    Ml = tempCase.F_LPfavor
                Else
                    tempEch0 = tempEch0 & " unfavorable "
                    Ml = tempCase.F_LP
                End If
            End If

            tempEch0 = tempEch0 & ", load factor= " & Ml & vbCrLf
            If tempCase.UseGlobalMultiplierInParatie = True Then
                tempEch0 = tempEch0 & "* moment load standardized by " & tempCase.F_DriveEarth & vbCrLf
                Ml = Ml / tempCase.F_DriveEarth
            End If

            tempEcho = tempEch0
            tempL = tempL * Ml
            Return tempL
        End Function
        ''' <summary>
        ''' For an active stage, the result is FindMoment's echo followed by a line "load step
        ''' &lt;wall name&gt; &lt;Z&gt; 2 &lt;factored moment&gt;", where the wall name is looked up
        ''' in WEnames by WallIndex. For an inactive stage tempEch0 stays Nothing, which compares
        ''' equal to "", so the function returns Nothing.
        ''' </summary>
        Public Function Return_ParatieString(ByRef MyN As Integer,
                        ByRef WEnames() As String, ByRef tempCase As MOD_SoilCodes.SoilCodeCase) As String
            '*****************************************************
            'Returns the Paratie strings for this specific stage
            '****************************************************
            ' note: at the time of call, the calling procedure should have estabished
            ' if this stage has a section for wall points and it comes directly
            ' as the property of stage. Paratie puts all the wall data under it's parent wall. 
            ' it is the responslibility of the calling function to configure the elements
            '************************************************************************
            Dim Ml As Double
            Dim tempEch0 As String = Nothing

            'only an active moment load is written
            If Me.IsActive(MyN) = True Then
                'set load value for this stage 
                Ml = CDbl(FindMoment(MyN, tempCase, tempEch0))
                '***********************************
                Dim tempS As String = "load step " & WEnames(Me.WallIndex) & " " & Me.Z & " 2 " & Ml & vbCrLf
                tempEch0 = tempEch0 & tempS
            End If
            If tempEch0 <> "" Then Return_ParatieString = tempEch0
        End Function
        ''' <summary>
        ''' Shifts the load by DX horizontally and DZ vertically. The per-stage values are
        ''' unchanged.
        ''' </summary>
        Public Sub Move(ByVal DX As Double, ByVal DZ As Double)
            'moves the moment load from its position
            X += DX
            Z += DZ
        End Sub
        ''' <summary>
        ''' Scales positions by the length factor U.L and each stage moment by the force factor U.F.
        ''' When DoRound is set, it then rounds positions to U.rL decimals and moments to U.rM
        ''' decimals. It acts on the M argument rather than on Me.
        ''' </summary>
        Public Sub ModifyUnits(ByRef M As MomentLoad, ByRef U As ModMain.UnitConversion, ByRef DoRound As Boolean)
            Dim i As Integer
            M.X *= U.L
            M.Z *= U.L
            For i = 0 To M.M.GetUpperBound(0)
                M.M(i) *= U.F
            Next i
            If DoRound = True Then
                M.X = Math.Round(M.X, U.rL)
                M.Z = Math.Round(M.Z, U.rL)
                For i = 0 To M.M.GetUpperBound(0)
                    M.M(i) = Math.Round(M.M(i), U.rM)
                Next i
            End If
        End Sub
    End Class

End Module
