'REM  -----------------------------------------------------
'REM  form controls
'REM  -----------------------------------------------------
Partial Public Class DeepMainElegant
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Clicking the "to El" option selects automatic tieback method 3 and hands off to
    ''' AutoTBOptionClick, which does the storing, relabelling and resizing.
    ''' </summary>
    Private Sub RTB_AutoToEL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RTB_AutoToEL.Click
        AutoTBOptionClick(3)
    End Sub
    ''' <summary>
    ''' Stores the chosen automatic tieback method on a design section, shows the option's caption
    ''' in the RDROP_AutoTB drop-down, and, for index 0 or more, re-runs AutoSizeTiebackSupports on
    ''' that section. It then always calls ExamineAllLinks and refreshes the views. Example: index 3
    ''' stores 3, so the drop-down reads its Tag, a space, then the text of RTB_AutoToEL.
    ''' </summary>
    Private Sub AutoTBOptionClick(ByVal index As Integer)
        Dim MyText As String
        Dim i As Integer
        Dim b As Integer

        ' The section actually edited is the index returned by GetMyDSparent for the current
        ' nDesignSection, not nDesignSection itself. The analysis-type handlers below resolve
        ' their section the same way.
        i = nDesignSection
        i = GetMyDSparent(DesignSections, i)


        ' A failed assignment is swallowed. The Select below then reads whatever method the
        ' section already held, so the caption can differ from the clicked option.
        Try
            DesignSections(i).AutoTiebackMethod = index
        Catch ex As Exception
        End Try

        ' This is the fallback caption. Any stored method outside 0 to 3 keeps the RTB_Base text,
        ' because the Select has no Case Else.
        MyText = RTB_Base.Text

        Select Case DesignSections(i).AutoTiebackMethod

            Case 0 'italian
                MyText = RTB_AutoItalian.Text
            Case 1 'canadian
                MyText = RTB_AutoCanadian.Text
            Case 2 'to rock
                MyText = RTB_AutoToRock.Text
            Case 3 'to El
                MyText = RTB_AutoToEL.Text
        End Select

        ' The caption is built from the drop-down's Tag, a space, and the option's text, so the
        ' Tag must be non-null for ToString to succeed.
        RDROP_AutoTB.Text = RDROP_AutoTB.Tag.ToString & " " & MyText
        Try
            ' The boring used for sizing is looked up through the section's own BoringIndex. Any
            ' failure here, or inside AutoSizeTiebackSupports, is swallowed without a message.
            b = DesignSections(i).BoringIndex
            ' The negative-index guard lets a caller update the caption without resizing. The
            ' section's UseCustomLineMode flag is passed through unchanged.
            If index >= 0 Then AutoSizeTiebackSupports(DesignSections(i), Soils, Borings(b), index, DesignSections(i).UseCustomLineMode)
        Catch ex As Exception
        End Try
        ' Link examination, view refresh and repaint run even when the earlier steps failed, so
        ' the screen always reflects the section's current state.
        ExamineAllLinks(i, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Selects earthquake method 0 and shows its caption. Semirigid and Richards-Shi are the only
    ''' choices here that enable RTXT_EQ_B and disable RibbonGroupPanel_EQ4.
    ''' </summary>
    Private Sub RBTM_EQ_Semirigid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBTM_EQ_Semirigid.Click
        TLST_EQMethod_Select(0, Me.RBTM_EQ_Semirigid.Name.ToString)
        Dim myText As String
        ' LangNumber equal to 1 selects the Italian caption; any other value uses the English one.
        If LangNumber = 1 Then
            myText = "Semirigido"
        Else
            myText = "Semirigid"
        End If
        RTXT_EQ_B.Enabled = True
        CHK_EQ_FromHexc.Enabled = True
        RibbonGroupPanel_EQ4.Enabled = False
        ' Unlike the analysis-type caption, no space is inserted between the Tag and the method
        ' name.
        RibbonDrop_EQ_Method.Text = RibbonDrop_EQ_Method.Tag & myText
    End Sub

    ''' <summary>
    ''' Selects earthquake method 1. Its enabled/disabled pattern matches the Semirigid handler, and
    ''' its caption is the same in both languages.
    ''' </summary>
    Private Sub RBTM__EQ_RichardsShi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBTM__EQ_RichardsShi.Click
        TLST_EQMethod_Select(1, RBTM__EQ_RichardsShi.Name.ToString)
        Dim myText As String
        If LangNumber = 1 Then
            myText = "Richards-shi"
        Else
            myText = "Richards-shi"
        End If
        RTXT_EQ_B.Enabled = True
        RTXT_EQ_B.Enabled = True
        CHK_EQ_FromHexc.Enabled = True
        RibbonGroupPanel_EQ4.Enabled = False
        RibbonDrop_EQ_Method.Text = RibbonDrop_EQ_Method.Tag & myText
    End Sub

    ''' <summary>
    ''' Selects earthquake method 3, passing RBTM_EQ_WoodManual's name as the second argument to
    ''' TLST_EQMethod_Select.
    ''' </summary>
    Private Sub RBTM_EQ_User_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBTM_EQ_User.Click
        TLST_EQMethod_Select(3, RBTM_EQ_WoodManual.Name.ToString)
        Dim myText As String
        If LangNumber = 1 Then
            myText = "Utente"
        Else
            myText = "User"
        End If
        ' Methods 3, 4, 5 and 6 and the rigid choice all disable RTXT_EQ_B. Methods 3, 5 and 6 and
        ' the rigid choice enable the EQ4 panel.
        RTXT_EQ_B.Enabled = False
        RTXT_EQ_B.Enabled = False
        CHK_EQ_FromHexc.Enabled = True
        RibbonGroupPanel_EQ4.Enabled = True
        RibbonDrop_EQ_Method.Text = RibbonDrop_EQ_Method.Tag & myText
    End Sub

    ''' <summary>
    ''' Selects earthquake method 4. This is the one choice in this file that disables both
    ''' RTXT_EQ_B and the EQ4 panel.
    ''' </summary>
    Private Sub RBTM_EQ_WoodAuto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBTM_EQ_WoodAuto.Click
        TLST_EQMethod_Select(4, RBTM_EQ_WoodAuto.Name.ToString)
        Dim myText As String
        If LangNumber = 1 Then
            myText = "Auto"
        Else
            myText = "Wood, Auto"
        End If
        RTXT_EQ_B.Enabled = False
        RTXT_EQ_B.Enabled = False
        CHK_EQ_FromHexc.Enabled = True
        RibbonGroupPanel_EQ4.Enabled = False
        RibbonDrop_EQ_Method.Text = RibbonDrop_EQ_Method.Tag & myText
    End Sub

    ''' <summary>
    ''' PressedChanged fires on both press and release, and this handler applies method 6 only on
    ''' press.
    ''' </summary>
    Private Sub RBTM_EQ_WoodManual_PressedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBTM_EQ_WoodManual.PressedChanged
        If Not RBTM_EQ_WoodManual.Pressed Then Exit Sub
        ' Method 6 is applied only on press, then the same field toggles as method 3 follow:
        ' RTXT_EQ_B off, EQ4 panel on.
        TLST_EQMethod_Select(6, RBTM_EQ_WoodManual.Name.ToString)
        Dim myText As String
        If LangNumber = 1 Then
            myText = "Auto+Utente"
        Else
            myText = "Wood, manual"
        End If
        RTXT_EQ_B.Enabled = False
        RTXT_EQ_B.Enabled = False
        CHK_EQ_FromHexc.Enabled = True
        RibbonGroupPanel_EQ4.Enabled = True
        RibbonDrop_EQ_Method.Text = RibbonDrop_EQ_Method.Tag & myText
    End Sub

    ''' <summary>
    ''' Selects earthquake method 5 and, like method 3, passes RBTM_EQ_WoodManual's name rather than
    ''' its own.
    ''' </summary>
    Private Sub RBTM_EQ_Mononobe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBTM_EQ_Mononobe.Click
        TLST_EQMethod_Select(5, RBTM_EQ_WoodManual.Name.ToString)
        Dim myText As String
        If LangNumber = 1 Then
            myText = "MO"
        Else
            myText = "Mononobe"
        End If
        RTXT_EQ_B.Enabled = False
        RTXT_EQ_B.Enabled = False
        CHK_EQ_FromHexc.Enabled = True
        RibbonGroupPanel_EQ4.Enabled = True
        RibbonDrop_EQ_Method.Text = RibbonDrop_EQ_Method.Tag & myText
    End Sub

    ''' <summary>
    ''' The rigid choice carries no method number and goes through TLST_EQMethod_SelectRigid
    ''' instead. The remaining UI toggles match methods 3 and 5.
    ''' </summary>
    Private Sub RBTM_EQ_Rigid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBTM_EQ_Rigid.Click
        TLST_EQMethod_SelectRigid(RBTM_EQ_Rigid.Name.ToString)
        Dim myText As String
        If LangNumber = 1 Then
            myText = "Wood"
        Else
            myText = "Rigid (Wood)"
        End If
        RTXT_EQ_B.Enabled = False
        RTXT_EQ_B.Enabled = False
        CHK_EQ_FromHexc.Enabled = True
        RibbonGroupPanel_EQ4.Enabled = True
        RibbonDrop_EQ_Method.Text = RibbonDrop_EQ_Method.Tag & myText
    End Sub

    ''' <summary>
    ''' Sets every stage of the resolved section to conventional-only analysis (UseConventional
    ''' True, UseSprings False). It then updates the drop-down image and caption and refreshes links
    ''' and views.
    ''' </summary>
    Private Sub RBTM_Analysis_Conventional_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBTM_Analysis_Conventional.Click
        Dim MyText As String
        Dim bUseConventional As Boolean
        Dim bUseSprings As Boolean
        Dim i As Integer
        Dim j As Integer

        j = nDesignSection
        j = GetMyDSparent(DesignSections, j)

        MyText = "Conventional"
        bUseConventional = True
        bUseSprings = False
        ' The button's normal-state small and large images are copied onto the drop-down, so the
        ' drop-down shows which analysis type is active.
        RibbonDrop_AnalysisType.SmallImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, RBTM_Analysis_Conventional.SmallImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
        RibbonDrop_AnalysisType.LargeImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, RBTM_Analysis_Conventional.LargeImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
        ' An exception in the loop is swallowed. Stages after the failing index keep their old
        ' flags, and the ribbons and caption are still updated.
        Try
            For i = 0 To DesignSections(j).Stages.GetUpperBound(0)
                DesignSections(j).Stages(i).UseConventional = bUseConventional
                DesignSections(j).Stages(i).UseSprings = bUseSprings
                ' Right-wall stages are mirrored only when UseRightWall is set and MyWall has an
                ' upper bound above 0. StagesR is indexed with the same i as Stages, so it needs
                ' at least as many entries. Both operands of And are always evaluated.
                If DesignSections(j).UseRightWall And DesignSections(j).MyWall.GetUpperBound(0) > 0 Then
                    DesignSections(j).StagesR(i).UseConventional = DesignSections(j).Stages(i).UseConventional
                    DesignSections(j).StagesR(i).UseSprings = DesignSections(j).Stages(i).UseSprings
                End If
            Next
        Catch ex As Exception
        End Try
        ' Ribbon enabling depends only on the conventional flag. It is called after the loop so it
        ' sees the section with its stages already updated.
        EnableConventionalRibbons(bUseConventional, DesignSections(j))


        ' The analysis-type caption has a space between Tag and text, unlike the earthquake-method
        ' caption.
        RibbonDrop_AnalysisType.Text = RibbonDrop_AnalysisType.Tag & " " & MyText
        ExamineAllLinks(j, DesignSections)
        Try
            refreshViews()
        Catch ex As Exception
        End Try
        Me.Invalidate()


    End Sub

    ''' <summary>
    ''' Same flow as the conventional handler, but with UseConventional False and UseSprings True
    ''' for every stage.
    ''' </summary>
    Private Sub RBTM_Analysis_Paratie_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBTM_Analysis_Paratie.Click
        Dim MyText As String
        Dim bUseConventional As Boolean
        Dim bUseSprings As Boolean
        Dim i As Integer
        Dim j As Integer

        j = nDesignSection
        j = GetMyDSparent(DesignSections, j)

        MyText = "Paratie"
        bUseConventional = False
        bUseSprings = True
        RibbonDrop_AnalysisType.SmallImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, RBTM_Analysis_Paratie.SmallImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
        RibbonDrop_AnalysisType.LargeImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, RBTM_Analysis_Paratie.LargeImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
        Try
            For i = 0 To DesignSections(j).Stages.GetUpperBound(0)
                DesignSections(j).Stages(i).UseConventional = bUseConventional
                DesignSections(j).Stages(i).UseSprings = bUseSprings
                If DesignSections(j).UseRightWall And DesignSections(j).MyWall.GetUpperBound(0) > 0 Then
                    DesignSections(j).StagesR(i).UseConventional = DesignSections(j).Stages(i).UseConventional
                    DesignSections(j).StagesR(i).UseSprings = DesignSections(j).Stages(i).UseSprings
                End If
            Next
        Catch ex As Exception
        End Try
        EnableConventionalRibbons(bUseConventional, DesignSections(j))

        RibbonDrop_AnalysisType.Text = RibbonDrop_AnalysisType.Tag & " " & MyText
        ExamineAllLinks(j, DesignSections)
        Try
            refreshViews()
        Catch ex As Exception
        End Try
        Me.Invalidate()

    End Sub

    ''' <summary>
    ''' Same flow again, with both flags True, so each stage is set for conventional and spring
    ''' analysis together.
    ''' </summary>
    Private Sub RBTM_Analysis_Both_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBTM_Analysis_Both.Click
        Dim MyText As String
        Dim bUseConventional As Boolean
        Dim bUseSprings As Boolean
        Dim i As Integer
        Dim j As Integer

        j = nDesignSection
        j = GetMyDSparent(DesignSections, j)

        MyText = "Conv. - Paratie"
        bUseConventional = True
        bUseSprings = True
        RibbonDrop_AnalysisType.SmallImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, RBTM_Analysis_Both.SmallImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
        RibbonDrop_AnalysisType.LargeImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, RBTM_Analysis_Both.LargeImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
        Try
            For i = 0 To DesignSections(j).Stages.GetUpperBound(0)
                DesignSections(j).Stages(i).UseConventional = bUseConventional
                DesignSections(j).Stages(i).UseSprings = bUseSprings
                If DesignSections(j).UseRightWall And DesignSections(j).MyWall.GetUpperBound(0) > 0 Then
                    DesignSections(j).StagesR(i).UseConventional = DesignSections(j).Stages(i).UseConventional
                    DesignSections(j).StagesR(i).UseSprings = DesignSections(j).Stages(i).UseSprings
                End If
            Next
        Catch ex As Exception
        End Try
        EnableConventionalRibbons(bUseConventional, DesignSections(j))


        RibbonDrop_AnalysisType.Text = RibbonDrop_AnalysisType.Tag & " " & MyText
        ExamineAllLinks(j, DesignSections)
        Try
            refreshViews()
        Catch ex As Exception
        End Try
        Me.Invalidate()


    End Sub

    ''' <summary>
    ''' Builds the quick-calculation options form for the current section's StageCur. Any exception
    ''' from the constructor is ignored, and the views are refreshed and repainted either way.
    ''' </summary>
    Private Sub BTN_SelectSoilCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_SelectSoilCode.Click

        Try
            ' The section is indexed by nDesignSection directly here, and that same index is
            ' passed as the fourth argument, along with the flags False, True and the value 15.
            Dim FRM_QuickCalcOptions As New FRM_QuickCalcOptions(DesignSections(nDesignSection).StageCur, False, True, nDesignSection, 15)
        Catch ex As Exception
        End Try
        refreshViews()
        Me.Invalidate()


    End Sub

    ''' <summary>
    ''' Clears the soil code: index 0, subindex 0, and both analysis flags False. It asks whether to
    ''' apply this to all stages, then applies the choice and resets the section's calculated
    ''' results.
    ''' </summary>
    Private Sub RBTM_SCODE_None_Click(sender As Object, e As EventArgs) Handles RBTM_SCODE_None.Click
        Dim i As Integer
        Dim myResult As Integer
        Dim MyMessage As String
        Dim MyText As String
        Dim MyCaption As String
        Dim MyIndex As Integer
        Dim MySubindex As Integer
        Dim bUseConventional As Boolean
        Dim bUseSprings As Boolean

        MyIndex = 0
        MySubindex = 0
        bUseConventional = False
        bUseSprings = False
        i = -1
        MyText = "None"
        ' The English caption is the default and is replaced only when LangNumber is 1. The
        ' message itself is set in both branches.
        MyCaption = "Trench: Warning"

        If LangNumber = 1 Then
            MyCaption = "ParatiePlus: Avviso"
            MyMessage = "Si desidera applicare queste condizioni a tutte le fasi?"
        Else
            MyMessage = "Would you like to apply these conditions to all stages?"
        End If

        ' The Yes/No answer is not checked here. Its MsgBox result value (Yes = 6, No = 7) is
        ' forwarded to AnalisysCodeSelection, which performs the code selection whichever button
        ' is pressed.
        myResult = MsgBox(MyMessage, MsgBoxStyle.YesNo, MyCaption)


        ' Only the values held after the dialog reach AnalisysCodeSelection. The earlier
        ' assignments above are overwritten before use.
        bUseConventional = False
        bUseSprings = False

        RibbonDrop_SCODE.SmallImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, RBTM_SCODE_None.SmallImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
        RibbonDrop_SCODE.LargeImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, RBTM_SCODE_None.LargeImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
        ' The soil-code handlers act on nDesignSection directly, without the GetMyDSparent lookup
        ' used by the analysis-type handlers.
        AnalisysCodeSelection(MyIndex, MySubindex, myResult, bUseConventional, bUseSprings, nDesignSection)
        ' In this handler the calculated results are reset before the label changes. The other
        ' soil-code handlers set the label first; the order has no effect on the data passed.
        ResetCalculatedDesignSection(DesignSections(nDesignSection), False)

        LABEL_SOILCODE.Text = LABEL_SOILCODE.Tag & MyText

        refreshViews()
        Me.Invalidate()

    End Sub

    ''' <summary>
    ''' Applies index 2, subindex 0, with conventional analysis on and springs off. The local i is
    ''' set but not passed on.
    ''' </summary>
    Private Sub RBTM_SCODE_EUR1_Click(sender As Object, e As EventArgs) Handles RBTM_SCODE_EUR1.Click
        Dim i As Integer
        Dim myResult As Integer
        Dim MyMessage As String
        Dim MyText As String
        Dim MyCaption As String
        Dim MyIndex As Integer
        Dim MySubindex As Integer
        Dim bUseConventional As Boolean
        Dim bUseSprings As Boolean

        MyIndex = 0
        MySubindex = 0
        bUseConventional = False
        bUseSprings = False
        i = 0
        MyText = "EC7-07, DA-1/1"
        MyCaption = "Trench: Warning"

        If LangNumber = 1 Then
            MyCaption = "ParatiePlus: Avviso"
            MyMessage = "Si desidera applicare queste condizioni a tutte le fasi?"
        Else
            MyMessage = "Would you like to apply these conditions to all stages?"
        End If

        myResult = MsgBox(MyMessage, MsgBoxStyle.YesNo, MyCaption)

        ' The values set after the dialog decide what is applied: here index 2, subindex 0,
        ' conventional True.
        bUseConventional = True
        bUseSprings = False
        MyIndex = 2
        MySubindex = 0

        RibbonDrop_SCODE.SmallImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, RBTM_SCODE_EUR1.SmallImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
        RibbonDrop_SCODE.LargeImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, RBTM_SCODE_EUR1.LargeImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
        AnalisysCodeSelection(MyIndex, MySubindex, myResult, bUseConventional, bUseSprings, nDesignSection)

        LABEL_SOILCODE.Text = LABEL_SOILCODE.Tag & MyText

        ResetCalculatedDesignSection(DesignSections(nDesignSection), False)

        refreshViews()
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Same flow as the previous handler with index 2 and subindex 1. Only the subindex, caption
    ''' and image differ from it.
    ''' </summary>
    Private Sub RBTM_SCODE_EUR2_Click(sender As Object, e As EventArgs) Handles RBTM_SCODE_EUR2.Click
        Dim i As Integer
        Dim myResult As Integer
        Dim MyMessage As String
        Dim MyText As String
        Dim MyCaption As String
        Dim MyIndex As Integer
        Dim MySubindex As Integer
        Dim bUseConventional As Boolean
        Dim bUseSprings As Boolean

        MyIndex = 0
        MySubindex = 0
        bUseConventional = False
        bUseSprings = False
        i = 1
        MyText = "EC7-07, DA-1/2"
        MyCaption = "Trench: Warning"

        If LangNumber = 1 Then
            MyCaption = "ParatiePlus: Avviso"
            MyMessage = "Si desidera applicare queste condizioni a tutte le fasi?"
        Else
            MyMessage = "Would you like to apply these conditions to all stages?"
        End If

        myResult = MsgBox(MyMessage, MsgBoxStyle.YesNo, MyCaption)

        MyIndex = 2
        MySubindex = 1
        bUseConventional = True
        bUseSprings = False

        RibbonDrop_SCODE.SmallImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, RBTM_SCODE_EUR2.SmallImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
        RibbonDrop_SCODE.LargeImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, RBTM_SCODE_EUR2.LargeImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
        AnalisysCodeSelection(MyIndex, MySubindex, myResult, bUseConventional, bUseSprings, nDesignSection)

        LABEL_SOILCODE.Text = LABEL_SOILCODE.Tag & MyText

        ResetCalculatedDesignSection(DesignSections(nDesignSection), False)

        refreshViews()
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Applies index 3, subindex 0, with conventional analysis on and springs off. It follows the
    ''' same prompt, select, label and reset order as the other handlers.
    ''' </summary>
    Private Sub RBTM_SCODE_ITA1_Click(sender As Object, e As EventArgs) Handles RBTM_SCODE_ITA1.Click
        Dim i As Integer
        Dim myResult As Integer
        Dim MyMessage As String
        Dim MyText As String
        Dim MyCaption As String
        Dim MyIndex As Integer
        Dim MySubindex As Integer
        Dim bUseConventional As Boolean
        Dim bUseSprings As Boolean

        MyIndex = 0
        MySubindex = 0
        bUseConventional = False
        bUseSprings = False

        MyText = "DM08-ITA: APP1-A"
        MyCaption = "Trench: Warning"

        If LangNumber = 1 Then
            MyCaption = "ParatiePlus: Avviso"
            MyMessage = "Si desidera applicare queste condizioni a tutte le fasi?"
        Else
            MyMessage = "Would you like to apply these conditions to all stages?"
        End If

        myResult = MsgBox(MyMessage, MsgBoxStyle.YesNo, MyCaption)

        MyIndex = 3
        MySubindex = 0
        bUseConventional = True
        bUseSprings = False

        RibbonDrop_SCODE.SmallImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, RBTM_SCODE_ITA1.SmallImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
        RibbonDrop_SCODE.LargeImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, RBTM_SCODE_ITA1.LargeImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
        AnalisysCodeSelection(MyIndex, MySubindex, myResult, bUseConventional, bUseSprings, nDesignSection)

        LABEL_SOILCODE.Text = LABEL_SOILCODE.Tag & MyText

        ResetCalculatedDesignSection(DesignSections(nDesignSection), False)

        refreshViews()
        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' Index 3, subindex 1. This differs from the preceding handler only in subindex, label text
    ''' and image.
    ''' </summary>
    Private Sub RBTM_SCODE_ITA2_Click(sender As Object, e As EventArgs) Handles RBTM_SCODE_ITA2.Click
        Dim i As Integer
        Dim myResult As Integer
        Dim MyMessage As String
        Dim MyText As String
        Dim MyCaption As String
        Dim MyIndex As Integer
        Dim MySubindex As Integer
        Dim bUseConventional As Boolean
        Dim bUseSprings As Boolean

        MyIndex = 0
        MySubindex = 0
        bUseConventional = False
        bUseSprings = False

        MyText = "DM08-ITA: APP1-B"
        MyCaption = "Trench: Warning"

        If LangNumber = 1 Then
            MyCaption = "ParatiePlus: Avviso"
            MyMessage = "Si desidera applicare queste condizioni a tutte le fasi?"
        Else
            MyMessage = "Would you like to apply these conditions to all stages?"
        End If

        myResult = MsgBox(MyMessage, MsgBoxStyle.YesNo, MyCaption)

        MyIndex = 3
        MySubindex = 1
        bUseConventional = True
        bUseSprings = False

        RibbonDrop_SCODE.SmallImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, RBTM_SCODE_ITA2.SmallImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
        RibbonDrop_SCODE.LargeImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, RBTM_SCODE_ITA2.LargeImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
        AnalisysCodeSelection(MyIndex, MySubindex, myResult, bUseConventional, bUseSprings, nDesignSection)

        LABEL_SOILCODE.Text = LABEL_SOILCODE.Tag & MyText

        ResetCalculatedDesignSection(DesignSections(nDesignSection), False)

        refreshViews()
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Index 3, subindex 2, again conventional-only. This is the last of the soil-code choices
    ''' sharing index 3.
    ''' </summary>
    Private Sub RBTM_SCODE_ITA3_Click(sender As Object, e As EventArgs) Handles RBTM_SCODE_ITA3.Click
        Dim i As Integer
        Dim myResult As Integer
        Dim MyMessage As String
        Dim MyText As String
        Dim MyCaption As String
        Dim MyIndex As Integer
        Dim MySubindex As Integer
        Dim bUseConventional As Boolean
        Dim bUseSprings As Boolean

        MyIndex = 0
        MySubindex = 0
        bUseConventional = False
        bUseSprings = False

        MyText = "DM08-ITA: EQK"
        MyCaption = "Trench: Warning"

        If LangNumber = 1 Then
            MyCaption = "ParatiePlus: Avviso"
            MyMessage = "Si desidera applicare queste condizioni a tutte le fasi?"
        Else
            MyMessage = "Would you like to apply these conditions to all stages?"
        End If

        myResult = MsgBox(MyMessage, MsgBoxStyle.YesNo, MyCaption)

        MyIndex = 3
        MySubindex = 2
        bUseConventional = True
        bUseSprings = False

        RibbonDrop_SCODE.SmallImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, RBTM_SCODE_ITA3.SmallImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
        RibbonDrop_SCODE.LargeImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, RBTM_SCODE_ITA3.LargeImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
        AnalisysCodeSelection(MyIndex, MySubindex, myResult, bUseConventional, bUseSprings, nDesignSection)

        LABEL_SOILCODE.Text = LABEL_SOILCODE.Tag & MyText

        ' The reset runs after AnalisysCodeSelection, so the cleared results correspond to the
        ' newly chosen code settings.
        ResetCalculatedDesignSection(DesignSections(nDesignSection), False)

        refreshViews()
        Me.Invalidate()
    End Sub

End Class
