Module MOD_Surcharges

    ' 3-D loads that are not tied to one design section: uniform area surcharges (plan polygons),
    ' point loads, vehicles and surcharge grids. They are project-wide arrays, saved once in the
    ' project file after the design sections (file versions 8.075 .. 8.078).
    ' Every per-stage array (IsActive, Z, qZ, Pz, X/Y/Z/THETA of a vehicle) is indexed by stage;
    ' callers clamp the stage index to the last entry (Math.Min(MyN, IsActive.GetUpperBound(0))).

    Public UniformAreaSurcharges() As UniformAreaSurcharge
    Public PointLoads() As PointLoad
    Public Vehicles() As Vehicle
    Public SurchargeGrids() As SurchargeGrid

#Region "UNIFORM AREA SURCHARGE"
    ''' <summary>
    ''' A uniform vertical pressure qZ acting over a closed plan polygon (X(), Y()) at elevation Z.
    ''' </summary>
    Public Class UniformAreaSurcharge
        Implements ILoadRecord
        Public Name As String
        Public X() As Double 'plan polygon X coordinates
        Public Y() As Double 'plan polygon Y coordinates
        Public Z() As Double 'elevation of the load, per stage
        Public qZ() As Double 'vertical pressure (positive downwards), per stage
        Public IsActive() As Boolean
        Public IsPerm As Boolean 'permanent load, otherwise variable
        Public MyColor As Color = Color.Orange
        Public DetectPath As MOD_NewDrawingFunctions.DetectionPath

        ''' <summary>
        ''' A 5 × 5 square centred at (Xc, Yc), active from stage n1 on, with
        ''' the elevation of each stage taken from Zs (stages beyond Zs repeat its last value).
        ''' </summary>
        Public Sub New(ByVal n1 As Integer, ByVal nST As Integer, ByVal Xc As Double, ByVal Yc As Double, ByVal Zs() As Double, ByVal iPerm As Integer, ByVal q As Double, ByVal MyName As String)
            Dim i As Integer, nZ As Integer
            Name = MyName
            IsPerm = (iPerm <> 0)
            If nST < 0 Then nST = 0
            ReDim X(3) : ReDim Y(3)
            X(0) = Xc - 2.5 : Y(0) = Yc - 2.5
            X(1) = Xc + 2.5 : Y(1) = Yc - 2.5
            X(2) = Xc + 2.5 : Y(2) = Yc + 2.5
            X(3) = Xc - 2.5 : Y(3) = Yc + 2.5
            ReDim Z(nST) : ReDim qZ(nST) : ReDim IsActive(nST)
            Try : nZ = Zs.GetUpperBound(0) : Catch ex As Exception : nZ = -1 : End Try
            For i = 0 To nST
                If nZ >= 0 Then Z(i) = Zs(Math.Min(i, nZ))
                qZ(i) = q
                IsActive(i) = (i >= n1)
            Next
        End Sub

        ''' <summary>
        ''' Takes the outline clicked in plan (Xs, Ys) as the polygon. The load is sized to the
        ''' stages of DS, active from stage k on, placed on the ground surface at the polygon's mean
        ''' X, and carries the pressure q.
        ''' </summary>
        Public Sub GenerateFromPoints(ByRef DS As DesignSection, ByVal k As Integer, ByRef Xs() As Double, ByRef Ys() As Double, ByVal q As Double)
            Dim i As Integer, n As Integer, nST As Integer
            Dim Xm As Double
            n = Math.Min(Xs.GetUpperBound(0), Ys.GetUpperBound(0))
            ReDim X(n) : ReDim Y(n)
            For i = 0 To n
                X(i) = Xs(i) : Y(i) = Ys(i)
                Xm += Xs(i)
            Next
            Xm /= (n + 1)
            nST = DS.Stages.GetUpperBound(0)
            ReDim Z(nST) : ReDim qZ(nST) : ReDim IsActive(nST)
            For i = 0 To nST
                Z(i) = Y_Surface(i, Xm, DS.Stages(i), DS.MyWall(0))
                qZ(i) = q
                IsActive(i) = (i >= k)
            Next
        End Sub

        ''' <summary>
        ''' Record: Name, IsPerm, colour (ARGB), point count, stage count on one line; then one line
        ''' of X,Y pairs; then one line per stage with IsActive, Z, qZ.
        ''' </summary>
        Public Overloads Function ToString(ByVal DIVS As String) As String Implements ILoadRecord.ToString
            Dim S As String, i As Integer
            Dim nP As Integer = X.GetUpperBound(0)
            Dim nS As Integer = IsActive.GetUpperBound(0)
            S = Name & DIVS & IsPerm & DIVS & MyColor.ToArgb & DIVS & nP & DIVS & nS & vbCrLf
            For i = 0 To nP
                S = S & X(i) & DIVS & Y(i) & DIVS
            Next
            S = S & vbCrLf
            For i = 0 To nS
                S = S & IsActive(i) & DIVS & Z(i) & DIVS & qZ(i) & vbCrLf
            Next
            Return S
        End Function

        Public Sub FromString(ByRef n As Integer, ByRef e As String, ByVal MyVER As Double, ByVal DIVS As String) Implements ILoadRecord.FromString
            Dim F() As String, i As Integer, nP As Integer, nS As Integer
            F = ReadRecordLine(e, n, DIVS)
            Name = F(0)
            IsPerm = CBool(F(1))
            MyColor = Color.FromArgb(CInt(F(2)))
            nP = CInt(F(3))
            nS = CInt(F(4))
            ReDim X(nP) : ReDim Y(nP)
            F = ReadRecordLine(e, n, DIVS)
            For i = 0 To nP
                X(i) = CDbl(F(2 * i))
                Y(i) = CDbl(F(2 * i + 1))
            Next
            ReDim IsActive(nS) : ReDim Z(nS) : ReDim qZ(nS)
            For i = 0 To nS
                F = ReadRecordLine(e, n, DIVS)
                IsActive(i) = CBool(F(0))
                Z(i) = CDbl(F(1))
                qZ(i) = CDbl(F(2))
            Next
        End Sub
    End Class
#End Region

