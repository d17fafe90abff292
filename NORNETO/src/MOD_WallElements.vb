Partial Module MOD_WallElements

    Partial Public Class WallElement
        Public Name As String
        Public WallIndex As Integer
        Public IsActive() As Boolean
        Public WallProperty() As Integer
        Public IsSlave As Boolean
        'Геометрия
        Public Xoff As Double
        Public X As Double
        Public Top As Double
        Public Bottom As Double
        Public L As Double
        Public PositionOption As Integer
        Public FIX_ROT_top As Boolean
        Public FIX_ROT_bot As Boolean
        Public FIX_TR_top As Boolean
        Public FIX_TR_bot As Boolean

        Public EL() As Double
        Public MI(,) As Double
        Public MJ(,) As Double
        Public VI(,) As Double
        Public VJ(,) As Double
        Public dx(,) As Double
        Public P(,) As Double
        Public MultL(,) As Double
        Public MultR(,) As Double
        Public VultL(,) As Double
        Public VultR(,) As Double
        Public StressCheck(,) As Double 'Note: This variable is used to store the stress Check FACTOR for plotting reasons
        Public StressCheckM(,) As Double
        Public StressCheckV(,) As Double

        Public MenvP() As Double
        Public MenvN() As Double
        Public VIenvP() As Double
        Public VJenvP() As Double
        Public VIenvN() As Double
        Public VJenvN() As Double
        Public MmaxP As Double
        Public MmaxN As Double
        Public iMaxP As Integer
        Public iMaxN As Integer
        Public McapCritL As Double
        Public McapCritR As Double
        Public VmaxN As Double
        Public VmaxP As Double
        Public VcapCritL As Double
        Public VcapCritR As Double

        Public MmaxST() As Double
        Public MminST() As Double
        Public VmaxST() As Double
        Public VminST() As Double
        Public MenvPglobal() As Double
        Public MenvNglobal() As Double
        Public MmaxNglobal As Double
        Public MmaxPglobal As Double
        Public VIenvGlobalP() As Double
        Public VJenvGlobalP() As Double
        Public VIenvGlobalN() As Double
        Public VJenvGlobalN() As Double
        Public VmaxGlobal As Double
        Public VminGlobal As Double

        Public STRmaxM As Double
        Public STRmaxV As Double
        Public STRmax As Double
        Public STRmaxMST() As Double
        Public STRmaxVST() As Double
        Public STRmaxST() As Double

        Public iST_STRmaxM As Integer
        Public iST_STRmaxV As Integer
        Public iST_STRmax As Integer
        Public i_STRmaxM As Integer
        Public i_STRmaxV As Integer
        Public i_STRmax As Integer
        Public iST_MMaxP As Integer
        Public iST_MMaxN As Integer
        Public ServiceStressesExistB() As Boolean

        Public FIC(,) As Double
        Public FIS(,) As Double
        Public FICmaxST() As Double
        Public FICmaxENV As Double
        Public FISmaxST() As Double
        Public FISmaxENV As Double

        Public PmaxST() As Double
        Public PminST() As Double
        Public Pmax As Double
        Public Pmin As Double

        Public Crack_Checked() As Boolean
        Public Crack_Width() As Double
        Public Crack_IsTop() As Double
        Public Crack_Good() As Double

        Public Shear_ReinforcementIsChecked() As Boolean '= reinforcement is checked (either provided or not)
        Public Shear_MaxSpaceV() As Double '= maximum distance between consecutive shear reinforcement elements
        Public Shear_MinSpaceV() As Double '= minimum distance between consecutive shear reinforcement elements
        Public Shear_MeetsSpacing() As Boolean '= the actually provided spacing of shear reinforcement elements very well is within upper and lower limit criteria
        Public Shear_MeetsMinSize() As Boolean  '= the actually provided main reinforcement in the compression zone meets the rule for the rule for ductility link Clause 9.4.3
        Public Shear_MinSize() As Double
        Public Shear_MinShearAreaCode() As Double ' the minimum shear reinforcement needed according to Rule 9.2.2 (Eq. 9.5N), should be zero if no reinforcement is needed
        Public Shear_ShearAreaProvided() As Double
        Public Shear_MeetsMinArea() As Double

        Public LagMcap() As Double
        Public LagVcap() As Double
        Public LagFSm() As Double
        Public LagFSv() As Double
        Public LagM() As Double
        Public LagV() As Double
        Public LagP() As Double
        Public LagPressure() As Double
        Public LagSpan() As Double

        Public DetectPath As [MOD_NewDrawingFunctions].DetectionPath
        Sub New(ByVal MyName As String, Windex As Integer, ByRef iST As Integer, ByRef DS As DesignSection, ByRef MyX1 As Double, ByRef Top1 As Double, ByRef Bottom1 As Double)
            Name = MyName
            WallIndex = Windex
            Dim iST1 As Integer
            Dim i As Integer
            iST1 = DS.Stages.GetUpperBound(0)
            X = MyX1
            Xoff = X - DS.MyWall(Windex).X
            Top = Top1
            Bottom = Bottom1
            L = Top - Bottom
            ' Must run before the loop below, which indexes IsActive.
            ResetStages(iST1)
            FIX_ROT_top = True
            FIX_ROT_bot = True
            FIX_TR_bot = True
            FIX_TR_top = True
            ' Stages before iST stay inactive. The element is active from iST through the last
            ' stage.
            For i = iST To iST1
                IsActive(i) = True
            Next i

        End Sub

        Public Sub New()
            'This subroutine is used when a wall element is created before its properties are defined (e.g. during reading from a string)
            Name = " "
        End Sub
        Public Function ToString(ByRef DIVS As String, ByRef MyVER As Double) As String
            'This function converts this object to a string for saving purposes
            Dim MyString As String
            Dim i As Integer
            MyString = "*START: WALL ELEMENT DATA" & vbNewLine
            ' Keeps the name line non-empty when it is written.
            If Name = "" Then
                Name = " "
            End If
            MyString += Name & vbNewLine

            ' The field order and separators must mirror FromString exactly. FIX_TR_top is last
            ' and ends with the newline instead of DIVS, because FromString reads it up to the
            ' line end.
            MyString += CStr(WallIndex) & DIVS & CStr(X) & DIVS & CStr(Xoff) & DIVS & CStr(Top) & DIVS & CStr(Bottom) & DIVS & CStr(L) & DIVS & CStr(PositionOption) & DIVS
            MyString += CStr(FIX_ROT_bot) & DIVS & CStr(FIX_ROT_top) & DIVS & CStr(FIX_TR_bot) & DIVS & CStr(FIX_TR_top) & vbNewLine

            ' The IsSlave line exists only for versions 8.183 and up. FromString applies the same
            ' test to the same MyVER, so writer and reader must always receive the same version
            ' value.
            If MyVER >= 8.183 Then
                MyString += CStr(IsSlave) & vbNewLine
            End If
            Dim iST As Integer
            Try
                ' IsActive may never have been sized. GetUpperBound then throws, and -1 is
                ' written, which FromString reads back as a single-stage array.
                iST = IsActive.GetUpperBound(0)
            Catch ex As Exception
                iST = -1
            End Try
            MyString += CStr(iST) & vbNewLine
            If iST >= 0 Then
                For i = 0 To iST
                    MyString += CStr(IsActive(i)) & DIVS & CStr(WallProperty(i)) & vbNewLine
                Next i
            End If
            MyString += "*END: WALL ELEMENT DATA" & vbNewLine

            Return MyString

        End Function

        ''' <summary>
        ''' n is the read position in e, and each GetTextToCharNew call advances it. The number of
        ''' calls here must equal the number of fields written by ToString, or every later element
        ''' is read out of step.
        ''' </summary>
        Public Function FromString(ByRef e As String, ByRef DIVS As String, ByRef MyVER As Double, ByRef n As Integer)
            'Assigns values to this item using data in the string
            Dim MyString As String
            Dim i, iST As Integer
            MyString = GetTextToCharNew(e, n)
            Name = GetTextToCharNew(e, n)
            WallIndex = GetTextToCharNew(e, n, DIVS, True)
            X = GetTextToCharNew(e, n, DIVS, True)
            Xoff = GetTextToCharNew(e, n, DIVS, True)
            Top = GetTextToCharNew(e, n, DIVS, True)
            Bottom = GetTextToCharNew(e, n, DIVS, True)
            L = GetTextToCharNew(e, n, DIVS, True)
            PositionOption = GetTextToCharNew(e, n, DIVS, True)
            FIX_ROT_bot = GetTextToCharNew(e, n, DIVS, True)
            FIX_ROT_top = GetTextToCharNew(e, n, DIVS, True)
            FIX_TR_bot = GetTextToCharNew(e, n, DIVS, True)
            FIX_TR_top = GetTextToCharNew(e, n)
            If MyVER >= 8.183 Then
                IsSlave = GetTextToCharNew(e, n)
            Else
                IsSlave = False
            End If
            iST = GetTextToCharNew(e, n)
            If iST >= 0 Then
                ReDim IsActive(iST)
                ReDim WallProperty(iST)
                For i = 0 To iST
                    IsActive(i) = GetTextToCharNew(e, n, DIVS, True)
                    WallProperty(i) = GetTextToCharNew(e, n)
                Next i
            Else
                Try
                    ReDim IsActive(0)
                    ReDim WallProperty(0)
                Catch ex As Exception

                End Try


            End If


            MyString = GetTextToCharNew(e, n)
        End Function

        Public Sub ResetStages(ByRef nST As Integer)
            'This sub is used to change the number of total stages
            ReDim Preserve IsActive(nST)
            ReDim Preserve WallProperty(nST)
        End Sub

    End Class

    Public Sub WallElement_ReturnCriticalValues(ByRef VALmin As Double, ByRef VALmax As Double, ByVal Param As Integer, ByRef MyN As Integer, ByRef WEL() As WallElement, ByRef Windex As Integer, ByRef OptionAllStagesB As Boolean, ByRef OptionShow_Envelopes As Boolean,
                                            ByRef Option_ShowGlobalEnvelopes As Boolean, ByRef Option_ShowCapacity As Boolean, ByRef OptionActualValues As Boolean)
        Dim myUB As Integer
        Dim Factor As Double
        'This subroutine applies Return_CriticalValue to all wall elements in the wall specified using Windex
        Factor = -1
        Try
            myUB = WEL.GetUpperBound(0)
            ' If WEL is Nothing, GetUpperBound throws and VALmin and VALmax are left unchanged.
            Select Case Param
                Case 1 'Bending Moment
                    WEL(0).Return_CriticalMomentLine(VALmin, WEL, MyN, OptionAllStagesB, Windex, -1, OptionShow_Envelopes, Option_ShowGlobalEnvelopes, Option_ShowCapacity, OptionActualValues)
                    WEL(0).Return_CriticalMomentLine(VALmax, WEL, MyN, OptionAllStagesB, Windex, 1, OptionShow_Envelopes, Option_ShowGlobalEnvelopes, Option_ShowCapacity, OptionActualValues)
                Case 2 'Shear Force
                    WEL(0).Return_CriticalShearLine(VALmin, WEL, MyN, OptionAllStagesB, Windex, -1, OptionShow_Envelopes, Option_ShowGlobalEnvelopes, Option_ShowCapacity, OptionActualValues)
                    WEL(0).Return_CriticalShearLine(VALmax, WEL, MyN, OptionAllStagesB, Windex, 1, OptionShow_Envelopes, Option_ShowGlobalEnvelopes, Option_ShowCapacity, OptionActualValues)
                Case 30 'Critical Stress Ratio m+md/mmax or sqrt(mx^2+my^2) for biaxial
                    WEL(0).Return_CriticalStressRatio(VALmax, WEL, MyN, OptionAllStagesB, Windex, OptionShow_Envelopes, Option_ShowGlobalEnvelopes)
                Case 31 'Critical Stress Ratio m+md/mmax biaxial
                    WEL(0).Return_CriticalStressRatioM(VALmax, WEL, MyN, OptionAllStagesB, Windex, OptionShow_Envelopes, Option_ShowGlobalEnvelopes)
                Case 32 'Stress Ratio v+vd/vmax
                    WEL(0).Return_CriticalStressRatioV(VALmax, WEL, MyN, OptionAllStagesB, Windex, OptionShow_Envelopes, Option_ShowGlobalEnvelopes)
                Case 50 'Compression factor of Safety
                    WEL(0).Return_CriticalStressRatioFIC(Factor, WEL, MyN, OptionAllStagesB, Windex, OptionShow_Envelopes)
                    If Factor >= 0 Then VALmax = Factor
                Case 51 'Tensile Factor of Safety
                    WEL(0).Return_CriticalStressRatioFIS(Factor, WEL, MyN, OptionAllStagesB, Windex, OptionShow_Envelopes)
                    If Factor >= 0 Then VALmax = Factor


            End Select

        Catch ex As Exception

        End Try


    End Sub
    Sub WallElementsFromString(ByRef e As String, ByRef WEL() As WallElement, ByRef DIVS As String, ByRef MyVER As Double, ByRef n As Integer, ByRef DS As DesignSection)
        'When the reading of a solution is completed this subroutine is called to create the WallElement Array
        Dim i As Integer
        Dim MyCount As Integer
        Dim LINE As String
        ' The first read skips the start marker line; the second holds the upper bound, where -1
        ' means there are no elements.
        LINE = GetTextToCharNew(e, n)
        LINE = GetTextToCharNew(e, n)
        MyCount = CInt(LINE)
        'Create arrays of results
        If MyCount >= 0 Then
            ReDim WEL(MyCount)
            For i = 0 To MyCount
                ' Placeholder arguments only size IsActive and WallProperty to the current stage
                ' count. FromString then overwrites every field read from the file, including both
                ' arrays when the stored upper bound is 0 or more.
                WEL(i) = New WallElement(" ", 0, 0, DS, 0, 0, -2)
                WEL(i).FromString(e, DIVS, MyVER, n)
            Next
        Else
            Try
                WEL = Nothing
            Catch ex As Exception

            End Try

        End If
        ' Consumes the end marker so that n points past this block.
        LINE = GetTextToCharNew(e, n)
    End Sub
    Function WallElementsToString(ByRef WEL() As WallElement, ByRef DIVS As String, ByRef MyVER As Double) As String
        Dim j As Integer
        Dim MyCount As Integer
        Dim MyString As String
        Dim TempString As String
        ' MyString starts as Nothing, and += treats it as an empty string.
        MyString += "*START DATA FOR ADDITIONAL WALL ELEMENTS" & vbNewLine
        'Create arrays of results
        Try
            ' An unsized array writes -1, which WallElementsFromString turns back into Nothing.
            MyCount = WEL.GetUpperBound(0)
        Catch ex As Exception
            MyCount = -1
        End Try
        MyString += CStr(MyCount) & vbNewLine
        If MyCount >= 0 Then
            For j = 0 To MyCount
                TempString = WEL(j).ToString(DIVS, MyVER)
                MyString += TempString
            Next j
        End If
        MyString += "*END DATA FOR ADDITIONAL WALL ELEMENTS" & vbNewLine
        Return MyString
    End Function
    Sub AddNewWallElement(ByRef DS As DesignSection, ByRef Windex As Integer, ByRef iST As Integer, ByRef X1 As Double, ByRef Z1 As Double, ByRef Z2 As Double)
        Dim MyUB As Integer
        Dim MyName As String
        Dim TopW As Double
        Dim BottomW As Double
        Try
            MyUB = DS.WallElements.GetUpperBound(0)
        Catch ex As Exception
            MyUB = -1
        End Try
        MyUB += 1
        ' Names are numbered from the new index, so the first element is "Wall element 0".
        MyName = "Wall element " & CStr(MyUB)
        ReDim Preserve DS.WallElements(MyUB)
        ' Top and Bottom are ordered whatever order Z1 and Z2 come in, so L is never negative.
        ' Example: Z1 = -3 and Z2 = -8 give Top -3, Bottom -8 and L 5.
        TopW = Math.Max(Z1, Z2)
        BottomW = Math.Min(Z1, Z2)
        DS.WallElements(MyUB) = New WallElement(MyName, Windex, iST, DS, X1, TopW, BottomW) 'iST from condition imposition
    End Sub
    Sub CopyWallElements(ByVal WEL1() As WallElement, ByRef WEL2() As WallElement)
        Dim i As Integer
        Dim MyCount As Integer
        Try
            MyCount = WEL1.GetUpperBound(0)
        Catch ex As Exception
            MyCount = -1

        End Try

        If MyCount >= 0 Then
            ReDim WEL2(MyCount)
            For i = 0 To MyCount
                ' Each target slot gets its own new instance before Copy fills it, so WEL2 does
                ' not hold the objects of WEL1.
                WEL2(i) = New WallElement
                WEL1(i).Copy(WEL1(i), WEL2(i))
            Next i
        Else
            Try
                WEL2 = Nothing
            Catch ex As Exception

            End Try

        End If

    End Sub

    Sub DeleteWallElement(ByRef WEL() As WallElement, ByRef iW As Integer, ByRef DS As DesignSection, ByRef nSection As Integer)
        Dim i, myUB, WindexH As Integer
        Try
            myUB = WEL.GetUpperBound(0)
            ' Exit Sub here also skips the ExamineWallItems call below.
            If iW > myUB Then Exit Sub
            ' WallIndex is captured before the shift, because slot iW is overwritten below.
            WindexH = WEL(iW).WallIndex
            If iW = myUB Then
                ' DO NOTHING
            ElseIf iW < myUB Then
                ' Later elements move down one slot through Copy, and then the array shrinks by
                ' one. Example: with upper bound 3 and iW = 1, slot 2 goes to 1 and slot 3 goes to
                ' 2, leaving upper bound 2.
                For i = iW To myUB - 1
                    WEL(i).Copy(WEL(i + 1), WEL(i))

                Next i
            End If
            myUB = myUB - 1
            If myUB >= 0 Then
                ReDim Preserve WEL(myUB)
            Else
                ' Deleting the only element leaves Nothing rather than an empty array. Other
                ' routines test for Nothing or catch the GetUpperBound failure.
                WEL = Nothing
            End If

        Catch ex As Exception

        End Try
        ' This runs even if the delete block threw. WindexH then still holds whatever it had
        ' reached.
        Try
            'Make sure wall data matches the number of walls
            ExamineWallItems(DS.MyWall(WindexH), WindexH, nSection, DS.MyWall(WindexH).X, False, True)
        Catch ex As Exception

        End Try


    End Sub
    Sub ResetWallElements(ByRef DS As DesignSection)
        'This subroutine is called to create the element discretization for wall elements
        Try
            Dim i, j, iST, myUB, iST1 As Integer
            Dim nElements As Integer
            Dim dist, Top1, Bottom1, DEL As Double
            ' With no wall elements, GetUpperBound throws and the whole discretization is skipped.
            myUB = DS.WallElements.GetUpperBound(0)
            iST1 = DS.Stages.GetUpperBound(0)
            ' The target element length comes from the base wall's own discretization. Example: L
            ' = 20 and Nd = 40 give dist = 0.5.
            dist = DS.MyWall(0).L / DS.MyWall(0).Nd
            For i = 0 To myUB
                ' CInt rounds to the nearest integer, and the result is at least 2. Example: Top
                ' -2 and Bottom -7.3 span 5.3, 5.3 / 0.5 = 10.6, which gives 11 elements with DEL
                ' about 0.482.
                nElements = CInt((DS.WallElements(i).Top - DS.WallElements(i).Bottom) / dist)
                nElements = Math.Max(nElements, 2)
                DS.WallElements(i).ResetResultElements(nElements, iST1)

                DEL = (DS.WallElements(i).Top - DS.WallElements(i).Bottom)
                DEL /= nElements
                ' EL holds nElements + 1 nodes, ordered from Top downward, so ResetResultElements
                ' must size it to at least that.
                For j = 0 To nElements
                    DS.WallElements(i).EL(j) = DS.WallElements(i).Top - j * DEL
                Next j
                ' Sets the last node exactly to Bottom so that floating-point drift from j * DEL
                ' cannot leave a gap.
                DS.WallElements(i).EL(nElements) = DS.WallElements(i).Bottom
            Next i
        Catch ex As Exception

        End Try

    End Sub

    Public OptionShowWallElementClassicalB As Boolean = True

    Sub WallElementClassicalWarning(DS As DesignSection)

        If OptionShowWallElementClassicalB Then
            Try

                Dim i, myUB As Integer
                ' If there are no wall elements this throws and the warning is never shown.
                myUB = DS.WallElements.GetUpperBound(0)
                ' Only stage 0 decides: the warning appears for conventional analysis without
                ' springs.
                If DS.Stages(0).UseConventional And Not DS.Stages(0).UseSprings Then
                    Dim sB As String
                    sB = "IMPORTANT WARNING: Only the base wall is used for the classical limit equilibrium analysis." & vbNewLine
                    sB += "Wall results are redistributed in an approximate way after the base analysis is performed." & vbNewLine
                    sB += "Recommendation: Run non-linear spring analysis for consistent results." & vbNewLine
                    sB += "Would you like to show this warning again?"
                    ' Answering No turns the warning off for as long as this module field keeps
                    ' its value.
                    If MsgBox(sB, MsgBoxStyle.YesNo, "WARNING: Wall elements in classical analysis") = MsgBoxResult.No Then OptionShowWallElementClassicalB = False
                End If

            Catch ex As Exception

            End Try
        End If
    End Sub


    Sub CheckSupportCoordinatesWithSlaveWallElements(ByRef S As Support, ByRef W() As WallElement)
        'This subroutine is called ro check the support coordinates in cases where wall elements exists.
        'We must ensure that the support is within the wall element so as to avoid backcalculation errors.
        Dim i, iST, Si As Integer
        Dim X2, X3, XS1, XS2, dX As Double
        If W Is Nothing Then Exit Sub
        ' Only slave supports that are not piles are moved onto a wall element face.
        If Not S.IsSlave Then Exit Sub
        If S.IsPile Then Exit Sub
        Dim COSA As Double
        COSA = Math.Cos(S.Angle * Math.PI / 180.0)
        'find active stage in order to find width
        Si = -1
        ' Si becomes the first stage where the support is active, and that stage's section sets
        ' the face width.
        For iST = 0 To S.IsActive.GetUpperBound(0)
            If S.IsActive(iST) Then
                Si = iST
                Exit For
            End If
        Next iST
        If Si < 0 Then
            'There is an error!
            Exit Sub
        End If
        For i = 0 To W.GetUpperBound(0)


            If W(i).IsActive(Si) Then
                'must ensure that wall element and support are the same wall, both wall elements and support can be read
                'from secondary walls, but only master walls can be slaves.

                If W(i).WallIndex = S.WallIndex And W(i).IsSlave Then
                    'must also ensure that the height of the support is within the height of the wall element
                    'because other wall elements may exist at different heights
                    'for any other underground height the wall element will not be found and the script will automatically look further
                    If W(i).Top >= S.Z And W(i).Bottom <= S.Z Then
                        'Force coordinates from wall element corrdinates +-wall section width
                        X2 = W(i).X
                        ' X2 and X3 are the two faces of the element. The width comes from the
                        ' section assigned at the first active stage Si.
                        X3 = W(i).X + WallSections(W(i).WallProperty(Si)).W
                        Select Case S.Type
                            ' A strut with no end wall sits on the face given by the sign of COSA:
                            ' the right face when COSA is positive, otherwise the left.
                            Case 0 'Strut 
                                If S.WallIndexEnd < 0 Then
                                    If COSA > 0.0 Then
                                        S.X = X3
                                    Else
                                        S.X = X2
                                    End If
                                Else
                                    ' XS1 is the far end of the strut, computed before X moves.
                                    ' Lfree is then recomputed so that far end stays fixed.
                                    ' Example: X = 10, COSA = 1 and Lfree = 6 give XS1 = 4; moving
                                    ' X to 10.8 gives Lfree = 6.8.
                                    XS1 = S.X - COSA * S.Lfree
                                    If S.WallIndex = 0 Then
                                        S.X = X2
                                    ElseIf S.WallIndex = 1 Then
                                        S.X = X3
                                    End If
                                    S.Lfree = Math.Abs(XS1 - S.X)

                                End If
                            Case 2, 5 'Fixed end - Moveable U-shaped bar - Dettmer and Simpson 1983
                                'for moveable and fixed end pins and anchors
                                'Fixed conditions allow only one wall index
                                If COSA < 0.0 Then
                                    S.X = X2
                                Else
                                    S.X = X3
                                End If
                            ' The midpoint-fixed bar is centred between the two faces, whatever
                            ' the angle.
                            Case 4 'fixed at midpoint U-shaped bar - Dettmer and Simpson 1983
                                S.X = 0.5 * (X2 + X3)
                            ' Pinned and anchored supports take the opposite faces from struts for
                            ' the same COSA or wall index.
                            Case 1, 3 'pinned or anchored
                                'This support is pinned in one wall end but can be moved in the other end
                                If S.WallIndexEnd < 0 Then
                                    If COSA > 0.0 Then
                                        S.X = X2
                                    Else
                                        S.X = X3
                                    End If
                                Else
                                    XS1 = S.X - COSA * S.Lfree
                                    If S.WallIndex = 0 Then
                                        S.X = X3
                                    ElseIf S.WallIndex = 1 Then
                                        S.X = X2
                                    End If
                                    S.Lfree = Math.Abs(XS1 - S.X)
                                End If


                        End Select

                        ' Only the first active slave element containing the support height is
                        ' used.
                        Exit For
                    End If
                End If
            End If
        Next
        ' This second pass resets Lfree to the distance between the faces on the two walls. It
        ' uses the Si found above.
        If S.WallIndexEnd >= 0 And S.WallIndex <> S.WallIndexEnd Then 'Check the free end of the support if applicable
            'For pins and anchors only
            'if there is a free part of the support is like a strut but inside a wall, then if it slides inside a line it is a problem.
            'the following improves Lfree and Witems (X-s1) because this is used for shear resultants
            If S.Type = 0 Or S.Type = 1 Or S.Type = 3 Then ' additional length only fo strsuts and pinned connections and moveable con.
                'must ensure that wall element and support are the same wall, both wall elements and support can be read
                For i = 0 To W.GetUpperBound(0)
                    If W(i).IsActive(Si) And W(i).WallIndex = S.WallIndexEnd Then
                        'from secondary walls, but only master walls can be slaves.
                        If W(i).IsSlave Then
                            'must also ensure that the height of the support is within the height of the wall element
                            'because other wall elements may exist at different heights
                            'for any other underground height the wall element will not be found and the script will automatically look further
                            If W(i).Top >= S.Z And W(i).Bottom <= S.Z Then
                                'Force coordinates from wall element corrdinates +-WallSection coordinates
                                X2 = W(i).X
                                X3 = W(i).X + WallSections(W(i).WallProperty(Si)).W
                                Select Case S.Type
                                    Case 0 'Strut 
                                        If S.WallIndexEnd = 0 Then
                                            XS2 = X2
                                        Else
                                            XS2 = X3
                                        End If
                                    Case 1, 3 'pinned or anchored
                                        If S.WallIndexEnd = 0 Then
                                            XS2 = X3
                                        Else
                                            XS2 = X2
                                        End If
                                End Select
                                'Update Lfree and Xs1 for free end
                                S.Lfree = Math.Abs(XS2 - S.X)
                                ' Stop at the first matching element on the end wall.
                                Exit For
                            End If
                        End If
                    End If
                Next
            End If
        End If
    End Sub
    Sub WallElementsIntegrityCheck(ByRef DS As DesignSection, ByRef tempECHO As String)
        'This subroutine is used to correct problems found in data read from unsuccessful reading of older versions or incorrect data
        If DS.WallElements IsNot Nothing Then
            For i As Integer = 0 To DS.WallElements.GetUpperBound(0)
                DS.WallElements(i).IntegrityCheck(DS, tempECHO, i)
            Next
        End If

        Try 'Make sure wall right has same number of stages in both sides
            If DS.UseRightWall Then
                ' A longer right-wall stage list is trimmed to match the left one. A shorter list
                ' is not extended here.
                If DS.StagesR.GetUpperBound(0) > DS.Stages.GetUpperBound(0) Then
                    Dim ii As Integer
                    ii = DS.Stages.GetUpperBound(0)
                    ReDim Preserve DS.StagesR(ii)
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub
End Module
