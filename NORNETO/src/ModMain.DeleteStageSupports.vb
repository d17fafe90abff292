' Removes one stage from every support's per-stage data. Each support holds a set of parallel
' arrays indexed by stage. The routine slides the entries above the removed stage down one slot,
' then shrinks every array by one with ReDim Preserve, so all of a support's arrays keep the same
' length. Callers pass the stage to drop and the current highest stage index, and every array must
' already reach that index.
Option Explicit On

Imports CBIOS4NET
Imports System.Data.OleDb
Imports Microsoft.Office.Interop

Partial Module ModMain

    ''' <summary>
    ''' MyN is the stage index to remove and nST is the current upper index of each stage array, so
    ''' each array has nST+1 entries on entry and nST on return. Example: with nST = 3 and MyN = 1,
    ''' the arrays run 0..3; stage 2 is copied into 1, stage 3 into 2, and the arrays are cut to
    ''' 0..2, leaving the old stages 0, 2 and 3.
    ''' </summary>
    Public Sub Del_Stage_Supports(ByRef SP() As Support, ByVal MyN As Integer, ByVal nST As Integer)
        Dim i As Integer
        Dim j As Integer
        ' An empty support array gives ub = -1, which skips both loops and leaves nothing changed.
        Dim ub As Integer = SP.GetUpperBound(0)

        Dim nxt, uc As Integer
        ' Only a removed stage below the top index needs its successors shifted; otherwise the top
        ' entry itself is the one to drop.
        If MyN < nST Then
            For i = 0 To ub
                ' Walks upward so each slot is read before it is overwritten; j stops at nST-1
                ' because nxt then reaches nST, the last valid index.
                For j = MyN To nST - 1
                    nxt = j + 1
                    ' These six copies sit outside the Try, so an out-of-range index here
                    ' propagates to the caller, for example from a negative MyN or an array
                    ' shorter than nST+1.
                    SP(i).AutoLength(j) = SP(i).AutoLength(nxt)
                    SP(i).Prestress(j) = SP(i).Prestress(nxt)
                    SP(i).IsActive(j) = SP(i).IsActive(nxt)
                    SP(i).wL(j) = SP(i).wL(nxt)
                    SP(i).ThermalE(j) = SP(i).ThermalE(nxt)
                    SP(i).TreatSlabAsPlug(j) = SP(i).TreatSlabAsPlug(nxt)
                    ' An exception in any of these copies is swallowed, and the remaining copies
                    ' in this block are skipped for this j only; the loop carries on with the next
                    ' stage.
                    Try
                        SP(i).Fx(j) = SP(i).Fx(nxt)
                        SP(i).IsFixedatEnd(j) = SP(i).IsFixedatEnd(nxt)
                        SP(i).IsFixedatWall(j) = SP(i).IsFixedatWall(nxt)
                        SP(i).IsPrestressed(j) = SP(i).IsPrestressed(nxt)
                        SP(i).Pall(j) = SP(i).Pall(nxt)
                        SP(i).PallGEO(j) = SP(i).PallGEO(nxt)
                        SP(i).PallSTR(j) = SP(i).PallSTR(nxt)
                        SP(i).Pult(j) = SP(i).Pult(nxt)
                        SP(i).PultGEO(j) = SP(i).PultGEO(nxt)
                        SP(i).PultSTR(j) = SP(i).PultSTR(nxt)
                        SP(i).ResultsExist(j) = SP(i).ResultsExist(nxt)
                        SP(i).StressCheck(j) = SP(i).StressCheck(nxt)
                        SP(i).ML(j) = SP(i).ML(nxt)
                        SP(i).MR(j) = SP(i).MR(nxt)
                        SP(i).MCFactored(j) = SP(i).MCFactored(nxt)
                        SP(i).MLfactored(j) = SP(i).MLfactored(nxt)
                        SP(i).MRfactored(j) = SP(i).MRfactored(nxt)
                        SP(i).MxULTtop(j) = SP(i).MxULTtop(nxt)
                        SP(i).VL(j) = SP(i).VL(nxt)
                        SP(i).VR(j) = SP(i).VR(nxt)
                        SP(i).VLfactored(j) = SP(i).VLfactored(nxt)
                        SP(i).VRfactored(j) = SP(i).VRfactored(nxt)
                        SP(i).VultL(j) = SP(i).VultL(nxt)
                        SP(i).VultR(j) = SP(i).VultR(nxt)
                        SP(i).uBottom(j) = SP(i).uBottom(nxt)
                        SP(i).CapGEOcalc(j) = SP(i).CapGEOcalc(nxt)
                        SP(i).CapSTRcalc(j) = SP(i).CapSTRcalc(nxt)
                    Catch ex As Exception

                    End Try
                Next j

                ' Every per-stage array is cut here to the new size, so the last entry is dropped.
                uc = nST - 1
                ReDim Preserve SP(i).AutoLength(uc)
                ReDim Preserve SP(i).Fx(uc)
                ReDim Preserve SP(i).IsActive(uc)
                ReDim Preserve SP(i).IsFixedatEnd(uc)
                ReDim Preserve SP(i).IsFixedatWall(uc)
                ReDim Preserve SP(i).IsPrestressed(uc)
                ReDim Preserve SP(i).Pall(uc)
                ReDim Preserve SP(i).PallGEO(uc)
                ReDim Preserve SP(i).PallSTR(uc)
                ReDim Preserve SP(i).Prestress(uc)
                ReDim Preserve SP(i).Pult(uc)
                ReDim Preserve SP(i).PultGEO(uc)
                ReDim Preserve SP(i).PultSTR(uc)
                ReDim Preserve SP(i).ResultsExist(uc)
                ReDim Preserve SP(i).StressCheck(uc)
                ReDim Preserve SP(i).wL(uc)
                ReDim Preserve SP(i).ThermalE(uc)
                ReDim Preserve SP(i).TreatSlabAsPlug(uc)
                ReDim Preserve SP(i).uBottom(uc)
                ReDim Preserve SP(i).ML(uc)
                ReDim Preserve SP(i).MR(uc)
                ReDim Preserve SP(i).MCFactored(uc)
                ReDim Preserve SP(i).MLfactored(uc)
                ReDim Preserve SP(i).MRfactored(uc)
                ReDim Preserve SP(i).MxULTtop(uc)
                ReDim Preserve SP(i).VL(uc)
                ReDim Preserve SP(i).VR(uc)
                ReDim Preserve SP(i).VLfactored(uc)
                ReDim Preserve SP(i).VRfactored(uc)
                ReDim Preserve SP(i).VultL(uc)
                ReDim Preserve SP(i).VultR(uc)
                ReDim Preserve SP(i).CapGEOcalc(uc)
                ReDim Preserve SP(i).CapSTRcalc(uc)
            Next i
        Else

            ' Reached when MyN >= nST. No shifting is done, so truncating to nST-1 removes stage
            ' nST however far MyN is above it. With nST = 0, uc is -1 and every array becomes
            ' empty.
            uc = nST - 1

            ' Same truncation as in the shift branch, applied to one support at a time.
            For i = 0 To ub
                ReDim Preserve SP(i).AutoLength(uc)
                ReDim Preserve SP(i).Fx(uc)
                ReDim Preserve SP(i).IsActive(uc)
                ReDim Preserve SP(i).IsFixedatEnd(uc)
                ReDim Preserve SP(i).IsFixedatWall(uc)
                ReDim Preserve SP(i).IsPrestressed(uc)
                ReDim Preserve SP(i).Pall(uc)
                ReDim Preserve SP(i).PallGEO(uc)
                ReDim Preserve SP(i).PallSTR(uc)
                ReDim Preserve SP(i).Prestress(uc)
                ReDim Preserve SP(i).Pult(uc)
                ReDim Preserve SP(i).PultGEO(uc)
                ReDim Preserve SP(i).PultSTR(uc)
                ReDim Preserve SP(i).ResultsExist(uc)
                ReDim Preserve SP(i).StressCheck(uc)
                ReDim Preserve SP(i).wL(uc)
                ReDim Preserve SP(i).ThermalE(uc)
                ReDim Preserve SP(i).TreatSlabAsPlug(uc)
                ReDim Preserve SP(i).ML(uc)
                ReDim Preserve SP(i).MR(uc)
                ReDim Preserve SP(i).MCFactored(uc)
                ReDim Preserve SP(i).MLfactored(uc)
                ReDim Preserve SP(i).MRfactored(uc)
                ReDim Preserve SP(i).MxULTtop(uc)
                ReDim Preserve SP(i).VL(uc)
                ReDim Preserve SP(i).VR(uc)
                ReDim Preserve SP(i).VLfactored(uc)
                ReDim Preserve SP(i).VRfactored(uc)
                ReDim Preserve SP(i).VultL(uc)
                ReDim Preserve SP(i).VultR(uc)
                ReDim Preserve SP(i).uBottom(uc)
                ReDim Preserve SP(i).CapGEOcalc(uc)
                ReDim Preserve SP(i).CapSTRcalc(uc)
            Next i
        End If
    End Sub
End Module