#Region "POINT LOAD"
    ''' <summary>
    ''' A vertical point load Pz (positive downwards) at plan point (X, Y) and elevation Z.
    ''' </summary>
    Public Class PointLoad
        Implements ILoadRecord
        Public Name As String
        Public X As Double
        Public Y As Double
        Public Z() As Double 'per stage
        Public Pz() As Double 'per stage
        Public IsActive() As Boolean
        Public IsPerm As Boolean
        Public DetectPath As MOD_NewDrawingFunctions.DetectionPath

        ''' <summary>Stage arrays sized 0..nST, all inactive and zero.</summary>
        Public Sub New(ByVal nST As Integer, ByVal MyName As String)
            If nST < 0 Then nST = 0
            Name = MyName
            ReDim Z(nST) : ReDim Pz(nST) : ReDim IsActive(nST)
        End Sub

        ''' <summary>
        ''' Record: Name, IsPerm, X, Y, stage count on one line; then one line per stage with
        ''' IsActive, Z, Pz.
        ''' </summary>
        Public Overloads Function ToString(ByVal DIVS As String) As String Implements ILoadRecord.ToString
            Dim S As String, i As Integer
            Dim nS As Integer = IsActive.GetUpperBound(0)
            S = Name & DIVS & IsPerm & DIVS & X & DIVS & Y & DIVS & nS & vbCrLf
            For i = 0 To nS
                S = S & IsActive(i) & DIVS & Z(i) & DIVS & Pz(i) & vbCrLf
            Next
            Return S
        End Function

        Public Sub FromString(ByRef n As Integer, ByRef e As String, ByVal MyVER As Double, ByVal DIVS As String) Implements ILoadRecord.FromString
            Dim F() As String, i As Integer, nS As Integer
            F = ReadRecordLine(e, n, DIVS)
            Name = F(0)
            IsPerm = CBool(F(1))
            X = CDbl(F(2))
            Y = CDbl(F(3))
            nS = CInt(F(4))
            ReDim IsActive(nS) : ReDim Z(nS) : ReDim Pz(nS)
            For i = 0 To nS
                F = ReadRecordLine(e, n, DIVS)
                IsActive(i) = CBool(F(0))
                Z(i) = CDbl(F(1))
                Pz(i) = CDbl(F(2))
            Next
        End Sub
    End Class
#End Region

