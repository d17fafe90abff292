Option Explicit On

Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports stdole.StdFunctions 'ydo da den einai xrhsimopoiita edw, alla i vb 6 to eixe etsi kai i vb .net den kanei upgrade to referece se "stdole", ala mono se imports
Imports System.Math
Imports System.Data.Odbc
Imports Deespen.USOS2009
Imports System.Drawing.Drawing2D.Matrix
Imports System.Windows.Forms.Control ' ZEDGRAPH_F
Imports System.ComponentModel ' ZEDGRAPH_F

Imports ZedGraph
Imports correlationControl

Partial Public Class FormMainNew
    Inherits System.Windows.Forms.UserControl

    '-----------------------------------------------------------------------------------------------
    ' Update current status bar with the prompt of the active command.
    '-----------------------------------------------------------------------------------------------
    Public Sub UpdateCurrentCommand()

        WhatCalledMe = "1: FormMain_New.vb . SUB UpdateCurrentCommand"

        Dim lCommandText As String       'Holds the current command

        ' The text is preset to empty only when no draw button is pushed. Every branch that
        ' matches its active command overwrites it. If no branch assigns, the panel gets whatever
        ' this line left.
        If DrawButtonsArePushed() = False Then lCommandText = ""


        'if the status of select button is down=select
        If DeepCommandManager.IsActive("PushSelect") Then
            ' Select mode resets the shared pick count. A two-point command started afterwards
            ' then opens on its first-point prompt.
            ClickIs = 0
            lCommandText = "Select item, hold and move mouse to change coordinates."

        'if the status of draw button is down=draw 
        ElseIf DeepCommandManager.IsActive("PushDraw") Then
            ' A negative count is pulled back to 0 so the first-point prompt shows. The clamp is
            ' stored in ClickIs itself, so later readers also see 0.
            If (ClickIs < 0) Then ClickIs = 0
            Select Case ClickIs
                Case 0 : lCommandText = "Pick point."
                Case 1 : lCommandText = "Pick point."
            End Select

        ''if the status of erase button is down=erase
        ElseIf DeepCommandManager.IsActive("PushErase") Then
            lCommandText = "Select item to erase."

        'if the status of AddFreeFooting button is down=add Free Footing Command
        ElseIf DeepCommandManager.IsActive("PushAddFooting") Then
            lCommandText = "Select/Enter Location to Add New Footing (x z y)"

        ''if the status of AddBuilding button is down=add Building Command
        ElseIf DeepCommandManager.IsActive("PushAddBuilding") Then
            lCommandText = "Select/Enter (x z y) building corner."

        'if the status of AddTieback button is down=add Tieback
        ElseIf DeepCommandManager.IsActive("PushAddTieback") Then
            ' Supports, reinforcement, loads and wall beams share the same two-pick pattern: clamp
            ' to 0, prompt for pick 1 and pick 2, then clear.
            If (ClickIs < 0) Then ClickIs = 0
            Select Case ClickIs
                Case 0 : lCommandText = "Select/Enter 1st tieback point at wall (x z)"
                Case 1 : lCommandText = "Select/Enter 2nd tieback point (x z)"
                Case 2 : lCommandText = ""
            End Select

        'if the status of PushAddSoilNail button down=add Soil Nail
        ElseIf DeepCommandManager.IsActive("PushAddSoilNail") Then
            If (ClickIs < 0) Then ClickIs = 0
            Select Case ClickIs
                Case 0 : lCommandText = "Select/Enter 1st point to add the nail at start (x z)"
                Case 1 : lCommandText = "Select/Enter 2nd point at end (x z)"
                Case 2 : lCommandText = ""
            End Select

        'if the status of PushAddSoilNailGroup button down=add Soil Nail Group
        ElseIf DeepCommandManager.IsActive("PushAddSoilNailGroup") Then 'ADDED THE GROUP FOR FASTER SOIL NAILING
            If (ClickIs < 0) Then ClickIs = 0
            Select Case ClickIs
                Case 0 : lCommandText = "Select/Enter 1st point to add the nail group at top (x z)"
                Case 1 : lCommandText = "Select/Enter 2nd point at bottom for nail group (x z)"
                Case 2 : lCommandText = ""
            End Select


        ElseIf DeepCommandManager.IsActive("PushAddSoilReinforcement") Then
            If (ClickIs < 0) Then ClickIs = 0
            Select Case ClickIs
                Case 0 : lCommandText = "Select/Enter 1st point to add the soil reinforcement at start (x z)"
                Case 1 : lCommandText = "Select/Enter 2nd point at end (x z)"
                Case 2 : lCommandText = ""
            End Select

        ElseIf DeepCommandManager.IsActive("PushAddMSEWall") Then
            If (ClickIs < 0) Then ClickIs = 0
            Select Case ClickIs
                Case 0 : lCommandText = "Select/Enter 1st point for MSE wall at top (x z)"
                Case 1 : lCommandText = "Select/Enter 2nd point at base for MSE wall press ENTER (hor. base)"
                Case 2 : lCommandText = "Select/Enter 3nd point at base for MSE wall press ENTER (inclined base)"
                Case 3 : lCommandText = "Select/Enter last point at top for MSE wall"
            End Select

        ElseIf DeepCommandManager.IsActive("PushAddSoilReinforcementGroup") Then
            If (ClickIs < 0) Then ClickIs = 0
            Select Case ClickIs
                Case 0 : lCommandText = "Select/Enter 1st point to add the soil reinforcement group at top (x z)"
                Case 1 : lCommandText = "Select/Enter 2nd point at bottom for soil reinforcement group (x z)"
                Case 2 : lCommandText = ""
            End Select


        ElseIf DeepCommandManager.IsActive("PushAddSoilNailingFace") Then
            If (ClickIs < 0) Then ClickIs = 0
            Select Case ClickIs
                Case 0 : lCommandText = "Select/Enter 1st point for soil nail facing at top (x z)"
                ' The point number is the count of points already stored plus one. ClickedX is
                ' zero-based, so if it holds indices 0 to 2 (three points), UBound is 2 and the
                ' prompt asks for point 4.
                Case Is >= 1 : lCommandText = "Select/Enter point " & CStr(UBound(ClickedX) + 2) & " for soil nailing below  (x z) press ENTER to complete"

            End Select


        ElseIf DeepCommandManager.IsActive("PushAddMSEWall") Then
            If (ClickIs < 0) Then ClickIs = 0
            Select Case ClickIs
                Case 0 : lCommandText = "Select/Enter 1st point for MSE wall at top (x z)"
                Case 1 : lCommandText = "Select/Enter 2nd point at base for MSE wall press ENTER (hor. base)"
                Case 2 : lCommandText = "Select/Enter 3nd point at base for MSE wall press ENTER (inclined base)"
                Case 3 : lCommandText = "Select/Enter last point at top for MSE wall"
            End Select


        'if the status of PushAddStrut button is down=add Strut
        ElseIf DeepCommandManager.IsActive("PushAddStrut") Then
            If (ClickIs < 0) Then ClickIs = 0
            Select Case ClickIs
                Case 0 : lCommandText = "Select/Enter 1st Strut Location at wall (x z)"
                Case 1 : lCommandText = "Select/Enter 2nd Strut point (x z)"
                Case 2 : lCommandText = ""
            End Select

        ''if the status of AddRaker button is down=add Raker
        ElseIf DeepCommandManager.IsActive("PushAddRaker") Then
            If (ClickIs < 0) Then ClickIs = 0
            Select Case ClickIs
                Case 0 : lCommandText = "Select/Enter 1st Raker Location at wall (x z)"
                Case 1 : lCommandText = "Select/Enter 2nd Raker point (x z)"
                Case 2 : lCommandText = ""
            End Select

        ''if the status of AddSlab button is down=add Slab
        ElseIf DeepCommandManager.IsActive("PushAddSlab") Then
            If (ClickIs < 0) Then ClickIs = 0
            Select Case ClickIs
                Case 0 : lCommandText = "Select/Enter 1st Floor Slab Location at wall (x z)"
                Case 1 : lCommandText = "Select/Enter 2nd Floor Slab point (x z)"
                Case 2 : lCommandText = ""
            End Select

        ''if the status of AddFixity button is down=add Fixity
        ElseIf DeepCommandManager.IsActive("PushAddFixity") Then
            lCommandText = "Select/Enter fixity location at wall (x z)"

        ''if the status of AddSpring button is down= add Spring
        ElseIf DeepCommandManager.IsActive("PushAddSpring") Then
            lCommandText = "Select/Enter spring location at wall (x z)"

        '   If the status of PushAddSurcharge button is down= add Surface Surcharge
        ElseIf DeepCommandManager.IsActive("PushAddSurcharge") Then
            If (ClickIs < 0) Then ClickIs = 0
            Select Case ClickIs
                Case 0 : lCommandText = "Select/Enter 1st Surface Surcharge location (x z)"
                Case 1 : lCommandText = "Select/Enter 2nd Surface Surcharge location (x z)"
                Case 2 : lCommandText = ""
            End Select

        '   If the status of PushAddWallSurcharge button is down= add Wall Surcharge
        ElseIf DeepCommandManager.IsActive("PushAddWallSurcharge") Then
            If (ClickIs < 0) Then ClickIs = 0
            Select Case ClickIs
                Case 0 : lCommandText = "Select/Enter 1st Surcharge location at wall (x z)"
                Case 1 : lCommandText = "Select/Enter 2nd Surcharge location at wall (x z)"
                Case 2 : lCommandText = ""
            End Select



        ''if the status of AddMoment button is down=add Moment
        ElseIf DeepCommandManager.IsActive("PushAddMoment") Then
            lCommandText = "Select/Enter Moment Load Location on a wall(x z)"

        ElseIf DeepCommandManager.IsActive("PushAddPointLoad") Then
            lCommandText = "Select/Enter Surface Line Load Location (x z)"


        ''if the status of PushAddWallLineLoad button is down=add Wall Line LOAD
        ElseIf DeepCommandManager.IsActive("PushAddWallLineLoad") Then
            lCommandText = "Select/Enter Line Load location at wall (x z)"

        Else
            ''if the status of AddPrescribed button is down=add Prescribed condition
            If DeepCommandManager.IsActive("PushAddPrescribed") Then
                lCommandText = "Select/Enter prescribed condition location at wall (x z)"
            End If

            ' From here on only one branch runs. The first active command in this order sets the
            ' prompt.
            If DeepCommandManager.IsActive("PushAddWaleBeam") Then
                lCommandText = "Select support to add the wale beam"

            ''if the status of excavatae button is down=excavate
            ElseIf DeepCommandManager.IsActive("PushExcavate") Then
                Select Case ClickIs
                    Case 0 : lCommandText = "Pick/Enter 1st excavation point (x z)"
                    Case Is > 0 : lCommandText = "Pick/Enter next excav. point (enter to complete)"
                End Select

            ''if the status of backfill button is down=backfill
            ElseIf DeepCommandManager.IsActive("PushBackfill") Then
                Select Case ClickIs
                    Case 0 : lCommandText = "Pick/enter 1st Backfill point (x z)"
                    Case Is > 0 : lCommandText = "Pick/enter next Backfill point (enter to complete)"
                End Select

            ElseIf DeepCommandManager.IsActive("PushDrawWater") Then
                Select Case ClickIs
                    Case 0 : lCommandText = "Pick/enter 1st water point (x z)"
                    Case Is > 0 : lCommandText = "Pick/enter next water point (enter to complete)"
                End Select

            ElseIf DeepCommandManager.IsActive("PushDrawCustomLayer") Then
                Select Case ClickIs
                    Case 0 : lCommandText = "Pick/enter 1st layer point (x z)"
                    Case Is > 0 : lCommandText = "Pick/enter next layer point (enter to complete)"
                End Select

            ElseIf DeepCommandManager.IsActive("PushDrawCustomSlope") Then
                Select Case ClickIs
                    Case 0 : lCommandText = "Pick/enter 1st custom slope failure point (x z)"
                    Case Is > 0 : lCommandText = "Pick/enter next custom slope failure point (enter to complete)"
                End Select

            ElseIf DeepCommandManager.IsActive("PushDrawWaterPorePressureLine") Then
                Select Case ClickIs
                    Case 0 : lCommandText = "Pick/enter 1st pore pressure line point (x z)"
                    Case Is > 0 : lCommandText = "Pick/enter next pore pressure line point (enter to complete)"
                End Select

            ElseIf DeepCommandManager.IsActive("PushAutodesign") Then
                lCommandText = "Select Support or Wall to Redesign"


            ElseIf DeepCommandManager.IsActive("PushDesignSupport") Then
                lCommandText = "Select support to redesign structural properties (STR)"

            ElseIf DeepCommandManager.IsActive("PushAutoDesignGEO") Then
                lCommandText = "Select ground anchor to redesign fixed length (GEO)"

            ElseIf DeepCommandManager.IsActive("PushDesignWall") Then
                lCommandText = "Select wall to redesign (STR)"

            ElseIf DeepCommandManager.IsActive("PushAddLeftWall") Then
                ' The wall beam commands clamp the count the same way as the support commands
                ' before choosing the prompt.
                If (ClickIs < 0) Then ClickIs = 0

                Select Case ClickIs
                    Case 0 : lCommandText = "Select/Enter left wall beam 1st point (x z)"
                    Case 1 : lCommandText = "Select/Enter left wall beam 2nd point (x z)"
                    Case 2 : lCommandText = ""
                End Select

            ElseIf DeepCommandManager.IsActive("PushAddRightWall") Then
                If (ClickIs < 0) Then ClickIs = 0
                Select Case ClickIs
                    Case 0 : lCommandText = "Select/Enter right wall beam 1st point (x z)"
                    Case 1 : lCommandText = "Select/Enter right wall beam 2nd point (x z)"
                    Case 2 : lCommandText = ""
                End Select


            ''if the status of PushAddSlopeSearch Grid button is down= add  Slope Search Grid
            ElseIf DeepCommandManager.IsActive("PushAddSlopeRect") Then
                If (ClickIs < 0) Then ClickIs = 0

                Select Case ClickIs
                    Case 0 : lCommandText = "Select/Enter 1st point for slope search grid"
                    Case 1 : lCommandText = "Select/Enter 2nd point for slope search grid"
                End Select

            ''if the status of PushAddSlopeRadius button is down= add  Slope Radius
            ElseIf DeepCommandManager.IsActive("PushAddSlopeRadius") Then
                If (ClickIs < 0) Then ClickIs = 0

                Select Case ClickIs
                    Case 0 : lCommandText = "Select/Enter 1st point (start) for passing radius"
                    Case 1 : lCommandText = "Select/Enter 2nd point (end) for passing radius"
                End Select

            ''if the status of PushAddSlopeBlock button is down= add  Slope Block
            ElseIf DeepCommandManager.IsActive("PushAddSlopeBlock") Then
                If (ClickIs < 0) Then ClickIs = 0

                Select Case ClickIs
                    Case 0 : lCommandText = "Select/Enter 1st point (start) for block analysis"
                    Case 1 : lCommandText = "Select/Enter 2nd point (end) for block analysis"
                End Select

            ElseIf DeepCommandManager.IsActive("PushAddSlopeCenter") Then
                lCommandText = "Select/Enter point for slope search center"


            ElseIf DeepCommandManager.IsActive("PushSplit") Then
                lCommandText = "Select with mouse a surface line to split"
            End If
        End If

        ' The prompt always goes to the fourth panel. The status bar must have at least four
        ' panels before this runs.
        STB.Panels(3).Text = lCommandText

    End Sub
End Class
