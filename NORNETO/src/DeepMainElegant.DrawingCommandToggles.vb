Partial Public Class DeepMainElegant

#Region "Drawing-command toggles"

    ''' <summary>
    ''' These ribbon toggles only pass their command name (as registered in the DeepCommand list)
    ''' and their pressed state to PushButton, like the other drawing toggles.
    ''' </summary>
    Private Sub BTN_PrescribedConditions_Click(sender As Object, e As EventArgs) Handles BTN_PrescribedConditions.Click
        ' Only BTN_PrescribedConditions is bound here, so no toolbar twin needs keeping in step,
        ' and the handler reads the control's own Pressed rather than sender. Unlike the display
        ' toggles, it calls no refreshViews itself.
        PushButton("PushAddPrescribed", BTN_PrescribedConditions.Pressed)
    End Sub

    ''' <summary>
    ''' PushButton receives the string, not the control name, so renaming the control leaves the
    ''' command unchanged.
    ''' </summary>
    Private Sub btnAddTieback_Click(sender As Object, e As EventArgs) Handles btnAddTieback.Click
        PushButton("PushAddTieback", btnAddTieback.Pressed)
    End Sub

    Private Sub btnAddStrut_Click(sender As Object, e As EventArgs) Handles btnAddStrut.Click
        PushButton("PushAddStrut", btnAddStrut.Pressed)
    End Sub

    Private Sub btnAddRaker_Click(sender As Object, e As EventArgs) Handles btnAddRaker.Click
        PushButton("PushAddRaker", btnAddRaker.Pressed)
    End Sub

    Private Sub btnAddSlab_Click(sender As Object, e As EventArgs) Handles btnAddSlab.Click
        PushButton("PushAddSlab", btnAddSlab.Pressed)
    End Sub

    Private Sub btnAddFixity_Click(sender As Object, e As EventArgs) Handles btnAddFixity.Click
        PushButton("PushAddFixity", btnAddFixity.Pressed)
    End Sub

    Private Sub btnAddSpring_Click(sender As Object, e As EventArgs) Handles btnAddSpring.Click
        PushButton("PushAddSpring", btnAddSpring.Pressed)
    End Sub

    ''' <summary>
    ''' btnToolSurcharge sends "PushAddSurcharge", a name apart from the wall surcharge below, so
    ''' the two buttons reach separate commands.
    ''' </summary>
    Private Sub btnToolSurcharge_Click(sender As Object, e As EventArgs) Handles btnToolSurcharge.Click
        PushButton("PushAddSurcharge", btnToolSurcharge.Pressed)
    End Sub

    Private Sub btnToolPointLoad_Click(sender As Object, e As EventArgs) Handles btnToolPointLoad.Click
        PushButton("PushAddPointLoad", btnToolPointLoad.Pressed)
    End Sub

    ''' <summary>
    ''' The wall-load pair sends names prefixed PushAddWall, kept distinct from the surcharge and
    ''' point load above.
    ''' </summary>
    Private Sub btnAddWallSurcharge_Click(sender As Object, e As EventArgs) Handles btnAddWallSurcharge.Click
        PushButton("PushAddWallSurcharge", btnAddWallSurcharge.Pressed)
    End Sub

    Private Sub btnAddWallLineLoad_Click(sender As Object, e As EventArgs) Handles btnAddWallLineLoad.Click
        PushButton("PushAddWallLineLoad", btnAddWallLineLoad.Pressed)
    End Sub

    ''' <summary>
    ''' The control name carries a 2, but the command sent is plain "PushExcavate"; the backfill
    ''' button below follows the same pattern.
    ''' </summary>
    Private Sub btnToolExcavate2_Click(sender As Object, e As EventArgs) Handles btnToolExcavate2.Click
        PushButton("PushExcavate", btnToolExcavate2.Pressed)
    End Sub

    Private Sub btnToolBackfill2_Click(sender As Object, e As EventArgs) Handles btnToolBackfill2.Click
        PushButton("PushBackfill", btnToolBackfill2.Pressed)
    End Sub

    Private Sub btnToolAddFooting_Click(sender As Object, e As EventArgs) Handles btnToolAddFooting.Click
        PushButton("PushAddFooting", btnToolAddFooting.Pressed)
    End Sub

    ''' <summary>
    ''' Command names need not mirror control names: this one sends "PushAddBuilding", and the
    ''' moment, soil-nail face and MSE buttons below differ likewise.
    ''' </summary>
    Private Sub btnToolAddBldg_Click(sender As Object, e As EventArgs) Handles btnToolAddBldg.Click
        PushButton("PushAddBuilding", btnToolAddBldg.Pressed)
    End Sub

    Private Sub BTN_AddMomentLoad_Click(sender As Object, e As EventArgs) Handles BTN_AddMomentLoad.Click
        PushButton("PushAddMoment", BTN_AddMomentLoad.Pressed)
    End Sub

    Private Sub btnAddNail_Click(sender As Object, e As EventArgs) Handles btnAddNail.Click
        PushButton("PushAddSoilNail", btnAddNail.Pressed)
    End Sub

    ''' <summary>
    ''' Single nail and nail group send distinct names, so each reaches its own command; the soil
    ''' reinforcement pair below is split the same way.
    ''' </summary>
    Private Sub btnAddNailGroup_Click(sender As Object, e As EventArgs) Handles btnAddNailGroup.Click
        PushButton("PushAddSoilNailGroup", btnAddNailGroup.Pressed)
    End Sub

    Private Sub btnDrawSoilNailFace_Click(sender As Object, e As EventArgs) Handles btnDrawSoilNailFace.Click
        PushButton("PushAddSoilNailingFace", btnDrawSoilNailFace.Pressed)
    End Sub

    Private Sub TOG_Draw_SoilReinforcement_Click(sender As Object, e As EventArgs) Handles TOG_Draw_SoilReinforcement.Click
        PushButton("PushAddSoilReinforcement", TOG_Draw_SoilReinforcement.Pressed)
    End Sub

    Private Sub TOG_DrawSoilReinforcementGroup_Click(sender As Object, e As EventArgs) Handles TOG_DrawSoilReinforcementGroup.Click
        PushButton("PushAddSoilReinforcementGroup", TOG_DrawSoilReinforcementGroup.Pressed)
    End Sub

    Private Sub Tog_AddMSE_Click(sender As Object, e As EventArgs) Handles Tog_AddMSE.Click
        ' Tog_AddMSE closes this group; like every handler here, it passes Pressed as read at
        ' click time, whether True or False.
        PushButton("PushAddMSEWall", Tog_AddMSE.Pressed)
    End Sub

#End Region

End Class
