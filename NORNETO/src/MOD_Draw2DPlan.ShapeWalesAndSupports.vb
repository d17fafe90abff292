Option Strict Off
Option Explicit On

Imports NORNETO.MOD_Diaphragms
Imports System.Math
Imports NORNETO.MOD_BASE_fs
Imports NORNETO.MOD_PropertySummaryTables

Partial Module MOD_Draw2DPlan

#Region "Declarations"

    ''' <summary>
    ''' STRUCTURE PER INDIVIDUAL ANCHOR
    ''' </summary>
    Structure Anchor3D
        Dim Name As String          'ANCHOR NAME
        Dim UseWale1 As Boolean     'FLAG IF ATTACH POINT IS AT THE WALE INTERSECTION OR CENTERED in Z AT PREVALENT CONTINUOUS WALE DIRECTION AT SECTION X:CURRENT WALE DIRECTION AXIS
        Dim N1 As Integer           'Numero Progressivo primo sopporto presente sulla parete
        Dim WS_Index1 As Integer    'WALE SECTION INDEX AT SEC_2D / JOINT1 IS CONSIDERED THE ONE WITHOUT THE ANCHOR
        Dim Xoff1 As Double         'OFFSET (IN m) DAL PIANO CONTENENTE LA PARETE LATO CLASSI
        Dim Xoff2 As Double         'OFFSET (IN m) DAL PIANO CONTENENTE LA PARETE LATO SCAVO
        Dim AutoAngle As Boolean    'ANGLE IS PERPENDICULAR TO WALL DIRECTIONAL VECTOR
        Dim AutoGEN As Boolean      'PTONE AUTOGENERATO O MISTO
        Dim UseNode2 As Boolean     'TRUE SE L'ELEMENTO EQUIVALENTE NEL FEM MODEL VIENE APPOGGIATO SUL SECONDO JOUNT
        Dim N2 As Integer           'Numero Progressivo secondo sopporto presente sulla parete
        Dim Lfree As Double         'LUNGHEZZE FREE
        Dim Lfix As Double          'LUNGHEZZE FIX
        Dim angleZ As Double        'ANGOLO TRA PONTEL E ORIZZONTALE
        Dim angleB As Double        'ANGOLO AZIMUTH PARETE - PONTEL ON PLAN XY
        Dim TB_Index As Integer     'INDICE DI RIFERIMENTO AGLI SPESSORI LISTED IN " SIMULATION_DATA.SP(Nsp)"
        Dim WS_Index2 As Integer    'WALE SECTION INDEX AT SEC_2D / JOINT2 SUBSTITUITS JOINT1 IF AUTOGEN ANCHOR WITH N2 NODE USED
        Dim UseWale2 As Boolean     'FLAG IF ATTACH POINT IS AT THE WALE INTERSECTION OR CENTERED in Z AT PREVALENT CONTINUOUS WALE DIRECTION AT SECTION X:CURRENT WALE DIRECTION AXIS (JOINT 2 DATA)
        Public UserActive As Boolean 'FLAG DI INPUT ACTIVE IMMESSO DA UTENTE
        ''' <summary>
        ''' Indexed by construction stage. The generators size it to upper bound nAct + MyN0 and set
        ''' the first MyN0 flags to False.
        ''' </summary>
        Public IsActive() As Boolean  'IT MAKES THE INPUT ACTIVE/INACTIVE IN THE RESPECTIVE CONSTRUCTION STAGE: " SIM.nStages - 1(spessore_stage)"

    End Structure

    ''' <summary>
    ''' STRUCTURE PER INDIVIDUAL NODE
    ''' </summary>
    Structure NODE
        Dim Name As String
        Dim Index As Integer
        Dim X As Double
        Dim Y As Double
        Dim Z As Double
        Dim IsSurface As Boolean    'TRUE IF THE NODE LIES ON SURFACE

    End Structure

    ''' <summary>
    ''' STRUCTURA CONTENENTE LE VARIABILI DI UN NODO (TUTTE LE STAGE DI CALCOLO)
    ''' </summary>
    Structure NODE_VAR
        Dim Name As String
        Dim X As Double
        Dim Y As Double
        Dim Z() As Double
    End Structure

#End Region

#Region "Methods"


    ''' <summary>
    ''' Generates the wales of a rectangular shape
    ''' and the struts between its opposite walls
    ''' </summary>
    Public Sub Gen3D_RectShapeWalesAndStruts(ByRef NN() As NODE, ByRef NV() As NODE_VAR, ByRef WP As WallPerimeter, ByRef WLS() As WaleSegment, ByRef iWL1 As Integer, ByRef iWaleSection As Integer,
                                             ByRef STR3D() As Strut3D, ByRef MyN0 As Integer, ByRef nST As Integer,
                                             ByRef Z As Double, ByRef iSP As Integer, ByRef iWP As Integer,
                                             ByRef Xoff As Double, ByRef Space As Double, ByRef IsActive() As Boolean,
                                             ByRef NameChar As String)
        'FUNZIONE CHE GENERA LE RECTANGULAR SHAPE WALE SECTION E STRUTS3D

        'DICHIARAZIONI VARIABILI FUNZIONE PER STRUTTURE
        Dim j As Integer
        Dim ii As Integer
        Dim ST3D As Integer             'INDICE DEL PUNTO SUL WALE OPPOSTO
        Dim NLast As Integer            'PRIMO WALE SEGMENT GENERATO PER QUESTA PARETE
        Dim MAXWL As Integer            'NUMERO MASSIMO DI SEGMENTI DI CUI E' COMPOSTA LA PARETE
        Dim NLastWL As Integer          'NUMERO DI SEGMENTI DI CUI E' COMPOSTA LA PARETE
        Dim NstrutSx As Integer         'ULTIMO INDICE DELLE STRUTTURE
        Dim nAct As Integer             'ULTIMO INDICE DEGLI STAGE ATTIVI IN INPUT
        Dim CUTsect1 As Integer
        Dim CUTsect2 As Integer
        ' Starts at -1 so the first strut is named NameChar & "0". It keeps counting across all
        ' four groups, so names within one call do not repeat.
        Dim SegI As Integer = -1        'variable used in str3d.name definiton
        Dim nLrec As Integer            'INDICE DEL WALE SEGMENT ESAMINATO

        Dim XG1store() As Double        'OFFSET DEI PUNTI SUL PRIMO WALE GENERATO
        Dim XG2store() As Double        'OFFSET DEI PUNTI SUL SECONDO WALE GENERATO
        Dim XG3store() As Double        'OFFSET DEI PUNTI SUL TERZO WALE GENERATO
        Dim XG4store() As Double        'OFFSET DEI PUNTI SUL QUARTO WALE GENERATO
        Dim NLPTS1 As Boolean           'TRUE SE SUL PRIMO WALE CI SONO PUNTI
        Dim NLPTS2 As Boolean           'TRUE SE SUL SECONDO WALE CI SONO PUNTI
        Dim NLPTS3 As Boolean           'TRUE SE SUL TERZO WALE CI SONO PUNTI
        Dim NLPTS4 As Boolean           'TRUE SE SUL QUARTO WALE CI SONO PUNTI
        Dim Ng1Last As Integer          'ULTIMO INDICE DI XG1store()
        Dim Ng2Last As Integer          'ULTIMO INDICE DI XG2store()
        Dim Ng3Last As Integer          'ULTIMO INDICE DI XG3store()
        Dim Ng4Last As Integer          'ULTIMO INDICE DI XG4store()

        'FINE DICHIARAZIONES

        '###############################################################################################

        MAXWL = WP.SEGS.GetUpperBound(0)
        ' nAct is the last input stage index. Each support's flag for input stage ii is stored at
        ' ii + MyN0.
        nAct = IsActive.GetUpperBound(0)

        'QUI SI CALCOLANO I WALE SEGMENTS
        Try
            ' A Nothing array throws on GetUpperBound; -1 then skips the trimming below.
            NLastWL = WLS.GetUpperBound(0)
        Catch ex As Exception
            NLastWL = -1
        End Try
        ' When iWL1 lies below the current upper bound, every segment from index iWL1 on is
        ' dropped before regenerating. iWL1 = 0 empties the array. With a single existing segment
        ' nothing is dropped.
        If iWL1 < NLastWL And NLastWL > 0 Then
            If iWL1 > 0 Then
                ReDim Preserve WLS(iWL1 - 1)  'CI LEVO L'ULTIMO SEGMENTO
            ElseIf iWL1 = 0 Then
                WLS = Nothing
            End If
        End If
        Try
            ' A Nothing array counts as zero existing segments, so generation starts at index 0.
            NLast = WLS.GetUpperBound(0) + 1
        Catch ex As System.Exception
            NLast = 0
        End Try

        ' Appends this wall's segments after index NLast - 1. The rectangular case then reads four
        ' of them, NLast to NLast + 3, in the order first to fourth wale.
        Call Gen3D_FullWalesForWall(WP, WLS, Z, iWaleSection, iWP, iSP, nST, MyN0, IsActive, NameChar & "_")

        '------------------------ /////////////////////////////////////////////////// ------------------------

        'OFFSET DEI PUNTI SUI QUATTRO WALE GENERATI
        nLrec = NLast
        NLPTS1 = Gen3D_DetermineOffsetPointsAlongWale(WLS(nLrec), NN, NV, Xoff, Space, XG1store)

        nLrec = nLrec + 1
        NLPTS2 = Gen3D_DetermineOffsetPointsAlongWale(WLS(nLrec), NN, NV, Xoff, Space, XG2store)

        nLrec = nLrec + 1
        NLPTS3 = Gen3D_DetermineOffsetPointsAlongWale(WLS(nLrec), NN, NV, Xoff, Space, XG3store)

        nLrec = nLrec + 1
        NLPTS4 = Gen3D_DetermineOffsetPointsAlongWale(WLS(nLrec), NN, NV, Xoff, Space, XG4store)

        ' Ng1Last..Ng4Last stay 0 when a wale has no points, so an empty wale and a one-point wale
        ' look alike here. The equal-count branch below needs Ng1Last >= 1, i.e. at least two
        ' points per side.
        If NLPTS1 = True Then
            Ng1Last = XG1store.GetUpperBound(0)
        End If
        If NLPTS2 = True Then
            Ng2Last = XG2store.GetUpperBound(0)
        End If
        If NLPTS3 = True Then
            Ng3Last = XG3store.GetUpperBound(0)
        End If
        If NLPTS4 = True Then
            Ng4Last = XG4store.GetUpperBound(0)
        End If

        Try
            ' New struts are appended after those already in STR3D. An empty array gives -1, so
            ' the first new strut is index 0.
            NstrutSx = STR3D.GetUpperBound(0)
        Catch ex As Exception
            NstrutSx = -1
        End Try

        '################################################################

        If Ng1Last = Ng2Last And Ng1Last >= 1 Then
            'STESSO NUMERO DI PUNTI SUI DUE LATI
            CUTsect1 = Ng1Last / 2 - 0.01

            '##############################################################################
            'PRIMO WALE -> QUARTO WALE
            '##############################################################################
            ST3D = Ng1Last
            ' CUTsect1 is a Double converted to Integer, and that conversion rounds halves to
            ' even. Subtracting 0.01 makes every half round down, so CUTsect1 equals Ng1Last \ 2.
            ' Example: Ng1Last = 3 gives 1.49, so 1 (1.5 alone would give 2); Ng1Last = 4 gives
            ' 1.99, so 2.
            For j = 0 To CUTsect1

                NstrutSx = NstrutSx + 1
                SegI = SegI + 1
                ' Points on the first wale counted from its start meet the fourth wale counted
                ' from its end. With Ng1Last = 4, j = 0, 1, 2 pairs with 4, 3, 2. XG4store is read
                ' up to index Ng1Last, so the fourth wale must carry at least as many points as
                ' the first.
                ST3D = Ng1Last - j
                ' Grows the array by one entry per strut; Preserve keeps the struts already
                ' defined.
                ReDim Preserve STR3D(NstrutSx)

                ' The last argument is the upper bound of the strut's IsActive, which leaves MyN0
                ' leading slots before the input stages. Example: MyN0 = 2 and nAct = 3 give slots
                ' 0..5, and input stage 0 lands in slot 2.
                Call Define_Strut3D(STR3D(NstrutSx), NameChar & SegI, XG1store(j), XG4store(ST3D), True, True, NLast, NLast + 3, iSP, WLS(NLast).N1,
                                    WLS(NLast + 3).N1, Space, nAct + MyN0)

                For ii = 0 To nAct
                    STR3D(NstrutSx).IsActive(ii + MyN0) = IsActive(ii)
                Next

                If MyN0 > 0 Then
                    For ii = 0 To MyN0 - 1
                        Struts3D(NstrutSx).IsActive(ii) = False
                    Next
                End If
            Next

            '##############################################################################
            'PRIMO WALE -> SECONDO WALE
            '##############################################################################
            ST3D = -1
            ' Walks the first wale back from its last point to Ng1Last - CUTsect1 while the second
            ' wale counts up from 0. With Ng1Last = 4, index 2 of the first wale is reached by
            ' this loop and the one above. With Ng1Last = 5 the loops cover 0..2 and 5..3 and do
            ' not overlap.
            For j = Ng1Last To Ng1Last - CUTsect1 Step -1

                NstrutSx = NstrutSx + 1
                SegI = SegI + 1
                ST3D = ST3D + 1
                ReDim Preserve STR3D(NstrutSx)

                Call Define_Strut3D(STR3D(NstrutSx), NameChar & SegI, XG1store(j), XG2store(ST3D), True, True, NLast, NLast + 1, iSP, WLS(NLast).N1,
                                    WLS(NLast + 1).N1, Space, nAct + MyN0)

                For ii = 0 To nAct
                    STR3D(NstrutSx).IsActive(ii + MyN0) = IsActive(ii)
                Next

                If MyN0 > 0 Then
                    For ii = 0 To MyN0 - 1
                        Struts3D(NstrutSx).IsActive(ii) = False
                    Next
                End If
            Next

            '##############################################################################
            'TERZO WALE -> SECONDO WALE
            '##############################################################################
            For j = 0 To CUTsect1

                NstrutSx = NstrutSx + 1
                SegI = SegI + 1
                ST3D = Ng1Last - j
                ReDim Preserve STR3D(NstrutSx)

                Call Define_Strut3D(STR3D(NstrutSx), NameChar & SegI, XG3store(j), XG2store(ST3D), True, True, NLast + 2, NLast + 1, iSP, WLS(NLast + 2).N1, WLS(NLast + 1).N1, Space, nAct + MyN0)

                For ii = 0 To nAct
                    STR3D(NstrutSx).IsActive(ii + MyN0) = IsActive(ii)
                Next

                If MyN0 > 0 Then
                    For ii = 0 To MyN0 - 1
                        Struts3D(NstrutSx).IsActive(ii) = False
                    Next
                End If
            Next

            '##############################################################################
            'TERZO WALE -> QUARTO WALE
            '##############################################################################
            ST3D = -1
            For j = Ng1Last To Ng1Last - CUTsect1 Step -1

                NstrutSx = NstrutSx + 1
                SegI = SegI + 1
                ST3D = Ng1Last - j
                ReDim Preserve STR3D(NstrutSx)

                Call Define_Strut3D(STR3D(NstrutSx), NameChar & SegI, XG3store(j), XG4store(ST3D), True, True, NLast + 2, NLast + 3, iSP, WLS(NLast + 2).N1, WLS(NLast + 3).N1, Space, nAct + MyN0)

                For ii = 0 To nAct
                    STR3D(NstrutSx).IsActive(ii + MyN0) = IsActive(ii)
                Next

                If MyN0 > 0 Then
                    For ii = 0 To MyN0 - 1
                        Struts3D(NstrutSx).IsActive(ii) = False
                    Next
                End If
            Next
        Else
            ' Equal counts with fewer than two points per side fall through both branches and
            ' create no struts.
            If Ng1Last <> Ng2Last Then

                'THE LEFT AND RIGHT SIDE HAVE DIFFERENT NUMBERS OF STRUTS USED

                CUTsect1 = Ng1Last / 2 - 0.01
                ' With unequal sides both halves are cut to the smaller one, so the corner groups
                ' stay within the shorter wale's points. Example: Ng1Last = 6 and Ng2Last = 2 give
                ' 3 and 1, and both become 1.
                CUTsect2 = Ng2Last / 2 - 0.01

                CUTsect2 = Min(CUTsect1, CUTsect2)                         'qui mi prendo il minimo
                CUTsect1 = CUTsect2

                If CUTsect1 < 0 OrElse Not (NLPTS1 And NLPTS2 And NLPTS3 And NLPTS4) Then
                    CUTsect1 = -1
                Else
                    '##############################################################################
                    'PRIMO WALE -> QUARTO WALE
                    '##############################################################################
                    ST3D = Ng1Last
                    For j = 0 To CUTsect1

                        NstrutSx = NstrutSx + 1
                        SegI = SegI + 1
                        ST3D = j
                        ReDim Preserve STR3D(NstrutSx)

                        Call Define_Strut3D(STR3D(NstrutSx), NameChar & SegI, XG1store(j), XG4store(ST3D), True, True, NLast, NLast + 3, iSP, WLS(NLast).N1,
                                            WLS(NLast + 3).N2, Space, nAct + MyN0)

                        For ii = 0 To nAct
                            STR3D(NstrutSx).IsActive(ii + MyN0) = IsActive(ii)
                        Next

                        If MyN0 > 0 Then
                            For ii = 0 To MyN0 - 1
                                Struts3D(NstrutSx).IsActive(ii) = False
                            Next
                        End If
                    Next

                    '##############################################################################
                    'PRIMO WALE -> SECONDO WALE
                    '##############################################################################
                    ST3D = -1
                    For j = 0 To CUTsect1

                        NstrutSx = NstrutSx + 1
                        SegI = SegI + 1
                        ST3D = j
                        ReDim Preserve STR3D(NstrutSx)

                        Call Define_Strut3D(STR3D(NstrutSx), NameChar & SegI, XG1store(j), XG2store(ST3D), True, True, NLast, NLast + 1, iSP, WLS(NLast).N2,
                                            WLS(NLast + 1).N1, Space, nAct + MyN0)

                        For ii = 0 To nAct
                            STR3D(NstrutSx).IsActive(ii + MyN0) = IsActive(ii)
                        Next

                        If MyN0 > 0 Then
                            For ii = 0 To MyN0 - 1
                                Struts3D(NstrutSx).IsActive(ii) = False
                            Next
                        End If
                    Next

                    '###################################################################################################
                    'TERZO WALE -> SECONDO WALE
                    '###################################################################################################
                    For j = 0 To CUTsect1

                        NstrutSx = NstrutSx + 1
                        SegI = SegI + 1
                        ST3D = j
                        ReDim Preserve STR3D(NstrutSx)

                        Call Define_Strut3D(STR3D(NstrutSx), NameChar & SegI, XG3store(j), XG2store(ST3D), True, True, NLast + 2, NLast + 1, iSP, WLS(NLast + 2).N1, WLS(NLast + 1).N2, Space, nAct + MyN0)

                        For ii = 0 To nAct
                            STR3D(NstrutSx).IsActive(ii + MyN0) = IsActive(ii)
                        Next

                        If MyN0 > 0 Then
                            For ii = 0 To MyN0 - 1
                                Struts3D(NstrutSx).IsActive(ii) = False
                            Next
                        End If
                    Next

                    '##############################################################################
                    'TERZO WALE -> QUARTO WALE
                    '##############################################################################
                    ST3D = CUTsect1 + 1
                    For j = 0 To CUTsect1

                        NstrutSx = NstrutSx + 1
                        SegI = SegI + 1
                        ST3D = j
                        ReDim Preserve STR3D(NstrutSx)

                        Call Define_Strut3D(STR3D(NstrutSx), NameChar & SegI, XG3store(j), XG4store(ST3D), True, True, NLast + 2, NLast + 3, iSP, WLS(NLast + 2).N2, WLS(NLast + 3).N1, Space, nAct + MyN0)

                        For ii = 0 To nAct
                            STR3D(NstrutSx).IsActive(ii + MyN0) = IsActive(ii)
                        Next

                        If MyN0 > 0 Then
                            For ii = 0 To MyN0 - 1
                                Struts3D(NstrutSx).IsActive(ii) = False
                            Next
                        End If
                    Next
                End If

                '###################################################################################################
                'PUNTONI TRA I LATI OPPOSTI NELLA PARTE CENTRALE
                '###################################################################################################
                If Ng1Last > Ng2Last Then
                    ' Points on the first wale beyond the corner groups get a strut straight
                    ' across to the third wale, with the same offset at both ends. Example:
                    ' Ng1Last = 6 and CUTsect1 = 1 give j = 2..4.
                    For j = CUTsect1 + 1 To Ng1Last - CUTsect1 - 1

                        NstrutSx = NstrutSx + 1
                        SegI = SegI + 1
                        ReDim Preserve STR3D(NstrutSx)

                        Call Define_Strut3D(STR3D(NstrutSx), NameChar & SegI, XG1store(j), XG1store(j), True, True, NLast, NLast + 2, iSP, WLS(NLast).N1, WLS(NLast + 2).N2, Space, nAct + MyN0)

                        For ii = 0 To nAct
                            STR3D(NstrutSx).IsActive(ii + MyN0) = IsActive(ii)
                        Next

                        If MyN0 > 0 Then
                            For ii = 0 To MyN0 - 1
                                Struts3D(NstrutSx).IsActive(ii) = False
                            Next
                        End If
                    Next
                Else
                    ' Same as above when the second wale is the longer one, spanning to the fourth
                    ' wale.
                    For j = CUTsect1 + 1 To Ng2Last - CUTsect1 - 1

                        NstrutSx = NstrutSx + 1
                        SegI = SegI + 1
                        ReDim Preserve STR3D(NstrutSx)

                        Call Define_Strut3D(STR3D(NstrutSx), NameChar & SegI, XG2store(j), XG2store(j), True, True, NLast + 1, NLast + 3, iSP, WLS(NLast + 1).N1, WLS(NLast + 3).N2, Space, nAct + MyN0)

                        For ii = 0 To nAct
                            STR3D(NstrutSx).IsActive(ii + MyN0) = IsActive(ii)
                        Next

                        If MyN0 > 0 Then
                            For ii = 0 To MyN0 - 1
                                Struts3D(NstrutSx).IsActive(ii) = False
                            Next
                        End If
                    Next
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Assigns the input data to a 3D strut
    ''' </summary>
    Public Sub Define_Strut3D(ByRef S As Strut3D, ByRef Name As String, ByRef OFF1 As Double, ByRef OFF2 As Double, ByRef UseWale1 As Boolean, ByRef UseWale2 As Boolean, ByRef WL1 As Integer, ByRef WL2 As Integer, ByRef SP_Index As Integer, ByRef N1 As Integer, ByRef N2 As Integer, ByRef MySpace As Double, ByRef nST As Integer)
        S.Name = Name
        S.OFFset1 = OFF1
        S.OFFset2 = OFF2
        S.SP_Index = SP_Index
        S.UseWaleN1 = UseWale1
        S.UseWaleN2 = UseWale2
        S.N1 = N1
        S.N2 = N2
        S.WL1_Index = WL1
        S.WL2_Index = WL2
        S.S = MySpace

        ' nST is an upper bound, so the array holds nST + 1 flags. Preserve keeps flags already
        ' set when the strut is redefined, and new entries start False.
        ReDim Preserve S.IsActive(nST)
    End Sub

    ''' <summary>
    ''' Assigns the input data to a 3D anchor
    ''' </summary>
    Public Sub Define_Anchor3D(ByRef S As Anchor3D, ByRef Name As String, ByRef OFF1 As Double, ByRef OFF2 As Double, ByRef UseWale1 As Boolean, ByRef UseWale2 As Boolean, ByRef WL1 As Integer, ByRef WL2 As Integer, ByRef SP_Index As Integer, ByRef N1 As Integer, ByRef N2 As Integer, ByRef AutoGenB As Boolean, ByRef nST As Integer)

        S.Name = Name
        S.Xoff1 = OFF1
        S.Xoff2 = OFF2
        S.TB_Index = SP_Index
        S.UseWale1 = UseWale1
        S.UseWale2 = UseWale2
        S.N1 = N1
        S.N2 = N2
        S.WS_Index1 = WL1
        S.WS_Index2 = WL2
        S.AutoGEN = AutoGenB

        ' Same sizing rule as for struts: nST + 1 stage flags, with existing ones kept.
        ReDim Preserve S.IsActive(nST)
    End Sub


    ''' <summary>
    ''' Generates the wales of a wall and the anchors
    ''' or rakers on the offset points along them
    ''' </summary>
    Public Sub Gen3D_FullShapeWalesAndSupports(ByRef NN() As NODE, ByRef NV() As NODE_VAR, ByRef WP As WallPerimeter, ByRef WLS() As WaleSegment, ByRef iWL1 As Integer, ByRef iWaleSection As Integer,
                                               ByRef STR3D() As Strut3D, ByRef A3D() As Anchor3D, ByRef SUPtype As Integer, ByRef MyN0 As Integer, ByRef nST As Integer,
                                               ByRef Z As Double, ByRef iSP As Integer, ByRef iWP As Integer,
                                               ByRef Xoff As Double, ByRef Space As Double, ByRef IsActive() As Boolean,
                                               ByRef NameChar As String, ByRef Lfree As Double, ByRef Lfix As Double, ByRef Az As Double)

        '###############################################################################################
        'FUNZIONE CHE GENERA I WALE DELLA PARETE E I SUPPORTI SUI PUNTI DI OFFSET
        '###############################################################################################

        'DICHIARAZIONI VARIABILI FUNZIONE PER STRUTTURE

        Dim j, NLast, N As Integer              'NLast PRIMO WALE SEGMENT GENERATO PER QUESTA PARETE
        Dim MAXWL As Integer           'NUMERO DI SEGMENTI SU CUI E' DIVISA LA PARETE CORRENTE

        Dim NLastWL As Integer          'NUMERO DI SEGMENTI DI CUI E' COMPOSTA LA PARETE
        Dim MaxN1SuBE As Integer
        Dim MaxN2SuBE As Integer

        Dim DIM1BE As Integer
        Dim DIM2BE As Integer
        Dim MaxVal As Integer
        Dim nAct As Integer             'ULTIMO INDICE DEGLI STAGE ATTIVI IN INPUT
        Dim N1SuBEx As Integer          'CONTATORE PER IL NOME DEI SUPPORTI
        Dim N2SuBEx As Integer = -1
        Dim ii As Integer
        Dim XG1storeRICH(,) As Double        'OFFSET DEI PUNTI PER OGNI WALE SEGMENT GENERATO

        Dim NumParti() As Integer       'ULTIMO INDICE DEI PUNTI PER OGNI WALE SEGMENT GENERATO
        Dim XGstore() As Double        'VARIABILE DI APPOGGIO PER INDIVIDUARE GLI OFFSET SUL SINGOLO WALE
        Dim NLPTS1 As Boolean

        MAXWL = WP.SEGS.GetUpperBound(0)
        nAct = IsActive.GetUpperBound(0)

        'QUI SI CALCOLANO I WALE SEGMENTS
        Try
            NLastWL = WLS.GetUpperBound(0)
        Catch ex As System.Exception
            NLastWL = -1
        End Try
        If iWL1 < NLastWL And NLastWL > 0 Then
            If iWL1 > 0 Then
                ReDim Preserve WLS(iWL1 - 1)              'CI LEVO L'ULTIMO SEGMENTO
            ElseIf iWL1 = 0 Then
                WLS = Nothing
            End If
        End If
        Try
            NLast = WLS.GetUpperBound(0) + 1
        Catch ex As System.Exception
            NLast = 0
        End Try

        Call Gen3D_FullWalesForWall(WP, WLS, Z, iWaleSection, iWP, iSP, nST, MyN0, IsActive, NameChar & "_")


        ' One entry per segment just appended. If none was appended, NumParti is empty, MaxVal
        ' stays -1 and the sub returns at the check below.
        DIM1BE = WLS.GetUpperBound(0) - NLast
        ReDim Preserve NumParti(DIM1BE)
        MaxVal = -1

        For j = NLast To WLS.GetUpperBound(0)

            NumParti(j - NLast) = -1

            NLPTS1 = False
            ' This first pass only records each wale's last point index (-1 for none), because the
            ' two-dimensional store below needs the longest wale before it can be sized.
            NLPTS1 = Gen3D_DetermineOffsetPointsAlongWale(WLS(j), NN, NV, Xoff, Space, XGstore)

            If NLPTS1 = True Then

                NumParti(j - NLast) = XGstore.GetUpperBound(0)
                MaxVal = Max(MaxVal, NumParti(j - NLast))

            End If
        Next

        If MaxVal < 0 Then Exit Sub 'qui le wale non hanno punti

        DIM2BE = WLS.GetUpperBound(0) - NLast
        ' One row per new segment, with columns up to the longest wale. Shorter rows leave
        ' trailing zeros, and NumParti gives each row's real last index.
        ReDim XG1storeRICH(DIM2BE, MaxVal)

        For j = NLast To WLS.GetUpperBound(0)
            If NumParti(j - NLast) >= 0 Then

                ' Offsets are recomputed because XGstore holds only the last wale evaluated in the
                ' first pass.
                NLPTS1 = Gen3D_DetermineOffsetPointsAlongWale(WLS(j), NN, NV, Xoff, Space, XGstore)
                If NLPTS1 = True Then
                    For ii = 0 To NumParti(j - NLast)
                        XG1storeRICH(j - NLast, ii) = XGstore(ii)
                    Next
                End If
            End If
        Next

        Try
            MaxN1SuBE = STR3D.GetUpperBound(0)
        Catch ex As System.Exception
            MaxN1SuBE = -1
        End Try

        Try
            MaxN2SuBE = A3D.GetUpperBound(0)
        Catch ex As System.Exception
            MaxN2SuBE = -1
        End Try

        ' The name counter restarts on each call and is shared by anchors and rakers. Array
        ' indices continue from the existing upper bounds of A3D and STR3D.
        N1SuBEx = -1

        For j = 0 To XG1storeRICH.GetUpperBound(0)
            If NumParti(j) < 0 Then Continue For

            For N = 0 To NumParti(j)
                If NumParti(j) >= 0 Then

                    ' Only 0 (anchors) and 3 (rakers) create supports; any other value appends
                    ' nothing.
                    Select Case SUPtype

                        Case 0                       'anchors

                            MaxN2SuBE = MaxN2SuBE + 1
                            N1SuBEx = N1SuBEx + 1
                            ReDim Preserve A3D(MaxN2SuBE)
                            ' Both ends lie on the same segment NLast + j. The second offset is
                            ' always that wale's first point, XG1storeRICH(j, 0).
                            Call Define_Anchor3D(A3D(MaxN2SuBE), NameChar & N1SuBEx, XG1storeRICH(j, N), XG1storeRICH(j, 0), True, False, NLast + j, NLast + j, iSP, WLS(NLast + j).N1, WLS(NLast + j).N1, False, nAct + MyN0)

                            A3D(MaxN2SuBE).Lfree = Lfree
                            A3D(MaxN2SuBE).Lfix = Lfix
                            A3D(MaxN2SuBE).angleZ = Az
                            A3D(MaxN2SuBE).UseNode2 = False
                            A3D(MaxN2SuBE).AutoAngle = True
                            A3D(MaxN2SuBE).UserActive = True

                            For ii = 0 To nAct
                                A3D(MaxN2SuBE).IsActive(ii + MyN0) = IsActive(ii)
                            Next

                            If MyN0 > 0 Then
                                For ii = 0 To MyN0 - 1
                                    A3D(MaxN2SuBE).IsActive(ii) = False
                                Next
                            End If

                        Case 3                'rakers

                            MaxN1SuBE = MaxN1SuBE + 1
                            N1SuBEx = N1SuBEx + 1
                            ReDim Preserve STR3D(MaxN1SuBE)
                            ' Rakers use the same end pair as anchors but are stored as struts,
                            ' with IsRaker set.
                            Call Define_Strut3D(STR3D(MaxN1SuBE), NameChar & N1SuBEx, XG1storeRICH(j, N), XG1storeRICH(j, 0), True, False, NLast + j, NLast + j, iSP, WLS(NLast + j).N1, WLS(NLast + j).N1, Space, nAct + MyN0)
                            STR3D(MaxN1SuBE).IsRaker = True
                            ' Rakers take Lfree as their user length; Lfix is not applied to them
                            ' here.
                            STR3D(MaxN1SuBE).Luser = Lfree
                            STR3D(MaxN1SuBE).AngleZ = Az
                            STR3D(MaxN1SuBE).UserActive = True

                            For ii = 0 To nAct
                                STR3D(MaxN1SuBE).IsActive(ii + MyN0) = IsActive(ii)
                            Next

                            If MyN0 > 0 Then
                                For ii = 0 To MyN0 - 1
                                    STR3D(MaxN1SuBE).IsActive(ii) = False
                                Next
                            End If

                    End Select
                End If
            Next
        Next
    End Sub


#End Region

End Module
