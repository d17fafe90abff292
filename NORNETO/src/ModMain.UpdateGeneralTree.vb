' Rebuilds the child nodes of the project's general TreeView from the design sections, soils,
' borings, supports, loads, materials and plan arrays. Each block clears the children of a
' top-level node, or of a fixed child of one, chosen by position, then adds one labelled node per
' array element and sets its ImageIndex and SelectedImageIndex to the same value. A block runs
' when UpdateALL is True or when UpdateItem1 equals that block's code, so a caller can refresh a
' single group after editing one array. The flags EnableOnlyTrench, EnableHelicalAnchors and
' Enable3Ditems skip whole blocks, and LangNumber 1 selects the Italian group labels. Every block
' catches its own exceptions, so a failure leaves that group partly filled while the remaining
' blocks still run.
Partial Module ModMain
    ''' <summary>
    ''' UPDATE THE ALBERO GENERALE DEL PROGETTO
    ''' </summary>
    Public Sub Update_GenTree(ByRef TR As System.Windows.Forms.TreeView, ByRef DS() As DesignSection, ByRef SL() As Soil, _
                        ByRef MyB() As Boring, _
                        ByRef BLDG() As Building, ByRef MyF() As Footing, _
                        ByRef MyTB() As Tieback, ByRef MySTR() As Strut, ByRef MySLB() As Slab, _
                        ByVal UpdateALL As Boolean, ByVal UpdateItem1 As Integer, ByVal ExpandItem1 As Boolean)
        Dim i, k, j As Integer
        Dim T As String
        Dim tp As String


        ' kst holds the upper bound of the array the current block lists. KWall is the loop index
        ' in most blocks and is used as a plain element index, not only for walls; VB treats kWall
        ' and KWall as the same variable.
        Dim kst, kWall As Integer
        ' uim carries the image index for the next node added. It is never reset between blocks,
        ' so any branch that sets no image reuses the last value stored in it.
        Dim uim As Integer
        ' uimW holds the image of the current wall, so that wall's elements are drawn with the
        ' same icon as the wall itself.
        Dim uimW As Integer

        ' n_pl is subtracted from the top-level positions of the footing, building, surcharge and
        ' plan groups.
        Dim n_pl As Integer

        ' m1 first holds the DS upper bound and is later reused by the plan, surcharge and
        ' material blocks. m2 holds the segment upper bound of one wall perimeter.
        Dim m1, m2 As Integer

        ' An exception anywhere in the design-section block, for example when TR has no node 0,
        ' abandons the remaining sections, but the boring block and all later blocks still run.
        Try

            Dim hEn As Integer

            ' A zero-length DS gives an upper bound of -1, so no sections are added. A DS of
            ' Nothing throws here, and the catch below skips the whole section block.
            m1 = DS.GetUpperBound(0)

            j = 0
            ' Code 0 rebuilds every design section under top node 0. UpdateALL covers all codes,
            ' and VB's Or on Booleans evaluates both operands.
            If UpdateALL Or UpdateItem1 = 0 Then
                TR.Nodes(j).Nodes.Clear()

                'STEPS
                For iSTP = 0 To m1
                    ' Each section becomes child iSTP of node 0, so its tree position equals its
                    ' array index. The section's groups follow at fixed positions: 0 stages, 1
                    ' walls, 2 supports, 3 line loads, 4 surcharges, 5 prescribed, 6 moment loads.
                    ' Later lines address them by these numbers, so the Add order must stay as it
                    ' is.
                    TR.Nodes(j).Nodes.Add(DS(iSTP).Name)

                    ' The parent's image is copied first and is then replaced with image 5 a few
                    ' lines below, so every section node ends up with image 5.
                    uim = TR.Nodes(j).ImageIndex
                    TR.Nodes(j).Nodes(iSTP).ImageIndex = uim
                    TR.Nodes(j).Nodes(iSTP).SelectedImageIndex = uim

                    'STAGES
                    hEn = DS(iSTP).Stages.GetUpperBound(0)
                    ' hEn, the Stages upper bound, limits the loop below. The group label shows
                    ' that same upper bound, and LangNumber 1 picks the Italian wording while any
                    ' other value picks English.
                    If LangNumber = 1 Then
                        T = CStr(DS(iSTP).Stages.GetUpperBound(0)) & " fasi"
                    Else
                        T = CStr(DS(iSTP).Stages.GetUpperBound(0)) & " stages"
                    End If

                    'add dummy fase
                    TR.Nodes(j).Nodes(iSTP).Nodes.Add(T)
                    ' The stage group is always added as child 0, even when a section has no
                    ' stages. This keeps the walls group at child 1.
                    TR.Nodes(j).Nodes(iSTP).Nodes(0).ImageIndex = 30
                    TR.Nodes(j).Nodes(iSTP).Nodes(0).SelectedImageIndex = 30

                    TR.Nodes(j).Nodes(iSTP).ImageIndex = 5
                    TR.Nodes(j).Nodes(iSTP).SelectedImageIndex = 5

                    ' A failure while listing stages, such as Stages being Nothing, ends only this
                    ' section's stage list. The section's other groups are still added.
                    Try

                        For iFASE = 0 To hEn
                            ' A stage name of exactly one space counts as unnamed and is replaced
                            ' in the stage data itself with "Fase n" or "Stage n". Example: stage
                            ' 3 named " " with LangNumber 2 becomes "Stage 3", and its node reads
                            ' "3: Stage 3".
                            If DS(iSTP).Stages(iFASE).Name = " " Then
                                If LangNumber = 1 Then
                                    DS(iSTP).Stages(iFASE).Name = "Fase " & iFASE
                                Else
                                    DS(iSTP).Stages(iFASE).Name = "Stage " & iFASE
                                End If
                            End If

                            T = CStr(iFASE) & ": " & DS(iSTP).Stages(iFASE).Name
                            ' Stages are children of the group node, so stage iFASE sits at
                            ' position iFASE inside it.
                            TR.Nodes(j).Nodes(iSTP).Nodes(0).Nodes.Add(T)
                            TR.Nodes(j).Nodes(iSTP).Nodes(0).Nodes(iFASE).ImageIndex = 30
                            TR.Nodes(j).Nodes(iSTP).Nodes(0).Nodes(iFASE).SelectedImageIndex = 30
                            ' This is called once per stage, after that stage's node has been
                            ' added, with the section and stage indices and the same DS and TR.
                            Update_GenTreeStageAssumptions(iSTP, iFASE, DS, TR)
                        Next iFASE
                    Catch ex As Exception

                    End Try

                    'Walls 
                    If LangNumber = 1 Then
                        T = "Paratie"
                    Else
                        T = "Walls"
                    End If
                    TR.Nodes(j).Nodes(iSTP).Nodes.Add(T)
                    ' The walls group is child 1 of the section and uses image 20.
                    TR.Nodes(j).Nodes(iSTP).Nodes(1).ImageIndex = 20
                    TR.Nodes(j).Nodes(iSTP).Nodes(1).SelectedImageIndex = 20

                    Try
                        ' A section with no walls gives kst = -1, which leaves an empty walls
                        ' group; a failure ends this section's wall list only.
                        kst = DS(iSTP).MyWall.GetUpperBound(0)
                        For KWall = 0 To kst
                            T = CStr(KWall) & ":  " & DS(iSTP).MyWall(KWall).Name
                            TR.Nodes(j).Nodes(iSTP).Nodes(1).Nodes.Add(T)

                            TR.Nodes(j).Nodes(iSTP).Nodes(1).ImageIndex = 20
                            TR.Nodes(j).Nodes(iSTP).Nodes(1).SelectedImageIndex = 20

                            ' Wall 0 and its elements use image 20, and every other wall and its
                            ' elements use image 21. The choice is kept in uimW for the element
                            ' nodes.
                            If KWall = 0 Then 'load from IMAGELIST
                                TR.Nodes(j).Nodes(iSTP).Nodes(1).Nodes(KWall).ImageIndex = 20
                                TR.Nodes(j).Nodes(iSTP).Nodes(1).Nodes(KWall).SelectedImageIndex = 20
                                uimW = 20
                            Else
                                TR.Nodes(j).Nodes(iSTP).Nodes(1).Nodes(KWall).ImageIndex = 21
                                TR.Nodes(j).Nodes(iSTP).Nodes(1).Nodes(KWall).SelectedImageIndex = 21

                                uimW = 21
                            End If
                            'elementis
                            Try
                                ' k counts only the elements matched to this wall so far, so it
                                ' gives the position of the node just added, while iEle is the
                                ' element's index in the section-wide WallElements array. Example:
                                ' WallIndex values [0, 1, 0] give wall 0 the children k=0 for
                                ' element 0 and k=1 for element 2, labelled "0: Wall element: ..."
                                ' and "2: Wall element: ...".
                                k = -1
                                For iEle = 0 To DS(iSTP).WallElements.GetUpperBound(0)

                                    If DS(iSTP).WallElements(iEle).WallIndex = KWall Then
                                        k = k + 1
                                        T = CStr(iEle) & ": " & "Wall element: " & DS(iSTP).WallElements(iEle).Name
                                        TR.Nodes(j).Nodes(iSTP).Nodes(1).Nodes(KWall).Nodes.Add(T)
                                        TR.Nodes(j).Nodes(iSTP).Nodes(1).Nodes(KWall).Nodes(k).ImageIndex = uimW
                                        TR.Nodes(j).Nodes(iSTP).Nodes(1).Nodes(KWall).Nodes(k).SelectedImageIndex = uimW
                                        ' Tag stores the section-wide element index. Tree position
                                        ' and array index differ once elements of several walls
                                        ' are interleaved, so the index cannot be recovered from
                                        ' the position.
                                        TR.Nodes(j).Nodes(iSTP).Nodes(1).Nodes(KWall).Nodes(k).Tag = iEle
                                    End If
                                Next iEle
                            Catch ex As Exception
                            End Try

                        Next Kwall
                    Catch ex As Exception

                    End Try

                    'supports
                    If LangNumber = 1 Then
                        T = "Supporti"
                    Else
                        T = "Supports"
                    End If
                    TR.Nodes(j).Nodes(iSTP).Nodes.Add(T)
                    ' The supports group is child 2 of the section and uses image 18.
                    TR.Nodes(j).Nodes(iSTP).Nodes(2).ImageIndex = 18
                    TR.Nodes(j).Nodes(iSTP).Nodes(2).SelectedImageIndex = 18
                    Try
                        kst = DS(iSTP).Supports.GetUpperBound(0)
                        For KWall = 0 To kst
                            ' tp is cleared for each support so an elasto-plastic suffix never
                            ' carries over to the next support.
                            tp = ""
                            ' Support Type picks the node image. A Type outside 0 to 5 sets none,
                            ' so the node reuses uim from the previous support, or, for the first
                            ' support, the image copied from top node 0 earlier in this pass.
                            Select Case DS(iSTP).Supports(KWall).Type
                                Case 0 'TYPE0:TIE ANCHOR
                                    uim = 14
                                Case 1 'TYPE1:TIE BACK
                                    uim = 15
                                Case 2 'TYPE2:DEADMAN()
                                    uim = 17
                                Case 3 'TYPE 3
                                    uim = 16
                                Case 4 'TYPE 4
                                    uim = 18
                                Case 5 'TYPE 5
                                    uim = 19
                                    ' Only type 5 supports with UseElastoPlastic get the suffix,
                                    ' with forces rounded to 3 decimals and shown per unit length
                                    ' in the section's ProjectInfo units. Example: FSP_MAX
                                    ' 12.34567 with units kN and m gives " , ELPL Fmax=
                                    ' 12.346kN/m".
                                    If (DS(iSTP).Supports(KWall).UseElastoPlastic = True) Then
                                        tp = " , ELPL Fmax= " & Math.Round(DS(iSTP).Supports(KWall).FSP_MAX, 3) & DS(iSTP).ProjectInfo.UnitF & "/" & DS(iSTP).ProjectInfo.UnitL
                                        tp = tp & " Fmin = " & Math.Round(DS(iSTP).Supports(KWall).FSP_MIN, 3) & DS(iSTP).ProjectInfo.UnitF & " / " & DS(iSTP).ProjectInfo.UnitL
                                    End If
                            End Select
                            ' Z is rounded to 2 decimals. Example: support 2 at Z = 4.567 with no
                            ' suffix is labelled "2: Z= 4.57".
                            T = CStr(KWall) & ": " & "Z= " & Math.Round(DS(iSTP).Supports(KWall).Z, 2) & tp

                            TR.Nodes(j).Nodes(iSTP).Nodes(2).Nodes.Add(T)
                            ' KWall addresses the node just added because the group starts empty
                            ' and each support adds exactly one child.
                            TR.Nodes(j).Nodes(iSTP).Nodes(2).Nodes(KWall).ImageIndex = uim
                            TR.Nodes(j).Nodes(iSTP).Nodes(2).Nodes(KWall).SelectedImageIndex = uim
                        Next Kwall
                    Catch ex As Exception
                    End Try

                    'LINE LOADS
                    If LangNumber = 1 Then
                        T = "Carichi di linea"
                    Else
                        T = "Line loads"
                    End If
                    TR.Nodes(j).Nodes(iSTP).Nodes.Add(T)
                    uim = 22
                    ' The line-load group is child 3 of the section and uses image 22.
                    TR.Nodes(j).Nodes(iSTP).Nodes(3).ImageIndex = uim
                    TR.Nodes(j).Nodes(iSTP).Nodes(3).SelectedImageIndex = uim
                    Try
                        kst = DS(iSTP).LineLoads.GetUpperBound(0)
                        For KWall = 0 To kst

                            ' Only the first entry of Pz or Px is shown, rounded to 2 decimals,
                            ' and the image is 22 or 24 depending on IsOnWall. An empty Pz or Px
                            ' array throws and ends this section's line-load list.
                            If DS(iSTP).LineLoads(KWall).IsOnWall = False Then 'orizzontale
                                T = CStr(KWall) & ": " & "Pz= " & Math.Round(DS(iSTP).LineLoads(KWall).Pz(0), 2)
                                uim = 22
                            Else 'verticale
                                uim = 24
                                T = CStr(KWall) & ": " & "Px= " & Math.Round(DS(iSTP).LineLoads(KWall).Px(0), 2)
                            End If
                            TR.Nodes(j).Nodes(iSTP).Nodes(3).Nodes.Add(T)
                            TR.Nodes(j).Nodes(iSTP).Nodes(3).Nodes(KWall).ImageIndex = uim
                            TR.Nodes(j).Nodes(iSTP).Nodes(3).Nodes(KWall).SelectedImageIndex = uim
                        Next Kwall
                    Catch ex As Exception

                    End Try

                    'SURCHARGES
                    If LangNumber = 1 Then
                        T = "Sovraccarichi"
                    Else
                        T = "Surcharges"
                    End If
                    TR.Nodes(j).Nodes(iSTP).Nodes.Add(T)
                    uim = 23
                    ' The surcharge group is child 4 of the section and uses image 23.
                    TR.Nodes(j).Nodes(iSTP).Nodes(4).ImageIndex = uim
                    TR.Nodes(j).Nodes(iSTP).Nodes(4).SelectedImageIndex = uim
                    Try
                        kst = DS(iSTP).Surcharges.GetUpperBound(0)
                        For KWall = 0 To kst
                            ' Only element (0, 0) of qZ or qX is shown, rounded to 2 decimals,
                            ' with image 23 or 25 depending on IsOnWall.
                            If DS(iSTP).Surcharges(KWall).IsOnWall = False Then 'orizzontale
                                T = CStr(KWall) & ": " & "Qz= " & Math.Round(DS(iSTP).Surcharges(KWall).qZ(0, 0), 2)
                                uim = 23
                            Else 'verticale
                                T = CStr(KWall) & ": " & "Qx= " & Math.Round(DS(iSTP).Surcharges(KWall).qX(0, 0), 2)
                                uim = 25
                            End If
                            TR.Nodes(j).Nodes(iSTP).Nodes(4).Nodes.Add(T)
                            TR.Nodes(j).Nodes(iSTP).Nodes(4).Nodes(KWall).ImageIndex = uim
                            TR.Nodes(j).Nodes(iSTP).Nodes(4).Nodes(KWall).SelectedImageIndex = uim
                        Next Kwall
                    Catch ex As Exception
                    End Try

                    'PRESCRIVED DISPLACEMENT
                    If Not EnableOnlyTrench Then

                        ' With EnableOnlyTrench set, a section gets only groups 0 to 4. The
                        ' prescribed and moment-load groups at positions 5 and 6 are added only
                        ' when the flag is off.
                        If LangNumber = 1 Then
                            T = "Spostamenti imposti"
                        Else
                            T = "Prescribed"
                        End If
                        TR.Nodes(j).Nodes(iSTP).Nodes.Add(T)
                        uim = 44
                        TR.Nodes(j).Nodes(iSTP).Nodes(5).ImageIndex = uim
                        TR.Nodes(j).Nodes(iSTP).Nodes(5).SelectedImageIndex = uim
                        Try
                            kst = DS(iSTP).PrescribedLoads.GetUpperBound(0)
                            For KWall = 0 To kst
                                ' T first holds the REL. or ABS. tag, which the direction branches
                                ' below embed in the label. A Type matching neither case leaves T
                                ' holding the previous label.
                                Select Case DS(iSTP).PrescribedLoads(KWall).Type
                                    Case PrescType.Relative : T = "REL."
                                    Case PrescType.Absolute : T = "ABS."
                                End Select
                                ' iDIR 1 shows a displacement in GeneralInfo.UnitD, iDIR 2 a
                                ' rotation in degrees, and iDIR 3 a moment per unit length without
                                ' the tag. Any other iDIR leaves T as the bare tag. Example:
                                ' Relative, iDIR 1, Z 2.5, VAL 0.01234 gives "0@Z= 2.5 REL., DX=
                                ' 0.012 " followed by UnitD.
                                If (DS(iSTP).PrescribedLoads(KWall).iDIR = 1) Then
                                    T = CStr(KWall) & "@Z= " & DS(iSTP).PrescribedLoads(KWall).Z & " " & T & ", DX= " & Math.Round(DS(iSTP).PrescribedLoads(KWall).VAL, 3) & " " & GeneralInfo.UnitD
                                    uim = 44
                                Else
                                    If (DS(iSTP).PrescribedLoads(KWall).iDIR = 2) Then
                                        T = CStr(KWall) & "@Z= " & DS(iSTP).PrescribedLoads(KWall).Z & " " & T & ", ROT= " & Math.Round(DS(iSTP).PrescribedLoads(KWall).VAL, 3) & " deg"
                                        uim = 44
                                    Else
                                        If (DS(iSTP).PrescribedLoads(KWall).iDIR = 3) Then
                                            T = CStr(KWall) & "@Z= " & DS(iSTP).PrescribedLoads(KWall).Z & ", Moment= " & Math.Round(DS(iSTP).PrescribedLoads(KWall).VAL, 3) & " " & GeneralInfo.UnitM & "/" & GeneralInfo.UnitL
                                            uim = 44
                                        End If
                                    End If
                                End If
                                ' Every prescribed load adds exactly one node, so KWall is also
                                ' its position in group 5.
                                TR.Nodes(j).Nodes(iSTP).Nodes(5).Nodes.Add(T)
                                TR.Nodes(j).Nodes(iSTP).Nodes(5).Nodes(KWall).ImageIndex = uim
                                TR.Nodes(j).Nodes(iSTP).Nodes(5).Nodes(KWall).SelectedImageIndex = uim

                            Next KWall
                        Catch ex As Exception
                        End Try

                        'MOMENT LOADS
                        If LangNumber = 1 Then
                            T = "Momenti concentrati"
                        Else
                            T = "Moment Loads"
                        End If
                        TR.Nodes(j).Nodes(iSTP).Nodes.Add(T)
                        uim = 91
                        TR.Nodes(j).Nodes(iSTP).Nodes(6).ImageIndex = uim
                        TR.Nodes(j).Nodes(iSTP).Nodes(6).SelectedImageIndex = uim
                        Try
                            kst = DS(iSTP).MomentLoads.GetUpperBound(0)
                            For KWall = 0 To kst
                                ' Moment-load labels start with the load's name and carry no index
                                ' prefix. Example: a load named "M1" at Z 3 reads "M1@Z= 3".
                                T = DS(iSTP).MomentLoads(KWall).name
                                T = T & "@Z= " & DS(iSTP).MomentLoads(KWall).Z
                                uim = 91
                                TR.Nodes(j).Nodes(iSTP).Nodes(6).Nodes.Add(T)
                                TR.Nodes(j).Nodes(iSTP).Nodes(6).Nodes(KWall).ImageIndex = uim
                                TR.Nodes(j).Nodes(iSTP).Nodes(6).Nodes(KWall).SelectedImageIndex = uim
                            Next KWall
                        Catch ex As Exception
                        End Try
                    End If

                Next iSTP
            End If
        Catch ex As Exception

        End Try

        ' Code 1 rebuilds the borings under top node 2.
        Try
            'ADD BORING LOGS
            j = 2
            If UpdateALL Or UpdateItem1 = 1 Then

                ' The clear and the rebuild have separate catches, so a failed clear still lets
                ' the list be added.
                Try
                    TR.Nodes(j).Nodes.Clear()
                Catch ex As Exception

                End Try

                Try
                    'Update borings >0
                    kst = MyB.GetUpperBound(0)
                    ' Every boring node copies the image of the group node.
                    uim = TR.Nodes(j).ImageIndex

                    ' Element 0 of MyB is skipped, and boring KWall becomes child KWall - 1.
                    ' Example: an upper bound of 3 gives children 0 to 2 labelled "1: ...", "2:
                    ' ...", "3: ...". An array holding only element 0 leaves the group empty.
                    For KWall = 1 To kst
                        T = CStr(KWall) & ": " & MyB(KWall).Name
                        TR.Nodes(j).Nodes.Add(T)
                        TR.Nodes(j).Nodes(KWall - 1).ImageIndex = uim
                        TR.Nodes(j).Nodes(KWall - 1).SelectedImageIndex = uim
                    Next KWall
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception

        End Try
        Try
            'ADD SOIL
            j = 1
            ' Code 2 rebuilds the soils under top node 1, so the soil and boring codes do not
            ' follow tree order.
            If UpdateALL Or UpdateItem1 = 2 Then

                Try
                    TR.Nodes(j).Nodes.Clear()
                Catch ex As Exception

                End Try

                Try
                    kst = SL.GetUpperBound(0)
                    'insert soils
                    uim = TR.Nodes(j).ImageIndex

                    ' As with borings, soil 0 is skipped and soil KWall becomes child KWall - 1,
                    ' using the group node's image.
                    For KWall = 1 To kst
                        tp = ""
                        ' A description of exactly one space counts as empty and adds nothing. Any
                        ' other description is appended in parentheses, for example "2: Clay
                        ' (stiff)".
                        If SL(KWall).Description <> " " Then tp = " (" & SL(KWall).Description & ")"
                        T = CStr(KWall) & ": " & SL(KWall).Name & tp
                        TR.Nodes(j).Nodes.Add(T)
                        TR.Nodes(j).Nodes(KWall - 1).ImageIndex = uim
                        TR.Nodes(j).Nodes(KWall - 1).SelectedImageIndex = uim
                    Next KWall
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try

        ' When EnableOnlyTrench is set, the tieback, strut, slab, helical anchor and wale groups
        ' under top node 5 are left untouched.
        If Not EnableOnlyTrench Then

            Try
                'TIE BACKS
                j = 5
                ' Tiebacks go to child 0 of top node 5, listed from the MyTB argument starting at
                ' element 0, with image 6.
                If UpdateALL Or UpdateItem1 = 3 Then

                    Try
                        TR.Nodes(j).Nodes(0).Nodes.Clear()
                    Catch ex As Exception

                    End Try
                    Try
                        kst = MyTB.GetUpperBound(0)

                        uim = 6

                        For KWall = 0 To kst
                            T = CStr(KWall) & ": " & MyTB(KWall).Name
                            TR.Nodes(j).Nodes(0).Nodes.Add(T)
                            TR.Nodes(j).Nodes(0).Nodes(KWall).ImageIndex = uim
                            TR.Nodes(j).Nodes(0).Nodes(KWall).SelectedImageIndex = uim
                        Next KWall
                    Catch ex As Exception

                    End Try
                End If
            Catch ex As Exception



            End Try

            ' j is not reassigned here. The strut, slab, helical anchor and wale blocks rely on j
            ' = 5 set by the tieback block, whose assignment runs even when UpdateItem1 is not 3.
            Try
                'ANLGE STRUTS
                If UpdateALL Or UpdateItem1 = 4 Then

                    Try
                        ' Struts from MySTR go to child 1 of node 5 with image 8.
                        TR.Nodes(j).Nodes(1).Nodes.Clear()
                    Catch ex As Exception

                    End Try
                    Try
                        kst = MySTR.GetUpperBound(0)

                        uim = 8

                        For KWall = 0 To kst
                            T = CStr(KWall) & ": " & MySTR(KWall).Name
                            TR.Nodes(j).Nodes(1).Nodes.Add(T)
                            TR.Nodes(j).Nodes(1).Nodes(KWall).ImageIndex = uim
                            TR.Nodes(j).Nodes(1).Nodes(KWall).SelectedImageIndex = uim
                        Next KWall
                    Catch ex As Exception

                    End Try
                End If
            Catch ex As Exception
            End Try

            'UPDATE DEADMANS
            Try
                ' Code 5 lists the MySLB array into child 2 of node 5 with image 7.
                If UpdateALL Or UpdateItem1 = 5 Then
                    Try
                        TR.Nodes(j).Nodes(2).Nodes.Clear()
                    Catch ex As Exception

                    End Try
                    Try
                        kst = MySLB.GetUpperBound(0)
                        uim = 7

                        For KWall = 0 To kst
                            T = CStr(KWall) & ": " & MySLB(KWall).Name
                            TR.Nodes(j).Nodes(2).Nodes.Add(T)
                            TR.Nodes(j).Nodes(2).Nodes(KWall).ImageIndex = uim
                            TR.Nodes(j).Nodes(2).Nodes(KWall).SelectedImageIndex = uim
                        Next KWall
                    Catch ex As Exception

                    End Try
                End If
            Catch ex As Exception
            End Try

            'helical anchors

            If (EnableHelicalAnchors = True) Then

                Try

                    ' Code 31 fills child 3 of node 5 from HelicalAnchors. This runs only when
                    ' EnableHelicalAnchors is True, and each item takes the group node's own
                    ' image.
                    If (UpdateALL Or (UpdateItem1 = 31)) Then

                        Try
                            TR.Nodes(j).Nodes(3).Nodes.Clear()
                        Catch ex As Exception

                        End Try
                        Try
                            kst = HelicalAnchors.GetUpperBound(0)
                            uim = TR.Nodes(j).Nodes(3).ImageIndex

                            For KWall = 0 To kst
                                T = CStr(KWall) & ": " & HelicalAnchors(KWall).Name
                                TR.Nodes(j).Nodes(3).Nodes.Add(T)
                                TR.Nodes(j).Nodes(3).Nodes(KWall).ImageIndex = uim
                                TR.Nodes(j).Nodes(3).Nodes(KWall).SelectedImageIndex = uim
                            Next KWall
                        Catch ex As Exception

                        End Try
                    End If
                Catch ex As Exception
                End Try
            End If

            Try
                ' Code 6 lists MOD_Wales.WaleSections into child 4 of node 5 with image 9.
                If (UpdateALL Or (UpdateItem1 = 6)) Then

                    Try
                        TR.Nodes(j).Nodes(4).Nodes.Clear()
                    Catch ex As Exception

                    End Try

                    Try
                        kst = MOD_Wales.WaleSections.GetUpperBound(0)
                        uim = 9

                        For KWall = 0 To kst
                            T = CStr(KWall) & ": " & MOD_Wales.WaleSections(KWall).Name
                            TR.Nodes(j).Nodes(4).Nodes.Add(T)
                            TR.Nodes(j).Nodes(4).Nodes(KWall).ImageIndex = uim
                            TR.Nodes(j).Nodes(4).Nodes(KWall).SelectedImageIndex = uim
                        Next KWall
                    Catch ex As Exception

                    End Try

                End If
            Catch ex As Exception
            End Try
        End If

        'timber / concrete lagging
        If Enable3Ditems = False Then
            'do noting
        Else

            'update timber lagging
            Try
                ' Lagging groups are children 5 and 6 of top node 5.
                j = 5
                ' Timber lagging uses code 28 and image 0, and this block runs only when
                ' Enable3Ditems is True.
                If (UpdateALL Or (UpdateItem1 = 28)) Then

                    Try
                        TR.Nodes(j).Nodes(5).Nodes.Clear()
                    Catch ex As Exception

                    End Try

                    Try
                        kst = MOD_Lagging.TimberLaggingSections.GetUpperBound(0)
                        uim = 0

                        For KWall = 0 To kst
                            T = CStr(KWall) & ": " & MOD_Lagging.TimberLaggingSections(KWall).Name
                            TR.Nodes(j).Nodes(5).Nodes.Add(T)
                            TR.Nodes(j).Nodes(5).Nodes(KWall).ImageIndex = uim
                            TR.Nodes(j).Nodes(5).Nodes(KWall).SelectedImageIndex = uim
                        Next KWall
                    Catch ex As Exception

                    End Try

                End If
            Catch ex As Exception
            End Try

            'update concrete lagging
            Try
                ' Code 29 labels each concrete lagging section by the Name of its MySlab, not by a
                ' name of its own.
                If (UpdateALL Or (UpdateItem1 = 29)) Then

                    Try
                        TR.Nodes(j).Nodes(6).Nodes.Clear()
                    Catch ex As Exception

                    End Try

                    Try
                        kst = MOD_Lagging.ConcreteLaggingSections.GetUpperBound(0)
                        uim = 0

                        For KWall = 0 To kst
                            T = CStr(KWall) & ": " & MOD_Lagging.ConcreteLaggingSections(KWall).MySlab.Name
                            TR.Nodes(j).Nodes(6).Nodes.Add(T)
                            TR.Nodes(j).Nodes(6).Nodes(KWall).ImageIndex = uim
                            TR.Nodes(j).Nodes(6).Nodes(KWall).SelectedImageIndex = uim
                        Next KWall
                    Catch ex As Exception

                    End Try

                End If
            Catch ex As Exception
            End Try
        End If
        'ADD ACTIVE FOOTING
        n_pl = 0

        Try
            ' n_pl stays 0 in every edition, so footings are top node 6, buildings 7, surcharges 8
            ' and plan items 9, as in the tree shown.
            j = 6 - n_pl
            ' Code 7 lists Footings into top node 6 with image 10. The index in each label equals
            ' the child position.
            If UpdateALL Or UpdateItem1 = 7 Then

                Try
                    TR.Nodes(j).Nodes.Clear()
                Catch ex As Exception

                End Try
                Try
                    kst = Footings.GetUpperBound(0)
                    uim = 10

                    For KWall = 0 To kst
                        T = CStr(KWall) & ": " & Footings(KWall).Name
                        TR.Nodes(j).Nodes.Add(T)
                        TR.Nodes(j).Nodes(KWall).ImageIndex = uim
                        TR.Nodes(j).Nodes(KWall).SelectedImageIndex = uim
                    Next KWall
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception

        End Try


        Try
            'ADD ACTIVE BUILDING
            If UpdateALL Or UpdateItem1 = 8 Then
                ' Code 8 lists Buildings into top node 7 with image 11.
                j = 7 - n_pl 'asume stuct
                Try
                    TR.Nodes(j).Nodes.Clear()
                Catch ex As Exception

                End Try
                Try
                    kst = Buildings.GetUpperBound(0)
                    uim = 11

                    For KWall = 0 To kst
                        T = CStr(KWall) & ": " & Buildings(KWall).Name
                        TR.Nodes(j).Nodes.Add(T)
                        TR.Nodes(j).Nodes(KWall).ImageIndex = uim
                        TR.Nodes(j).Nodes(KWall).SelectedImageIndex = uim
                    Next KWall
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception

        End Try

        'update 2D perimeters
        If Enable3Ditems = False Then
            'do nothing
        Else
            'NODES
            Try
                ' Plan items live under top node 9 in child order: 0 nodes, 1 extra nodes, 2
                ' perimeters, 3 surfaces, 4 wall perimeters, 5 wale segments, 6 anchors, 7 struts,
                ' 8 slabs, matching codes 9 to 17. Each item copies its group node's image, so the
                ' group icon decides the item icon.
                If (UpdateALL Or (UpdateItem1 = 9)) Then

                    j = 9 - n_pl

                    Try
                        TR.Nodes(j).Nodes(0).Nodes.Clear()
                    Catch ex As Exception

                    End Try
                    Try
                        kst = NODES.GetUpperBound(0)

                        For KWall = 0 To kst
                            T = KWall & ": " & NODES(KWall).Name
                            TR.Nodes(j).Nodes(0).Nodes.Add(T)
                            TR.Nodes(j).Nodes(0).Nodes(KWall).ImageIndex = TR.Nodes(j).Nodes(0).ImageIndex
                            TR.Nodes(j).Nodes(0).Nodes(KWall).SelectedImageIndex = TR.Nodes(j).Nodes(0).ImageIndex
                        Next KWall
                    Catch ex As Exception

                    End Try

                End If
            Catch ex As Exception

            End Try

            'EXTRA node
            Try
                j = 9 - n_pl
                ' Code 10 lists NODES_VAR into child 1. Here j is set before the code check,
                ' unlike the neighbouring blocks, but it gets the same value.
                If (UpdateALL Or (UpdateItem1 = 10)) Then
                    Try
                        TR.Nodes(j).Nodes(1).Nodes.Clear()
                    Catch ex As Exception

                    End Try
                    Try
                        kst = NODES_VAR.GetUpperBound(0)

                        For KWall = 0 To kst
                            T = KWall & ": " & NODES_VAR(KWall).Name
                            TR.Nodes(j).Nodes(1).Nodes.Add(T)
                            TR.Nodes(j).Nodes(1).Nodes(KWall).ImageIndex = TR.Nodes(j).Nodes(1).ImageIndex
                            TR.Nodes(j).Nodes(1).Nodes(KWall).SelectedImageIndex = TR.Nodes(j).Nodes(1).ImageIndex
                        Next KWall
                    Catch ex As Exception

                    End Try
                End If
            Catch ex As Exception

            End Try

            'PERIMETERS NODES
            Try

                ' Code 11 lists Perimeters3D into child 2 of node 9.
                If (UpdateALL Or (UpdateItem1 = 11)) Then
                    j = 9 - n_pl

                    Try
                        TR.Nodes(j).Nodes(2).Nodes.Clear()
                    Catch ex As Exception

                    End Try
                    Try
                        kst = Perimeters3D.GetUpperBound(0)
                        For KWall = 0 To kst
                            T = KWall & ": " & Perimeters3D(KWall).Name
                            TR.Nodes(j).Nodes(2).Nodes.Add(T)
                            TR.Nodes(j).Nodes(2).Nodes(KWall).ImageIndex = TR.Nodes(j).Nodes(2).ImageIndex
                            TR.Nodes(j).Nodes(2).Nodes(KWall).SelectedImageIndex = TR.Nodes(j).Nodes(2).ImageIndex

                        Next KWall
                    Catch ex As Exception

                    End Try
                End If
            Catch ex As Exception

            End Try

            'SURFACES
            Try
                ' Code 12 lists Surfaces3D into child 3 of node 9.
                If (UpdateALL Or (UpdateItem1 = 12)) Then
                    j = 9 - n_pl

                    Try
                        TR.Nodes(j).Nodes(3).Nodes.Clear()
                    Catch ex As Exception

                    End Try

                    Try
                        kst = Surfaces3D.GetUpperBound(0)

                        For KWall = 0 To kst

                            T = KWall & ": " & Surfaces3D(KWall).Name

                            TR.Nodes(j).Nodes(3).Nodes.Add(T)
                            TR.Nodes(j).Nodes(3).Nodes(KWall).ImageIndex = TR.Nodes(j).Nodes(3).ImageIndex
                            TR.Nodes(j).Nodes(3).Nodes(KWall).SelectedImageIndex = TR.Nodes(j).Nodes(3).ImageIndex
                        Next KWall
                    Catch ex As Exception

                    End Try
                End If
            Catch ex As Exception

            End Try

            'UPDATE WALL PERIMTERS
            Try
                ' Code 13 builds a two-level list under child 4: each wall perimeter, then one
                ' child per segment.
                If (UpdateALL Or (UpdateItem1 = 13)) Then
                    j = 9 - n_pl

                    Try
                        TR.Nodes(j).Nodes(4).Nodes.Clear()
                    Catch ex As Exception

                    End Try

                    Dim i1 As Integer
                    Try
                        m1 = MOD_Draw2DPlan.WallPerimeters.GetUpperBound(0)

                        For i = 0 To m1
                            T = i & ": " & MOD_Draw2DPlan.WallPerimeters(i).Name
                            TR.Nodes(j).Nodes(4).Nodes.Add(T)
                            TR.Nodes(j).Nodes(4).Nodes(i).ImageIndex = TR.Nodes(j).Nodes(4).ImageIndex
                            TR.Nodes(j).Nodes(4).Nodes(i).SelectedImageIndex = TR.Nodes(j).Nodes(4).ImageIndex

                            ' Each segment label shows the segment name and the names of its end
                            ' nodes, looked up in MOD_Draw2DPlan.NODES by N1 and N2, for example
                            ' "0: S1 - A, B". Segment nodes get no ImageIndex, so they show the
                            ' TreeView's default image. An end index outside NODES throws and
                            ' stops this group at that point.
                            m2 = MOD_Draw2DPlan.WallPerimeters(i).SEGS.GetUpperBound(0)
                            For i1 = 0 To m2
                                T = i1 & ": " & MOD_Draw2DPlan.WallPerimeters(i).SEGS(i1).Name & " - " & MOD_Draw2DPlan.NODES(MOD_Draw2DPlan.WallPerimeters(i).SEGS(i1).N1).Name & ", " & MOD_Draw2DPlan.NODES(MOD_Draw2DPlan.WallPerimeters(i).SEGS(i1).N2).Name
                                TR.Nodes(j).Nodes(4).Nodes(i).Nodes.Add(T)
                            Next i1
                        Next i
                    Catch ex As Exception

                    End Try

                End If
            Catch ex As Exception

            End Try
            'U;PDATE WALES SEGMENTS
            Try
                ' Code 14 labels wale segments the same way, with both end-node names taken from
                ' MOD_Draw2DPlan.NODES.
                If (UpdateALL Or (UpdateItem1 = 14)) Then
                    j = 9 - n_pl

                    Try
                        TR.Nodes(j).Nodes(5).Nodes.Clear()
                    Catch ex As Exception

                    End Try

                    Try
                        m1 = MOD_Draw2DPlan.WaleSegments.GetUpperBound(0)

                        For i = 0 To m1
                            T = i & ": " & MOD_Draw2DPlan.WaleSegments(i).Name & " - " & MOD_Draw2DPlan.NODES(MOD_Draw2DPlan.WaleSegments(i).N1).Name & ", " & MOD_Draw2DPlan.NODES(MOD_Draw2DPlan.WaleSegments(i).N2).Name
                            TR.Nodes(j).Nodes(5).Nodes.Add(T)
                            TR.Nodes(j).Nodes(5).Nodes(i).ImageIndex = TR.Nodes(j).Nodes(5).ImageIndex
                            TR.Nodes(j).Nodes(5).Nodes(i).SelectedImageIndex = TR.Nodes(j).Nodes(5).ImageIndex
                        Next i

                    Catch ex As Exception

                    End Try
                End If
            Catch ex As Exception

            End Try

            'UPDATE ANCHORS 3D
            Try
                ' Code 15 lists MOD_Draw2DPlan.Anchors3D into child 6 of node 9.
                If (UpdateALL Or (UpdateItem1 = 15)) Then
                    j = 9 - n_pl

                    Try
                        TR.Nodes(j).Nodes(6).Nodes.Clear()
                    Catch ex As Exception

                    End Try

                    Try

                        m1 = MOD_Draw2DPlan.Anchors3D.GetUpperBound(0)


                        For i = 0 To m1
                            T = i & ": " & MOD_Draw2DPlan.Anchors3D(i).Name
                            TR.Nodes(j).Nodes(6).Nodes.Add(T)
                            TR.Nodes(j).Nodes(6).Nodes(i).ImageIndex = TR.Nodes(j).Nodes(6).ImageIndex
                            TR.Nodes(j).Nodes(6).Nodes(i).SelectedImageIndex = TR.Nodes(j).Nodes(6).ImageIndex
                        Next i

                    Catch ex As Exception

                    End Try

                End If
            Catch ex As Exception

            End Try

            'UPDATE struts
            Try
                ' Code 16 lists MOD_Draw2DPlan.Struts3D into child 7 of node 9.
                If (UpdateALL Or (UpdateItem1 = 16)) Then
                    j = 9 - n_pl

                    Try
                        TR.Nodes(j).Nodes(7).Nodes.Clear()
                    Catch ex As Exception

                    End Try

                    Try

                        m1 = MOD_Draw2DPlan.Struts3D.GetUpperBound(0)


                        For i = 0 To m1
                            T = i & ": " & MOD_Draw2DPlan.Struts3D(i).Name
                            TR.Nodes(j).Nodes(7).Nodes.Add(T)
                            TR.Nodes(j).Nodes(7).Nodes(i).ImageIndex = TR.Nodes(j).Nodes(7).ImageIndex
                            TR.Nodes(j).Nodes(7).Nodes(i).SelectedImageIndex = TR.Nodes(j).Nodes(7).ImageIndex
                        Next i
                    Catch ex As Exception

                    End Try
                End If
            Catch ex As Exception

            End Try

            'UPDATE 2D slabs
            Try
                ' Code 17 lists MOD_Draw2DPlan.Slabs3D into child 8, the last plan group.
                If (UpdateALL Or (UpdateItem1 = 17)) Then

                    j = 9 - n_pl

                    Try
                        TR.Nodes(j).Nodes(8).Nodes.Clear()
                    Catch ex As Exception

                    End Try

                    Try

                        m1 = MOD_Draw2DPlan.Slabs3D.GetUpperBound(0)


                        For i = 0 To m1
                            T = i & ": " & MOD_Draw2DPlan.Slabs3D(i).Name
                            TR.Nodes(j).Nodes(8).Nodes.Add(T)
                            TR.Nodes(j).Nodes(8).Nodes(i).ImageIndex = TR.Nodes(j).Nodes(8).ImageIndex
                            TR.Nodes(j).Nodes(8).Nodes(i).SelectedImageIndex = TR.Nodes(j).Nodes(8).ImageIndex
                        Next i

                    Catch ex As Exception

                    End Try

                End If
            Catch ex As Exception

            End Try



        End If     'enable3ditems

        'update uniform area surcharges
        Try
            ' Surcharge items sit under top node 8 in child order 0 uniform area, 1 point loads, 2
            ' vehicles, 3 grids. Codes 18 to 21 do not follow that order: 19 fills child 3, 20
            ' fills child 1 and 21 fills child 2. These blocks run regardless of Enable3Ditems.
            If (UpdateALL Or (UpdateItem1 = 18)) Then

                j = 8 - n_pl

                Try
                    TR.Nodes(j).Nodes(0).Nodes.Clear()
                Catch ex As Exception

                End Try

                ' This loop has no catch of its own. A failure is caught by the enclosing Try and
                ' leaves the group partly filled, the same outcome as in the other blocks.
                m1 = MOD_Surcharges.UniformAreaSurcharges.GetUpperBound(0)

                For i = 0 To m1
                    T = i & ": " & MOD_Surcharges.UniformAreaSurcharges(i).Name
                    TR.Nodes(j).Nodes(0).Nodes.Add(T)
                    TR.Nodes(j).Nodes(0).Nodes(i).ImageIndex = TR.Nodes(j).Nodes(0).ImageIndex
                    TR.Nodes(j).Nodes(0).Nodes(i).SelectedImageIndex = TR.Nodes(j).Nodes(0).ImageIndex
                Next i


            End If
        Catch ex As Exception

        End Try

        'update surcharge grid
        Try
            ' Code 19 lists SurchargeGrids into child 3, the last surcharge group.
            If (UpdateALL Or (UpdateItem1 = 19)) Then

                j = 8 - n_pl

                Try
                    TR.Nodes(j).Nodes(3).Nodes.Clear()
                Catch ex As Exception

                End Try

                m1 = MOD_Surcharges.SurchargeGrids.GetUpperBound(0)

                For i = 0 To m1
                    T = i & ": " & MOD_Surcharges.SurchargeGrids(i).Name
                    TR.Nodes(j).Nodes(3).Nodes.Add(T)
                    TR.Nodes(j).Nodes(3).Nodes(i).ImageIndex = TR.Nodes(j).Nodes(3).ImageIndex
                    TR.Nodes(j).Nodes(3).Nodes(i).SelectedImageIndex = TR.Nodes(j).Nodes(3).ImageIndex
                Next i

            End If
        Catch ex As Exception

        End Try

        'update surcharge point loads
        Try
            ' Code 20 lists PointLoads into child 1.
            If (UpdateALL Or (UpdateItem1 = 20)) Then

                j = 8 - n_pl

                Try
                    TR.Nodes(j).Nodes(1).Nodes.Clear()
                Catch ex As Exception

                End Try

                m1 = MOD_Surcharges.PointLoads.GetUpperBound(0)

                For i = 0 To m1
                    T = i & ": " & MOD_Surcharges.PointLoads(i).Name
                    TR.Nodes(j).Nodes(1).Nodes.Add(T)
                    TR.Nodes(j).Nodes(1).Nodes(i).ImageIndex = TR.Nodes(j).Nodes(1).ImageIndex
                    TR.Nodes(j).Nodes(1).Nodes(i).SelectedImageIndex = TR.Nodes(j).Nodes(1).ImageIndex
                Next i

            End If
        Catch ex As Exception

        End Try

        'update vehicles
        Try
            ' Code 21 lists Vehicles into child 2, reading each vehicle's lowercase name member.
            If (UpdateALL Or (UpdateItem1 = 21)) Then

                j = 8 - n_pl

                Try
                    TR.Nodes(j).Nodes(2).Nodes.Clear()
                Catch ex As Exception

                End Try

                m1 = MOD_Surcharges.Vehicles.GetUpperBound(0)

                For i = 0 To m1
                    T = i & ": " & MOD_Surcharges.Vehicles(i).name
                    TR.Nodes(j).Nodes(2).Nodes.Add(T)
                    TR.Nodes(j).Nodes(2).Nodes(i).ImageIndex = TR.Nodes(j).Nodes(2).ImageIndex
                    TR.Nodes(j).Nodes(2).Nodes(i).SelectedImageIndex = TR.Nodes(j).Nodes(2).ImageIndex
                Next i

            End If
        Catch ex As Exception

        End Try

        'SECTIONS
        If Not EnableOnlyTrench Then
            Try
                ' Code 22 lists WallSections directly under top node 4, and each item takes that
                ' node's image.
                j = 4
                If UpdateALL Or UpdateItem1 = 22 Then

                    Try
                        TR.Nodes(j).Nodes.Clear()
                    Catch ex As Exception

                    End Try

                    m1 = WallSections.GetUpperBound(0)

                    For i = 0 To m1
                        T = i & ": " & WallSections(i).Name
                        TR.Nodes(j).Nodes.Add(T)
                        TR.Nodes(j).Nodes(i).ImageIndex = TR.Nodes(j).ImageIndex
                        TR.Nodes(j).Nodes(i).SelectedImageIndex = TR.Nodes(j).ImageIndex
                    Next i
                End If
            Catch ex As Exception
            End Try
        End If
        'STEEL
        If Not EnableOnlyTrench Then
            ' j = 3 is set once, outside any code check. The steel, concrete, rebar, user-material
            ' and timber blocks below all reuse it for top node 3.
            j = 3
            Try
                ' Code 24 lists Steel into child 0 of the materials node.
                If UpdateALL Or UpdateItem1 = 24 Then

                    Try
                        TR.Nodes(j).Nodes(0).Nodes.Clear()
                    Catch ex As Exception

                    End Try

                    m1 = Steel.GetUpperBound(0)

                    For i = 0 To m1
                        T = i & ": " & Steel(i).Name
                        TR.Nodes(j).Nodes(0).Nodes.Add(T)
                        TR.Nodes(j).Nodes(0).Nodes(i).ImageIndex = TR.Nodes(j).Nodes(0).ImageIndex
                        TR.Nodes(j).Nodes(0).Nodes(i).SelectedImageIndex = TR.Nodes(j).Nodes(0).ImageIndex
                    Next i
                End If
            Catch ex As Exception
            End Try

            Try
                'CONCRETE
                If UpdateALL Or UpdateItem1 = 25 Then

                    Try
                        TR.Nodes(j).Nodes(1).Nodes.Clear()
                    Catch ex As Exception

                    End Try

                    ' Code 25 lists Concrete into child 1.
                    m1 = Concrete.GetUpperBound(0)

                    For i = 0 To m1
                        T = i & ": " & Concrete(i).Name
                        TR.Nodes(j).Nodes(1).Nodes.Add(T)
                        TR.Nodes(j).Nodes(1).Nodes(i).ImageIndex = TR.Nodes(j).Nodes(1).ImageIndex
                        TR.Nodes(j).Nodes(1).Nodes(i).SelectedImageIndex = TR.Nodes(j).Nodes(1).ImageIndex
                    Next i
                End If
            Catch ex As Exception
            End Try

            Try

                ' Code 26 lists RebarSteel into child 2.
                If UpdateALL Or UpdateItem1 = 26 Then

                    Try
                        TR.Nodes(j).Nodes(2).Nodes.Clear()
                    Catch ex As Exception

                    End Try

                    m1 = RebarSteel.GetUpperBound(0)

                    For i = 0 To m1
                        T = i & ": " & RebarSteel(i).Name
                        TR.Nodes(j).Nodes(2).Nodes.Add(T)
                        TR.Nodes(j).Nodes(2).Nodes(i).ImageIndex = TR.Nodes(j).Nodes(2).ImageIndex
                        TR.Nodes(j).Nodes(2).Nodes(i).SelectedImageIndex = TR.Nodes(j).Nodes(2).ImageIndex
                    Next i
                End If
            Catch ex As Exception
            End Try

            Try
                'USER MESH
                If UpdateALL Or UpdateItem1 = 27 Then

                    Try
                        TR.Nodes(j).Nodes(3).Nodes.Clear()
                    Catch ex As Exception

                    End Try

                    ' Code 27 lists UserMat into child 3.
                    m1 = UserMat.GetUpperBound(0)

                    For i = 0 To m1
                        T = i & ": " & UserMat(i).Name
                        TR.Nodes(j).Nodes(3).Nodes.Add(T)
                        TR.Nodes(j).Nodes(3).Nodes(i).ImageIndex = TR.Nodes(j).Nodes(3).ImageIndex
                        TR.Nodes(j).Nodes(3).Nodes(i).SelectedImageIndex = TR.Nodes(j).Nodes(3).ImageIndex
                    Next i


                End If
            Catch ex As Exception
            End Try

            'updating timber cross section
            Try
                ' Code 30 lists Timber into child 4, the last materials group. Like the other
                ' material groups, it is skipped entirely when EnableOnlyTrench is set.
                If UpdateALL Or UpdateItem1 = 30 Then

                    Try
                        TR.Nodes(j).Nodes(4).Nodes.Clear()
                    Catch ex As Exception

                    End Try

                    m1 = Timber.GetUpperBound(0)

                    For i = 0 To m1
                        T = i & ": " & Timber(i).Name
                        TR.Nodes(j).Nodes(4).Nodes.Add(T)
                        TR.Nodes(j).Nodes(4).Nodes(i).ImageIndex = TR.Nodes(j).Nodes(4).ImageIndex
                        TR.Nodes(j).Nodes(4).Nodes(i).SelectedImageIndex = TR.Nodes(j).Nodes(4).ImageIndex
                    Next i

                End If
            Catch ex As Exception
            End Try
        End If
    End Sub
End Module
