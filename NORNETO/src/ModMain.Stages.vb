Partial Module ModMain

    ' Water type of a stage (GroundWater.Type): 0 the water on the excavation side is kept at
    ' subgrade or below the water table (hydrostatic), 1 dewatered Dexc below subgrade, 2 general
    ' elevation Zexc (MODwater.Set_GroundWaterEL, WaterData).
    Public Enum WaterType
        Hydrostatic = 0
    End Enum

    Partial Public Structure Stage
        ''' <summary>The initial state comes from a flow solution (pore pressures in Pwp).</summary>
        Public IniByFlow As Boolean
        ' Reference abscissas of the initial state, shifted with the model (MoveStageIni).
        Public XairyLef As Double
        Public Ifg0 As Double
        Public Ifg1 As Double
        Public Sdf As Double
        Public Ifa0 As Double
        Public Ifa1 As Double
        Public Ifa2 As Double
        Public Ifa3 As Double
    End Structure

    ''================ delete a Stage of a Wall===========================================
    ''' <summary>
    ''' Removes stage MyN from wall W, whose last stage index is nST: later stages move down one
    ''' place (CopyStage_Wall) and the stage list of the wall (IsActive, iExc, iSur) is shortened
    ''' to nST - 1, as Del_Stage_Water does for the water.
    ''' </summary>
    Public Sub Del_Stage_Wall(ByRef W As Wall, ByVal MyN As Integer, ByVal nST As Integer)
        Dim I As Integer
        If MyN < nST Then
            For I = MyN To nST - 1
                CopyStage_Wall(W, I + 1, I)
            Next I
        End If
        I = nST - 1
        Try
            ReDim Preserve W.IsActive(I)
        Catch ex As Exception
        End Try
        Try
            ReDim Preserve W.iExc(I)
            ReDim Preserve W.iSur(I)
        Catch ex As Exception
        End Try
    End Sub

End Module
