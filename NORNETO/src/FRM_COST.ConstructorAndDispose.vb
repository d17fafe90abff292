Partial Public Class FRM_COST
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Edits the project's cost data DEEP_COST(0) on the working copy Ctemp, shows the dialog
    ''' modally and disposes it before returning. DEEP_COST(0) takes the form's values only when OK
    ''' was pressed (GetVals). nSection is the design section the crew buttons work on.
    ''' </summary>
    Public Sub New(ByVal nSection As Integer)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()

        nSectionCur = nSection
        GetVals = False

        MOD_COST.Copy_Cost(DEEP_COST(0), Ctemp)
        ' Currency the costs are in when the form opens: Get_Cost_Data scales the crews by the
        ' ratio of the new conversion factor to this one.
        CUR_F0 = Ctemp.CUR.CONV
        CUR_DES = Ctemp.CUR.DES
        ' Filling selects the project's currency in LST_Currencies; starting below zero keeps that
        ' first selection from converting the costs.
        nChangeCur = -1

        Call Update_UnitLabels(MODprojectInfo.GeneralInfo.UnitSystem)
        ' UpdateCostForm leaves a failure reading the city or currency files to its caller; the
        ' cost sections are then filled without the lists.
        Try
            Call UpdateCostForm(Ctemp)
        Catch ex As Exception
            MsgBox(ex.ToString, , "DEEP ERROR: COULD NOT OPEN COST DATABASE")
            Call UpdateCostForm_2(Ctemp)
        End Try

        ' The constructor blocks here until OK or Cancel hides the dialog.
        ShowDialog()

        If GetVals Then
            Call Get_Cost_Data(Ctemp)
            MOD_COST.Copy_Cost(Ctemp, DEEP_COST(0))
        End If

        Dispose()
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
