Partial Module MOD_Caver

    Partial Public Class CaverConcrete

        ''' <summary>
        ''' Wall.WallType codes of the concrete checks (WallUsesRConcrete): 0, 2, 3 circular piles
        ''' reinforced by the flags, 4 diaphragm (always reinforced, rectangular), 1 sheet and
        ''' 5 SPTC never.
        ''' </summary>
        Private Enum WallTypeOptions
            SW = 0
            SWCT = 1
            SWPL = 2
            SWC = 3
            TP = 4
            SCP = 5
        End Enum

        ''' <summary>Wall.WallType written for the concrete design file: 2 circular section, 4 diaphragm, 5 pile cap.</summary>
        Private Enum TypeOfWall
            CircleSection = 2
            Diaphragm = 4
            PileCap = 5
        End Enum

        ''' <summary>Rounding digits passed to ConcreteCode.ReturnDesignFyFc for slabs (3, as the values beside it).</summary>
        Private Enum ConcreteType
            Slab = 3
        End Enum

        ''' <summary>
        ''' The form used for walls with several slabs (UseMultipleSlabs): each row takes its
        ''' allowables from the envelope of its own slab, Diaphragm(SlabIndex(row)), where the
        ''' two-argument form uses the first slab for every row. With UseRowSlabsB False it is the
        ''' two-argument form.
        ''' </summary>
        Sub WallAllowableMoments_STRChecksStage(ByRef MyW As Wall, ByRef iST As Integer, ByVal UseRowSlabsB As Boolean)
            If Not UseRowSlabsB Then
                WallAllowableMoments_STRChecksStage(MyW, iST)
                Exit Sub
            End If
            Dim ii As Integer, iSLB As Integer
            Dim ML, MR As Double
            Try
                For ii = 0 To MyW.MultL.GetUpperBound(0)
                    If MyW.DoNotUseBaseWall(ii, iST) Then
                        'use previously set allowables
                    Else
                        iSLB = 0
                        Try
                            iSLB = Math.Max(0, Math.Min(MyW.SlabIndex(ii), MyW.Diaphragm.GetUpperBound(0)))
                        Catch
                        End Try
                        ' As in the two-argument form, the envelope call fills its second argument
                        ' into MR and its third into ML; a failed lookup gives 0 for this row.
                        Try
                            DetermineAllowableMomentsFromEnvelope(MyW.Diaphragm(iSLB), MR, ML, MyW.P(ii, iST), True)
                        Catch
                            ML = 0.0
                            MR = 0.0
                        End Try
                        MyW.MultL(ii, iST) = ML
                        MyW.MultR(ii, iST) = MR
                    End If
                Next
            Catch
            End Try
        End Sub

    End Class

End Module