#Region "VEHICLE"
    ''' <summary>
    ''' A vehicle standing at (X, Y, Z) of each stage, turned by THETA (degrees) in plan. The
    ''' reference point is the first axle at mid width; the body reaches Lstart ahead of it and Lend
    ''' behind the last axle. AxleOffset(i) is the distance of axle i behind the previous one
    ''' (axle 0 from the reference point), AxleWidth(i) the distance between its two wheels,
    ''' AxleLoad(i) its load (half per wheel). xA/yA/zA(axle, wheel 0/1, stage) hold the wheel
    ''' positions, refreshed by SetWheelCoordinates. Type: 0 tractor, 1 loader (Lfront long body
    ''' ahead of a tractor Ltract long).
    ''' </summary>
    Public Class Vehicle
        Implements ILoadRecord
        Public name As String
        Public Type As Integer
        Public Width As Double
        Public Height As Double
        Public Lstart As Double
        Public Lend As Double
        Public Lfront As Double
        Public Ltract As Double
        Public WheelDiameter As Double
        Public WheelThick As Double
        Public AxleOffset() As Double
        Public AxleWidth() As Double
        Public AxleLoad() As Double
        Public IsTandem() As Boolean
        Public X() As Double, Y() As Double, Z() As Double, THETA() As Double
        Public IsActive() As Boolean
        Public xA(,,) As Double, yA(,,) As Double, zA(,,) As Double
        Public DetectPath As MOD_NewDrawingFunctions.DetectionPath

        ''' <summary>
        ''' A two-axle truck (body 2.5 wide, axles 4 apart with 100 each, wheels 1 in diameter), at (Xc, Yc)
        ''' with the elevation of each stage from Zs, active from stage n1 on.
        ''' </summary>
        Public Sub New(ByVal n1 As Integer, ByVal nST As Integer, ByVal Xc As Double, ByVal Yc As Double, ByVal Zs() As Double, ByVal MyName As String)
            Dim i As Integer, nZ As Integer
            If nST < 0 Then nST = 0
            name = MyName
            Type = 0
            Width = 2.5 : Height = 3.0 : Lstart = 1.5 : Lend = 1.5 : Lfront = 2.0 : Ltract = 4.0
            WheelDiameter = 1.0 : WheelThick = 0.4
            ReDim AxleOffset(1) : ReDim AxleWidth(1) : ReDim AxleLoad(1) : ReDim IsTandem(1)
            AxleOffset(0) = 0 : AxleOffset(1) = 4.0
            For i = 0 To 1
                AxleWidth(i) = 2.0
                AxleLoad(i) = 100.0
            Next
            ReDim X(nST) : ReDim Y(nST) : ReDim Z(nST) : ReDim THETA(nST) : ReDim IsActive(nST)
            Try : nZ = Zs.GetUpperBound(0) : Catch ex As Exception : nZ = -1 : End Try
            For i = 0 To nST
                X(i) = Xc : Y(i) = Yc
                If nZ >= 0 Then Z(i) = Zs(Math.Min(i, nZ))
                IsActive(i) = (i >= n1)
            Next
            SetWheelCoordinates()
        End Sub

        ''' <summary>
        ''' Wheel j of axle i at stage k: (X ± AxleWidth/2, Y - sum of AxleOffset(0..i), Z), turned
        ''' by THETA about (X, Y).
        ''' </summary>
        Public Sub SetWheelCoordinates()
            Dim i As Integer, k As Integer, nA As Integer, nS As Integer
            Dim D As Double, rad As Double
            Dim px(1) As Double, py(1) As Double
            nA = AxleOffset.GetUpperBound(0)
            nS = IsActive.GetUpperBound(0)
            ReDim xA(nA, 1, nS) : ReDim yA(nA, 1, nS) : ReDim zA(nA, 1, nS)
            For k = 0 To nS
                D = 0
                rad = THETA(k) * Math.PI / 180.0#
                For i = 0 To nA
                    D += AxleOffset(i)
                    px(0) = X(k) + AxleWidth(i) * 0.5 : py(0) = Y(k) - D
                    px(1) = X(k) - AxleWidth(i) * 0.5 : py(1) = Y(k) - D
                    If rad <> 0 Then Rotate_CoordinatesMult(px, py, X(k), Y(k), rad)
                    xA(i, 0, k) = px(0) : yA(i, 0, k) = py(0) : zA(i, 0, k) = Z(k)
                    xA(i, 1, k) = px(1) : yA(i, 1, k) = py(1) : zA(i, 1, k) = Z(k)
                Next
            Next
        End Sub

        ''' <summary>
        ''' Record: name, Type, Width, Height, Lstart, Lend, Lfront, Ltract, WheelDiameter,
        ''' WheelThick, axle count, stage count; one line per axle (AxleOffset, AxleWidth, AxleLoad,
        ''' IsTandem); one line per stage (IsActive, X, Y, Z, THETA).
        ''' </summary>
        Public Overloads Function ToString(ByVal DIVS As String) As String Implements ILoadRecord.ToString
            Dim S As String, i As Integer
            Dim nA As Integer = AxleOffset.GetUpperBound(0)
            Dim nS As Integer = IsActive.GetUpperBound(0)
            S = name & DIVS & Type & DIVS & Width & DIVS & Height & DIVS & Lstart & DIVS & Lend & DIVS & Lfront & DIVS & Ltract & DIVS &
                WheelDiameter & DIVS & WheelThick & DIVS & nA & DIVS & nS & vbCrLf
            For i = 0 To nA
                S = S & AxleOffset(i) & DIVS & AxleWidth(i) & DIVS & AxleLoad(i) & DIVS & IsTandem(i) & vbCrLf
            Next
            For i = 0 To nS
                S = S & IsActive(i) & DIVS & X(i) & DIVS & Y(i) & DIVS & Z(i) & DIVS & THETA(i) & vbCrLf
            Next
            Return S
        End Function

        Public Sub FromString(ByRef n As Integer, ByRef e As String, ByVal MyVER As Double, ByVal DIVS As String) Implements ILoadRecord.FromString
            Dim F() As String, i As Integer, nA As Integer, nS As Integer
            F = ReadRecordLine(e, n, DIVS)
            name = F(0)
            Type = CInt(F(1))
            Width = CDbl(F(2)) : Height = CDbl(F(3))
            Lstart = CDbl(F(4)) : Lend = CDbl(F(5)) : Lfront = CDbl(F(6)) : Ltract = CDbl(F(7))
            WheelDiameter = CDbl(F(8)) : WheelThick = CDbl(F(9))
            nA = CInt(F(10)) : nS = CInt(F(11))
            ReDim AxleOffset(nA) : ReDim AxleWidth(nA) : ReDim AxleLoad(nA) : ReDim IsTandem(nA)
            For i = 0 To nA
                F = ReadRecordLine(e, n, DIVS)
                AxleOffset(i) = CDbl(F(0)) : AxleWidth(i) = CDbl(F(1)) : AxleLoad(i) = CDbl(F(2)) : IsTandem(i) = CBool(F(3))
            Next
            ReDim IsActive(nS) : ReDim X(nS) : ReDim Y(nS) : ReDim Z(nS) : ReDim THETA(nS)
            For i = 0 To nS
                F = ReadRecordLine(e, n, DIVS)
                IsActive(i) = CBool(F(0)) : X(i) = CDbl(F(1)) : Y(i) = CDbl(F(2)) : Z(i) = CDbl(F(3)) : THETA(i) = CDbl(F(4))
            Next
            SetWheelCoordinates()
        End Sub
    End Class
#End Region

#Region "SURCHARGE GRID"
    ''' <summary>
    ''' A plan grid of Nx × Ny points from (X, Y), spaced Dx, Dy, at elevation Z, where the
    ''' vertical surcharge stress is reported once a stage is calculated.
    ''' </summary>
    Public Class SurchargeGrid
        Implements ILoadRecord
        Public Name As String
        Public X As Double, Y As Double, Z As Double
        Public Nx As Integer, Ny As Integer
        Public Dx As Double, Dy As Double
        Public IsActive() As Boolean

        Public Sub New(ByVal n1 As Integer, ByVal nST As Integer, ByVal Zg As Double, ByVal Xg As Double, ByVal Yg As Double, ByVal MyNx As Integer, ByVal MyNy As Integer, ByVal MyDx As Double, ByVal MyDy As Double, ByVal MyName As String)
            Dim i As Integer
            If nST < 0 Then nST = 0
            Name = MyName
            X = Xg : Y = Yg : Z = Zg
            Nx = MyNx : Ny = MyNy : Dx = MyDx : Dy = MyDy
            ReDim IsActive(nST)
            For i = 0 To nST
                IsActive(i) = (i >= n1)
            Next
        End Sub

        ''' <summary>Record: Name, X, Y, Z, Nx, Ny, Dx, Dy, stage count; then the IsActive flags on one line.</summary>
        Public Overloads Function ToString(ByVal DIVS As String) As String Implements ILoadRecord.ToString
            Dim S As String, i As Integer
            Dim nS As Integer = IsActive.GetUpperBound(0)
            S = Name & DIVS & X & DIVS & Y & DIVS & Z & DIVS & Nx & DIVS & Ny & DIVS & Dx & DIVS & Dy & DIVS & nS & vbCrLf
            For i = 0 To nS
                S = S & IsActive(i) & DIVS
            Next
            S = S & vbCrLf
            Return S
        End Function

        Public Sub FromString(ByRef n As Integer, ByRef e As String, ByVal MyVER As Double, ByVal DIVS As String) Implements ILoadRecord.FromString
            Dim F() As String, i As Integer, nS As Integer
            F = ReadRecordLine(e, n, DIVS)
            Name = F(0)
            X = CDbl(F(1)) : Y = CDbl(F(2)) : Z = CDbl(F(3))
            Nx = CInt(F(4)) : Ny = CInt(F(5)) : Dx = CDbl(F(6)) : Dy = CDbl(F(7))
            nS = CInt(F(8))
            ReDim IsActive(nS)
            F = ReadRecordLine(e, n, DIVS)
            For i = 0 To nS
                IsActive(i) = CBool(F(i))
            Next
        End Sub
    End Class
#End Region

#Region "STRING READERS AND WRITERS"
    ''' <summary>
    ''' Reads the text from n up to the next CRLF, splits it at DIVS and moves n past the CRLF.
    ''' </summary>
    Friend Function ReadRecordLine(ByRef e As String, ByRef n As Integer, ByVal DIVS As String) As String()
        Dim Mypos As Integer
        Dim S As String
        Mypos = e.IndexOf(vbCrLf, n)
        S = e.Substring(n, Mypos - n)
        n = Mypos + 2
        Return S.Split(New String() {DIVS}, StringSplitOptions.None)
    End Function

    ''' <summary>Reads the upper-bound line that starts each list (-1 for an empty list).</summary>
    Private Function ReadUpperBound(ByRef e As String, ByRef n As Integer) As Integer
        Dim Mypos As Integer
        Dim S As String
        Mypos = e.IndexOf(vbCrLf, n)
        S = e.Substring(n, Mypos - n)
        n = Mypos + 2
        Return CInt(S)
    End Function

    ''' <summary>An item of the load lists: it writes and reads its own project-file record.</summary>
    Public Interface ILoadRecord
        Function ToString(ByVal DIVS As String) As String
        Sub FromString(ByRef n As Integer, ByRef e As String, ByVal MyVER As Double, ByVal DIVS As String)
    End Interface

    ' Every list starts with its upper bound on its own line (-1 when the array is Nothing),
    ' followed by the records, as the other project lists do (TimberLaggingToString).
    Friend Function LoadListToString(Of T As ILoadRecord)(ByRef L() As T, ByVal DIVS As String) As String
        Dim n, i As Integer
        Dim S As String = ""
        Try : n = L.GetUpperBound(0) : Catch ex As Exception : n = -1 : End Try
        S = S & n & vbCrLf
        For i = 0 To n
            S = S & L(i).ToString(DIVS)
        Next
        Return S
    End Function

    ''' <summary>Reads a list written by LoadListToString at n; Blank makes the item each record is read into.</summary>
    Friend Sub LoadListFromString(Of T As ILoadRecord)(ByRef e As String, ByRef n As Integer, ByRef L() As T, ByVal Blank As Func(Of T), ByVal MyVER As Double, ByVal DIVS As String)
        Dim NC, i As Integer
        NC = ReadUpperBound(e, n)
        If NC < 0 Then L = Nothing : Exit Sub
        ReDim L(NC)
        For i = 0 To NC
            L(i) = Blank()
            L(i).FromString(n, e, MyVER, DIVS)
        Next
    End Sub

    Public Function UniformAreaSurcharges_ToString(ByRef U() As UniformAreaSurcharge, ByVal DIVS As String) As String
        Return LoadListToString(U, DIVS)
    End Function

    Public Sub UniformAreaSurcharges_FromString(ByRef e As String, ByRef n As Integer, ByRef U() As UniformAreaSurcharge, ByVal DIVS As String, ByVal MyVER As Double)
        LoadListFromString(e, n, U, Function() New UniformAreaSurcharge(0, 0, 0, 0, Nothing, 0, 0, ""), MyVER, DIVS)
    End Sub

    Public Function PointLoads_ToString(ByRef P() As PointLoad, ByVal DIVS As String) As String
        Return LoadListToString(P, DIVS)
    End Function

    Public Sub PointLoads_FromString(ByRef e As String, ByRef n As Integer, ByRef P() As PointLoad, ByVal DIVS As String, ByVal MyVER As Double)
        LoadListFromString(e, n, P, Function() New PointLoad(0, ""), MyVER, DIVS)
    End Sub

    Public Function Vehicles_ToString(ByRef V() As Vehicle, ByVal DIVS As String) As String
        Return LoadListToString(V, DIVS)
    End Function

    Public Sub Vehicles_FromString(ByRef e As String, ByRef n As Integer, ByRef V() As Vehicle, ByVal DIVS As String, ByVal MyVER As Double)
        LoadListFromString(e, n, V, Function() New Vehicle(0, 0, 0, 0, Nothing, ""), MyVER, DIVS)
    End Sub

    Public Function SurchargeGrids_ToString(ByRef G() As SurchargeGrid, ByVal DIVS As String) As String
        Return LoadListToString(G, DIVS)
    End Function

    Public Sub SurchargeGrids_FromString(ByRef e As String, ByRef n As Integer, ByRef G() As SurchargeGrid, ByVal DIVS As String, ByVal MyVER As Double)
        LoadListFromString(e, n, G, Function() New SurchargeGrid(0, 0, 0, 0, 0, 0, 0, 0, 0, ""), MyVER, DIVS)
    End Sub
#End Region

#Region "ADD / DELETE"
    ''' <summary>Appends an area surcharge centred at (X, Y), active from stage MyN, with elevations Zs per stage.</summary>
    Public Sub UniformAreaSurcharge_Add(ByRef U() As UniformAreaSurcharge, ByVal MyN As Integer, ByRef Zs() As Double, ByVal X As Double, ByVal Y As Double)
        Dim n As Integer
        Try : n = U.GetUpperBound(0) + 1 : Catch ex As Exception : n = 0 : End Try
        ReDim Preserve U(n)
        U(n) = New UniformAreaSurcharge(MyN, Zs.GetUpperBound(0), X, Y, Zs, 0, 1.0, "Area load " & n)
    End Sub

    Public Sub PointLoad_Add(ByRef P() As PointLoad, ByVal MyN As Integer, ByRef Zs() As Double, ByVal X As Double, ByVal Y As Double)
        Dim n, i As Integer
        Try : n = P.GetUpperBound(0) + 1 : Catch ex As Exception : n = 0 : End Try
        ReDim Preserve P(n)
        P(n) = New PointLoad(Zs.GetUpperBound(0), "Point load " & n)
        P(n).X = X
        P(n).Y = Y
        For i = 0 To Zs.GetUpperBound(0)
            P(n).Z(i) = Zs(i)
            P(n).Pz(i) = 10.0
            P(n).IsActive(i) = (i >= MyN)
        Next
    End Sub

    Public Sub Vehicle_Add(ByRef V() As Vehicle, ByVal MyN As Integer, ByRef Zs() As Double, ByVal X As Double, ByVal Y As Double)
        Dim n As Integer
        Try : n = V.GetUpperBound(0) + 1 : Catch ex As Exception : n = 0 : End Try
        ReDim Preserve V(n)
        V(n) = New Vehicle(MyN, Zs.GetUpperBound(0), X, Y, Zs, "Vehicle " & n)
    End Sub

    Public Sub SurchargeGrid_Add(ByRef G() As SurchargeGrid, ByVal MyN As Integer, ByVal nST As Integer, ByVal Z As Double, ByVal X As Double, ByVal Y As Double, ByVal Nx As Integer, ByVal Ny As Integer, ByVal Dx As Double, ByVal Dy As Double)
        Dim n As Integer
        Try : n = G.GetUpperBound(0) + 1 : Catch ex As Exception : n = 0 : End Try
        ReDim Preserve G(n)
        G(n) = New SurchargeGrid(MyN, nST, Z, X, Y, Nx, Ny, Dx, Dy, "Surcharge grid " & n)
    End Sub

    ' Deleting the last item leaves the array Nothing, as the readers do for an empty list.
    Public Sub UniformAreaSurcharge_Delete(ByRef U() As UniformAreaSurcharge, ByVal i As Integer)
        Dim L As New List(Of UniformAreaSurcharge)(U)
        L.RemoveAt(i)
        If L.Count = 0 Then U = Nothing Else U = L.ToArray
    End Sub

    Public Sub PointLoad_Delete(ByRef P() As PointLoad, ByVal i As Integer)
        Dim L As New List(Of PointLoad)(P)
        L.RemoveAt(i)
        If L.Count = 0 Then P = Nothing Else P = L.ToArray
    End Sub

    Public Sub Vehicle_Delete(ByRef V() As Vehicle, ByVal i As Integer)
        Dim L As New List(Of Vehicle)(V)
        L.RemoveAt(i)
        If L.Count = 0 Then V = Nothing Else V = L.ToArray
    End Sub

    Public Sub SurchargeGrid_Delete(ByRef G() As SurchargeGrid, ByVal i As Integer)
        Dim L As New List(Of SurchargeGrid)(G)
        L.RemoveAt(i)
        If L.Count = 0 Then G = Nothing Else G = L.ToArray
    End Sub

    ''' <summary>
    ''' Exchanges the two end points of a strip surcharge (X and, for every stage, Z, qZ, qX), so
    ''' that a caller can keep X(0) &lt;= X(1).
    ''' </summary>
    Public Sub Swap_Surcharge_Points(ByRef S As Surcharge)
        Dim k As Integer, T As Double
        T = S.X(0) : S.X(0) = S.X(1) : S.X(1) = T
        For k = 0 To S.Z.GetUpperBound(1)
            T = S.Z(0, k) : S.Z(0, k) = S.Z(1, k) : S.Z(1, k) = T
            T = S.qZ(0, k) : S.qZ(0, k) = S.qZ(1, k) : S.qZ(1, k) = T
            T = S.qX(0, k) : S.qX(0, k) = S.qX(1, k) : S.qX(1, k) = T
        Next
    End Sub
#End Region

#Region "PRESSURES"
    ' The area load is split into cells (NDIV_AREA per side of its bounding box unless a cell size
    ' is given); each cell inside the polygon acts as a point load q·dA at its centre.
    Private Const NDIV_AREA As Integer = 20

    Private Function InsidePolygon(ByRef X() As Double, ByRef Y() As Double, ByVal px As Double, ByVal py As Double) As Boolean
        Dim i, j, n As Integer
        Dim c As Boolean = False
        n = X.GetUpperBound(0)
        j = n
        For i = 0 To n
            If ((Y(i) > py) <> (Y(j) > py)) AndAlso (px < (X(j) - X(i)) * (py - Y(i)) / (Y(j) - Y(i)) + X(i)) Then c = Not c
            j = i
        Next
        Return c
    End Function

    ' Cell centres (Xc, Yc) and cell area dA of the polygon of U, for cells of at most CellSize
    ' (0: bounding box / NDIV_AREA) and at least MinCells per side.
    Private Sub AreaCells(ByRef U As UniformAreaSurcharge, ByVal CellSize As Double, ByVal MinCells As Integer, ByRef Xc() As Double, ByRef Yc() As Double, ByRef dA As Double)
        Dim x1, x2, y1, y2, dx, dy, px, py As Double
        Dim nx, ny, i, j As Integer
        x1 = U.X.Min : x2 = U.X.Max : y1 = U.Y.Min : y2 = U.Y.Max
        If CellSize > 0 Then
            nx = CInt(Math.Ceiling((x2 - x1) / CellSize)) : ny = CInt(Math.Ceiling((y2 - y1) / CellSize))
        Else
            nx = NDIV_AREA : ny = NDIV_AREA
        End If
        nx = Math.Max(nx, Math.Max(MinCells, 1)) : ny = Math.Max(ny, Math.Max(MinCells, 1))
        dx = (x2 - x1) / nx : dy = (y2 - y1) / ny
        dA = dx * dy
        Dim LX As New List(Of Double), LY As New List(Of Double)
        For i = 0 To nx - 1
            px = x1 + (i + 0.5) * dx
            For j = 0 To ny - 1
                py = y1 + (j + 0.5) * dy
                If InsidePolygon(U.X, U.Y, px, py) Then LX.Add(px) : LY.Add(py)
            Next
        Next
        Xc = LX.ToArray : Yc = LY.ToArray
    End Sub

    ' Horizontal stress at (X, Y, Z) of a vertical point load P at (xL, yL, zL): Boussinesq on the
    ' ground surface, Mindlin when buried below it (as Footing_Sx does), nothing above the ground.
    Private Function PointSx(ByVal P As Double, ByVal xL As Double, ByVal yL As Double, ByVal zL As Double, ByVal zSurf As Double,
                             ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal v As Double, ByVal THETArad As Double) As Double
        If zL > zSurf Then Return 0
        If zL = zSurf Then Return Point_Load_Boussinesq_Sx_3D(P, xL, yL, zL, X, Y, Z, v, THETArad)
        Return Point_Load_Mindlin_Sx_3D(P, zSurf, xL, yL, zL, X, Y, Z, v, THETArad)
    End Function

    ' Adds to the wall node pressures QpresI/QpresJ of stage MyN the horizontal stress of vertical
    ' point loads (plan xL, yL, elevation zL, factored force P), pushing away from their side of
    ' the wall (S_Sign +1 for loads at or left of the wall), only toward the wall, and only where
    ' the soil springs on that side are active (as Calculate_Footing_Sx_Wall).
    Private Sub PointLoadsOnWall(ByVal MyN As Integer, ByRef xL() As Double, ByRef yL() As Double, ByRef zL() As Double, ByRef P() As Double,
                                 ByVal S_Sign As Double, ByRef ST As Stage, ByRef MyW As Wall, ByVal THETArad As Double)
        Dim i, j As Integer
        Dim qi, qj, s As Double
        Dim zSurf(xL.GetUpperBound(0)) As Double
        For j = 0 To xL.GetUpperBound(0)
            zSurf(j) = Y_Surface(MyN, xL(j), ST, MyW)
        Next
        For i = 0 To MyW.Nd
            qi = 0 : qj = 0
            For j = 0 To xL.GetUpperBound(0)
                If P(j) = 0 Then Continue For
                s = PointSx(P(j), xL(j), yL(j), zL(j), zSurf(j), MyW.X, MyW.Y, MyW.EL(i), MyW.nPoissonI(i), THETArad)
                If Not Double.IsNaN(s) Then qi += Math.Max(s, 0)
                If MyW.nPoissonI(i) <> MyW.nPoissonJ(i) Then
                    s = PointSx(P(j), xL(j), yL(j), zL(j), zSurf(j), MyW.X, MyW.Y, MyW.EL(i), MyW.nPoissonJ(i), THETArad)
                End If
                If Not Double.IsNaN(s) Then qj += Math.Max(s, 0)
            Next
            qi *= S_Sign : qj *= S_Sign
            ' As for footings: no load at the top end of the first node nor the bottom end of the last.
            If i = 0 Then qi = 0.0#
            If i = MyW.Nd Then qj = 0.0#
            If S_Sign = 1 Then
                If MyW.SpLI(i).IsActive(MyN) = False Then qi = 0.0#
                If MyW.SpLJ(i).IsActive(MyN) = False Then qj = 0.0#
            Else
                If MyW.SpRI(i).IsActive(MyN) = False Then qi = 0.0#
                If MyW.SpRJ(i).IsActive(MyN) = False Then qj = 0.0#
            End If
            MyW.QpresI(i, MyN) += qi
            MyW.QpresJ(i, MyN) += qj
        Next
    End Sub

    Private Sub AreaSurchargeOnWall(ByVal MyN As Integer, ByRef U As UniformAreaSurcharge, ByRef ST As Stage, ByRef MyW As Wall, ByVal THETArad As Double, ByVal LF As Double)
        Dim k As Integer = Math.Min(MyN, U.IsActive.GetUpperBound(0))
        If Not U.IsActive(k) Then Exit Sub
        If MyW.WallType = MOD_Wall.E_WallType.RT_Wall Then Exit Sub
        Dim Xc(), Yc(), dA As Double
        Dim i As Integer
        AreaCells(U, 0, NDIV_AREA, Xc, Yc, dA)
        If Xc.Length = 0 Then Exit Sub
        Dim n As Integer = Xc.GetUpperBound(0)
        Dim zL(n), P(n) As Double
        Dim Xm As Double = 0
        For i = 0 To n
            zL(i) = U.Z(k)
            P(i) = U.qZ(k) * dA * LF * ST.mElasticLoads
            Xm += Xc(i)
        Next
        Xm /= (n + 1)
        PointLoadsOnWall(MyN, Xc, Yc, zL, P, If(Xm <= MyW.X, 1.0, -1.0), ST, MyW, THETArad)
    End Sub

    ''' <summary>
    ''' Lateral pressure of area surcharge U on wall MyW for stage MyN, with its load factor from
    ''' the soil code / load combination (appended to EchoString and the scratch file).
    ''' </summary>
    Public Sub UniformSurcharge_PlaceToWall(ByRef MyN As Integer, ByRef U As UniformAreaSurcharge, ByRef ST As Stage, ByRef MyW As Wall, ByRef Windex As Integer,
                                            ByRef UnitSystem As Integer, ByRef tempUserCode As General_SoilCode, ByRef SoilCase1 As Integer, ByRef iU As Integer,
                                            ByRef DS As DesignSection, ByRef DR_Side As Integer, ByRef EchoString As String,
                                            ByVal UseStandardFactorB As Boolean, ByVal StandardFactor As Double)
        Dim k As Integer = Math.Min(MyN, U.IsActive.GetUpperBound(0))
        If Not U.IsActive(k) Then Exit Sub
        Dim Echo As String = ""
        Dim LF As Double = MOD_LoadCombinations.LoadFactor_UniformAreaSurcharge(MyN, U, iU, DS, MyW.X, tempUserCode, SoilCase1, Echo, DR_Side, UseStandardFactorB, StandardFactor)
        EchoString &= Echo
        MyScratch.WriteMSG("            " & Echo)
        MyScratch.WriteMSG("            Load Factor: LF= " & LF)
        AreaSurchargeOnWall(MyN, U, ST, MyW, DS.AngleFromY * Math.PI / 180.0#, LF)
    End Sub

    ''' <summary>Same, with the load factor given by the caller (a building's base slab), wall along Y.</summary>
    Public Sub UniformSurcharge_PlaceToWall(ByRef MyN As Integer, ByRef U As UniformAreaSurcharge, ByRef ST As Stage, ByRef MyW As Wall, ByVal UnitSystem As Integer, ByVal LF As Double)
        AreaSurchargeOnWall(MyN, U, ST, MyW, 0.0#, LF)
    End Sub

    ''' <summary>Lateral pressure of point load P on the wall for stage MyN.</summary>
    Public Sub PointLoad_PlaceToWall(ByRef MyN As Integer, ByRef P As PointLoad, ByRef ST As Stage, ByRef MyW As Wall, ByRef Windex As Integer,
                                     ByRef UnitSystem As Integer, ByRef tempUserCode As General_SoilCode, ByRef SoilCase1 As Integer,
                                     ByRef DS As DesignSection, ByRef DR_Side As Integer, ByRef EchoString As String, ByRef iP As Integer,
                                     ByVal UseStandardFactorB As Boolean, ByVal StandardFactor As Double)
        Dim k As Integer = Math.Min(MyN, P.IsActive.GetUpperBound(0))
        If Not P.IsActive(k) Then Exit Sub
        If MyW.WallType = MOD_Wall.E_WallType.RT_Wall Then Exit Sub
        Dim Echo As String = ""
        Dim LF As Double = MOD_LoadCombinations.LoadFactor_PointLoad(MyN, P, iP, DS, MyW.X, tempUserCode, SoilCase1, Echo, DR_Side, UseStandardFactorB, StandardFactor)
        EchoString &= Echo
        MyScratch.WriteMSG("            " & Echo)
        MyScratch.WriteMSG("            Load Factor: LF= " & LF)
        Dim xL() As Double = {P.X}, yL() As Double = {P.Y}, zL() As Double = {P.Z(k)}
        Dim F() As Double = {P.Pz(k) * LF * ST.mElasticLoads}
        PointLoadsOnWall(MyN, xL, yL, zL, F, If(P.X <= MyW.X, 1.0, -1.0), ST, MyW, DS.AngleFromY * Math.PI / 180.0#)
    End Sub

    ''' <summary>Lateral pressure of vehicle V on the wall for stage MyN: each wheel carries half its axle load.</summary>
    Public Sub Vehicle_PlaceQxToWall(ByRef MyN As Integer, ByRef V As Vehicle, ByRef ST As Stage, ByRef MyW As Wall, ByRef Windex As Integer,
                                     ByRef UnitSystem As Integer, ByRef tempUserCode As General_SoilCode, ByRef SoilCase1 As Integer,
                                     ByRef DS As DesignSection, ByRef DR_Side As Integer, ByRef EchoString As String, ByRef iV As Integer,
                                     ByVal UseStandardFactorB As Boolean, ByVal StandardFactor As Double)
        Dim k As Integer = Math.Min(MyN, V.IsActive.GetUpperBound(0))
        If Not V.IsActive(k) Then Exit Sub
        If MyW.WallType = MOD_Wall.E_WallType.RT_Wall Then Exit Sub
        Dim Echo As String = ""
        Dim LF As Double = MOD_LoadCombinations.LoadFactor_Vehicle(MyN, V, iV, DS, MyW.X, tempUserCode, SoilCase1, Echo, DR_Side, UseStandardFactorB, StandardFactor)
        EchoString &= Echo
        MyScratch.WriteMSG("            " & Echo)
        MyScratch.WriteMSG("            Load Factor: LF= " & LF)
        Dim nA As Integer = V.AxleOffset.GetUpperBound(0)
        Dim xL(2 * nA + 1), yL(2 * nA + 1), zL(2 * nA + 1), F(2 * nA + 1) As Double
        Dim i, j As Integer
        For i = 0 To nA
            For j = 0 To 1
                xL(2 * i + j) = V.xA(i, j, k)
                yL(2 * i + j) = V.yA(i, j, k)
                zL(2 * i + j) = V.zA(i, j, k)
                F(2 * i + j) = 0.5 * V.AxleLoad(i) * LF * ST.mElasticLoads
            Next
        Next
        PointLoadsOnWall(MyN, xL, yL, zL, F, If(V.X(k) <= MyW.X, 1.0, -1.0), ST, MyW, DS.AngleFromY * Math.PI / 180.0#)
    End Sub

    ''' <summary>
    ''' Adds to f(i) the vertical stress of area surcharge U (stage N) at the points (xT(i) plan X,
    ''' zT(i) plan Y, yT(i) elevation), with Poisson ratios zLoad(i), times LoadFactor. The area is
    ''' split into cells of size XA, at least ZA per side; a point's value never exceeds the
    ''' applied pressure.
    ''' </summary>
    Public Sub CALC_UniformAreaSurchargeQz(ByRef N As Integer, ByRef f() As Double, ByRef xT() As Double, ByRef zT() As Double, ByRef yT() As Double,
                                           ByRef zLoad() As Double, ByRef U As UniformAreaSurcharge, ByVal XA As Double, ByVal ZA As Double, ByRef LoadFactor As Double)
        Dim k As Integer = Math.Min(N, U.IsActive.GetUpperBound(0))
        If Not U.IsActive(k) Then Exit Sub
        Dim Xc(), Yc(), dA, P, s As Double
        Dim i, j As Integer
        AreaCells(U, XA, CInt(ZA), Xc, Yc, dA)
        P = U.qZ(k) * dA
        For i = 0 To f.GetUpperBound(0)
            s = 0
            For j = 0 To Xc.GetUpperBound(0)
                s += Point_Load_Boussinesq_Sz_3D(P, Xc(j), Yc(j), U.Z(k), xT(i), zT(i), yT(i), zLoad(i), 0.0#)
            Next
            If Math.Abs(s) > Math.Abs(U.qZ(k)) Then s = U.qZ(k)
            f(i) += s * LoadFactor
        Next
    End Sub

    ''' <summary>Adds to f(i) the vertical (Boussinesq) stress of point load U at stage N; same point layout.</summary>
    Public Sub CALC_PointLoadQz(ByRef N As Integer, ByRef f() As Double, ByRef xT() As Double, ByRef zT() As Double, ByRef yT() As Double,
                                ByRef zLoad() As Double, ByRef U As PointLoad, ByRef LoadFactor As Double)
        Dim k As Integer = Math.Min(N, U.IsActive.GetUpperBound(0))
        If Not U.IsActive(k) Then Exit Sub
        Dim i As Integer
        For i = 0 To f.GetUpperBound(0)
            f(i) += Point_Load_Boussinesq_Sz_3D(U.Pz(k), U.X, U.Y, U.Z(k), xT(i), zT(i), yT(i), zLoad(i), 0.0#) * LoadFactor
        Next
    End Sub
#End Region

#Region "DRAWING"
    ''' <summary>Section view: where the section at plan Y = Yint cuts area surcharge U, q-high boxes and the value.</summary>
    Public Sub UniformSurcharge_Draw(ByRef MyN As Integer, ByRef g As Graphics, ByRef U As UniformAreaSurcharge, ByVal Yint As Double, ByVal Xo As Integer, ByVal Zo As Integer,
                                     ByRef MyG As GraphSetting, ByRef MyI As ProjectInformation, ByVal SCLload As Double, ByRef MyFont As Font)
        Dim k As Integer = Math.Min(MyN, U.IsActive.GetUpperBound(0))
        If Not U.IsActive(k) Then Exit Sub
        Dim DP As New MOD_NewDrawingFunctions.DetectionPath(0, 2, 0, MyN)
        DP.GenerateFromUniformSurcharge(MyN, U, Yint, Xo, Zo, MyG, MyI, SCLload, DP)
        If DP.GRP.PointCount = 0 Then Exit Sub
        Using B As New SolidBrush(Color.FromArgb(90, U.MyColor)), P As New Pen(U.MyColor), TB As New SolidBrush(Color.Black)
            g.FillPath(B, DP.GRP)
            g.DrawPath(P, DP.GRP)
            Dim R As RectangleF = DP.GRP.GetBounds
            g.DrawString(U.Name & ": " & Math.Round(U.qZ(k), 3) & " " & MyI.UnitQ, MyFont, TB, R.Left, R.Top - MyFont.Height)
        End Using
    End Sub

    ''' <summary>Section view: the point loads whose plan Y lies within Ymin..Ymax, as arrows with their value.</summary>
    Public Sub Pointloads_Draw(ByRef g As Graphics, ByRef P() As PointLoad, ByRef MyN As Integer, ByVal Xo As Integer, ByVal Zo As Integer, ByRef MyG As GraphSetting,
                               ByRef MyI As ProjectInformation, ByVal SCLload As Double, ByVal Ymin As Double, ByVal Ymax As Double, ByRef MyFont As Font)
        Dim i, k As Integer
        If P Is Nothing Then Exit Sub
        Using Pn As New Pen(Color.Red, 2)
            For i = 0 To P.GetUpperBound(0)
                k = Math.Min(MyN, P(i).IsActive.GetUpperBound(0))
                If Not P(i).IsActive(k) Then Continue For
                Dim DP As New MOD_NewDrawingFunctions.DetectionPath(0, 0, i, MyN)
                DP.GenerateFromPointLoad2D(g, P(i), MyN, Xo, Zo, MyG, SCLload, Ymin, Ymax, DP)
                If DP.GRP.PointCount > 0 Then g.DrawPath(Pn, DP.GRP)
            Next
        End Using
    End Sub

    ''' <summary>Section view: the vehicles within Ymin..Ymax; vehicle iSel1 or iSel2 is highlighted (-1: none).</summary>
    Public Sub Vehicles_DrawSection(ByRef g As Graphics, ByRef MyN As Integer, ByRef V() As Vehicle, ByRef MyG As GraphSetting, ByVal Xo As Integer, ByVal Zo As Integer,
                                    ByVal iSel1 As Integer, ByVal iSel2 As Integer, ByRef MyI As ProjectInformation, ByVal Ymin As Double, ByVal Ymax As Double)
        Dim i, k As Integer
        If V Is Nothing Then Exit Sub
        For i = 0 To V.GetUpperBound(0)
            k = Math.Min(MyN, V(i).IsActive.GetUpperBound(0))
            If Not V(i).IsActive(k) Then Continue For
            Dim DP As New MOD_NewDrawingFunctions.DetectionPath(0, 1, i, MyN)
            DP.GenerateFromVehicle(g, V(i), MyN, MyG, Xo, Zo, MyI, DP, Ymin, Ymax)
            If DP.GRP.PointCount = 0 Then Continue For
            Using Pn As New Pen(If(i = iSel1 Or i = iSel2, Color.Red, Color.DarkSlateGray), 1.5F)
                g.DrawPath(Pn, DP.GRP)
            End Using
        Next
    End Sub

    ' Plan pixel of plan point (x, y), as the other plan drawings compute it.
    Private Function PlanPixel(ByVal x As Double, ByVal y As Double, ByRef MyG As GraphSetting, ByVal Xo As Integer, ByVal Yo As Integer) As Point
        Return New Point(CInt(Xo + (x - MyG.Xmin) * MyG.ScaleX), CInt(Yo + (MyG.Ymax - y) * MyG.ScaleY))
    End Function

    ''' <summary>
    ''' Plan view of area surcharge U: filled polygon when active at MyN, grey dashed outline when
    ''' not. These loads are given in plan coordinates (like footings and buildings), so the
    ''' section's rotation (Xc, Yc, THETArad) does not move them.
    ''' </summary>
    Public Sub UniformSurcharge_DrawPlan(ByRef g As Graphics, ByRef U As UniformAreaSurcharge, ByRef MyN As Integer, ByRef MyG As GraphSetting, ByVal Xo As Integer, ByVal Yo As Integer,
                                         ByVal Xc As Double, ByVal Yc As Double, ByVal THETArad As Double, ByRef MyI As ProjectInformation)
        Dim k As Integer = Math.Min(MyN, U.IsActive.GetUpperBound(0))
        Dim i As Integer
        Dim Pts(U.X.GetUpperBound(0)) As Point
        For i = 0 To U.X.GetUpperBound(0)
            Pts(i) = PlanPixel(U.X(i), U.Y(i), MyG, Xo, Yo)
        Next
        Using Pn As New Pen(U.MyColor), B As New SolidBrush(Color.FromArgb(90, U.MyColor)), TB As New SolidBrush(Color.Black), F As New Font("Verdana", 8)
            If U.IsActive(k) Then
                g.FillPolygon(B, Pts)
            Else
                Pn.Color = Color.Gray : Pn.DashStyle = Drawing2D.DashStyle.Dash
            End If
            g.DrawPolygon(Pn, Pts)
            g.DrawString(U.Name, F, TB, Pts(0).X, Pts(0).Y)
        End Using
    End Sub

    ''' <summary>Plan view of the point loads: a circled cross and the value at each, grey when inactive at MyN.</summary>
    Public Sub Pointloads_DrawPlan(ByRef MyN As Integer, ByRef P() As PointLoad, ByRef g As Graphics, ByRef MyG As GraphSetting, ByVal Xo As Integer, ByVal Yo As Integer,
                                   ByVal Xc As Double, ByVal Yc As Double, ByVal THETArad As Double, ByRef MyI As ProjectInformation)
        Dim i, k As Integer
        Dim Pt As Point
        If P Is Nothing Then Exit Sub
        Using Pn As New Pen(Color.Red, 2), TB As New SolidBrush(Color.Black), F As New Font("Verdana", 8)
            For i = 0 To P.GetUpperBound(0)
                k = Math.Min(MyN, P(i).IsActive.GetUpperBound(0))
                Pn.Color = If(P(i).IsActive(k), Color.Red, Color.Gray)
                Pt = PlanPixel(P(i).X, P(i).Y, MyG, Xo, Yo)
                g.DrawEllipse(Pn, Pt.X - 5, Pt.Y - 5, 10, 10)
                g.DrawLine(Pn, Pt.X - 5, Pt.Y, Pt.X + 5, Pt.Y)
                g.DrawLine(Pn, Pt.X, Pt.Y - 5, Pt.X, Pt.Y + 5)
                g.DrawString(P(i).Name & ": " & Math.Round(P(i).Pz(k), 3) & " " & MyI.UnitF, F, TB, Pt.X + 6, Pt.Y + 6)
            Next
        End Using
    End Sub

    ''' <summary>Plan view of the vehicles: body footprint and wheels, turned by THETA.</summary>
    Public Sub DrawPlan_Vehicles(ByRef g As Graphics, ByRef V() As Vehicle, ByRef MyN As Integer, ByRef MyG As GraphSetting, ByVal Xo As Integer, ByVal Yo As Integer,
                                 ByVal Xc As Double, ByVal Yc As Double, ByRef MyI As ProjectInformation)
        Dim i, k, a, j As Integer
        Dim D, L, rad As Double
        If V Is Nothing Then Exit Sub
        For i = 0 To V.GetUpperBound(0)
            k = Math.Min(MyN, V(i).IsActive.GetUpperBound(0))
            D = 0
            For a = 0 To V(i).AxleOffset.GetUpperBound(0)
                D += V(i).AxleOffset(a)
            Next
            ' Body: from Lstart ahead of the reference point to Lend behind the last axle.
            L = V(i).Lstart + D + V(i).Lend
            rad = V(i).THETA(k) * Math.PI / 180.0#
            Dim px() As Double = {V(i).X(k)}, py() As Double = {V(i).Y(k) + V(i).Lstart - L / 2}
            If rad <> 0 Then Rotate_CoordinatesMult(px, py, V(i).X(k), V(i).Y(k), rad)
            Using Pn As New Pen(If(V(i).IsActive(k), Color.DarkSlateGray, Color.LightGray)), B As New SolidBrush(Color.FromArgb(60, Color.SlateGray)), WB As New SolidBrush(Color.Black)
                DrawPlan_Rect(g, V(i).Width, L, px(0), py(0), rad, MyG, Xo, Yo, Pn, B)
                For a = 0 To V(i).AxleOffset.GetUpperBound(0)
                    For j = 0 To 1
                        DrawPlan_Rect(g, V(i).WheelThick, V(i).WheelDiameter, V(i).xA(a, j, k), V(i).yA(a, j, k), rad, MyG, Xo, Yo, Pn, WB)
                    Next
                Next
            End Using
        Next
    End Sub

    ''' <summary>Plan view of the surcharge grids active at stage MyN: their points and name.</summary>
    Public Sub Draw_SurchargeGrids(ByRef g As Graphics, ByVal iDS As Integer, ByRef SG() As SurchargeGrid, ByRef MyN As Integer, ByRef MyG As GraphSetting,
                                   ByRef MyI As ProjectInformation, ByVal Xo As Integer, ByVal Yo As Integer)
        Dim i, k, ix, iy As Integer
        Dim Pt As Point
        If SG Is Nothing Then Exit Sub
        Using Pn As New Pen(Color.Blue), TB As New SolidBrush(Color.Blue), F As New Font("Verdana", 8)
            For i = 0 To SG.GetUpperBound(0)
                k = Math.Min(MyN, SG(i).IsActive.GetUpperBound(0))
                If Not SG(i).IsActive(k) Then Continue For
                For ix = 0 To SG(i).Nx
                    For iy = 0 To SG(i).Ny
                        Pt = PlanPixel(SG(i).X + ix * SG(i).Dx, SG(i).Y + iy * SG(i).Dy, MyG, Xo, Yo)
                        g.DrawLine(Pn, Pt.X - 2, Pt.Y, Pt.X + 2, Pt.Y)
                        g.DrawLine(Pn, Pt.X, Pt.Y - 2, Pt.X, Pt.Y + 2)
                    Next
                Next
                Pt = PlanPixel(SG(i).X, SG(i).Y, MyG, Xo, Yo)
                g.DrawString(SG(i).Name, F, TB, Pt.X, Pt.Y + 4)
            Next
        End Using
    End Sub
#End Region

End Module
