' Shows a given X and Z position beside a modal pick list of items from one design section,
' grouped as points, line loads, surcharges, footings and supports, and then either opens the
' editor for the chosen item or erases it. The working constructor receives arrays of item indices
' and enables the categories whose arrays exist. It then shows the dialog and acts on the result
' before disposing itself, so all of the work happens during construction. Checking a category
' radio button refills the list through Update_Multiple_Form. The OK button sets EditVal, which
' the constructor reads once ShowDialog returns.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Math
Imports System.Windows.Forms
Imports System.Xml
Imports NORNETO.MOD_APP_FOLDER_PATH
Imports NORNETO.MOD_DesignSections


''' <summary>
''' Dialog that lists several candidate items and lets the user pick one to edit or erase.
''' </summary>
Public Class FRM_MultipleSelect

    ''' <summary>
    ''' Index arrays, one per category: left points, right points, line loads, surcharges, footings
    ''' and supports. A Nothing array means that category is absent.
    ''' </summary>
    Public PL(), PR(), L(), S(), F(), SP() As Integer
    ''' <summary>
    ''' Stage index passed to the editors and to Update_Multiple_Form; this class never assigns it,
    ''' so it stays 0 unless it is set from outside.
    ''' </summary>
    Public nST As Integer
    ''' <summary>
    ''' Set only by the OK button; the constructor acts on the selection only when it is True, so
    ''' Cancel or closing the window does nothing.
    ''' </summary>
    Public EditVal As Boolean = False
    ''' <summary>
    ''' Index into DesignSections for the section whose items are listed, edited or erased.
    ''' </summary>
    Private nSectionCur As Integer

    ''' <summary>
    ''' Builds the form only to register its controls into the given XML node; it does not show the
    ''' dialog.
    ''' </summary>
    Public Sub New(ByRef xDoc As XmlDocument, ByRef node As XmlElement)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Call InitFormLocale()
        Call AddControlFormToXml(Me, xDoc, node)
    End Sub

    ''' <summary>
    ''' Does the whole job in one call: fill the form, show it modally, then edit or erase the
    ''' selected item. Pass Nothing for each absent category.
    ''' </summary>
    Public Sub New(ByVal LST_PL() As Integer, ByVal LST_PR() As Integer, ByVal LST_L() As Integer, ByVal LST_S() As Integer, ByVal LST_SP() As Integer, ByVal LST_F() As Integer, ByVal xT1 As Double, ByVal ZT1 As Double, ByVal nSectionCur1 As Integer)

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Call InitFormLocale()
        nSectionCur = nSectionCur1
        ' Erase mode is on when either the PushErase flag or IsActive("PushErase") is True; it
        ' only relabels the dialog here and is tested again after ShowDialog.
        If PushErase = True Or IsActive("PushErase") = True Then
            Me.Text = "Available items to ERASE"
            BTNOk.Text = "ERASE"
        End If

        TXT_X.Text = Round(xT1, 3)
        TXT_Z.Text = Round(ZT1, 3)
        Dim I As Integer
        Try

            ' GetUpperBound on a Nothing array throws, and that exception is how the code detects
            ' an absent category. An empty array returns -1 without throwing, so it still counts
            ' as present. Left points win outright: when LST_PL exists, none of the other arrays
            ' is stored.
            I = LST_PL.GetUpperBound(0)
            ReDim PL(I)
            ' The assignment makes the field refer to the caller's array, replacing the one that
            ' ReDim just allocated.
            PL = LST_PL
            RB_Points.Checked = True

        Catch ex As Exception

            Try

                I = LST_PR.GetUpperBound(0)
                ReDim PR(I)
                PR = LST_PR
                ' Setting Checked raises RB_Points_CheckedChanged, which fills LST_Items straight
                ' away.
                RB_Points.Checked = True

            Catch ex1 As Exception

                ' Runs only when both point arrays are absent. Each of the four tries below stands
                ' alone, so several categories can be enabled at once. Because the radio buttons
                ' exclude one another, the last present one stays checked, in the order supports,
                ' then footings, then surcharges, then line loads.
                Try

                    I = LST_L.GetUpperBound(0)
                    ReDim L(I)
                    L = LST_L
                    RB_LineLoads.Checked = True
                    RB_LineLoads.Enabled = True

                Catch ex2 As Exception

                End Try


                Try

                    I = LST_S.GetUpperBound(0)
                    ReDim S(I)
                    S = LST_S
                    RB_Surcharges.Checked = True
                    RB_Surcharges.Enabled = True

                Catch ex3 As Exception

                End Try

                Try

                    I = LST_F.GetUpperBound(0)
                    ReDim F(I)
                    F = LST_F
                    RB_Footings.Checked = True
                    RB_Footings.Enabled = True

                Catch ex4 As Exception

                End Try

                Try

                    I = LST_SP.GetUpperBound(0)
                    ReDim SP(I)
                    SP = LST_SP
                    RB_Supports.Checked = True
                    RB_Supports.Enabled = True

                Catch ex5 As Exception

                End Try

            End Try

        End Try


        ' At least one item must have been listed by now, because setting index 0 on an empty list
        ' box throws.
        LST_Items.SelectedIndex = 0
        ' Blocks until OK or Cancel hides the form.
        Me.ShowDialog()
        If (PushErase = False) And (IsActive("PushErase") = False) Then
            If EditVal = True Then Call LaunchEditOptions()

        ElseIf (PushErase = True And EditVal = True) Or (IsActive("PushErase") = True And EditVal = True) Then
            Me.MyForm_EraseItems()

        End If
        ' The form is disposed inside its own constructor, and any exception from Dispose is
        ' ignored; the caller gets back an instance that is already disposed.
        Me.Hide()
        Try
            MyBase.Dispose()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Fills LST_Items for category nI (0 points, 1 line loads, 2 surcharges, 3 footings, 4
    ''' supports), adding entries in array order. For example, with PL = {0, 3} and PR = {2},
    ''' category 0 lists "Left Point 0", "Left Point 3", "Right Point 2". A Nothing array throws,
    ''' and the catch leaves that group out. The array parameters hide the fields of the same names.
    ''' </summary>
    Public Sub Update_Multiple_Form(ByVal MyN As Integer, ByVal nI As Integer, ByRef PL() As Integer, ByRef PR() As Integer, ByRef L() As Integer, ByRef S() As Integer, ByRef SP() As Integer, ByRef F() As Integer)

        LST_Items.Items.Clear()
        Dim LST() As String
        Dim I, U, J, D As Integer
        Select Case nI
            Case 0
                J = 0 : D = 0
                Try
                    J = PL.GetUpperBound(0)
                    If J >= 0 Then

                        U = J
                        ReDim LST(U)
                        For I = 0 To J
                            LST_Items.Items.Add("Left Point " & PL(I))
                        Next
                    End If

                Catch ex As Exception

                End Try

                Try
                    D = PR.GetUpperBound(0)
                    If D >= 0 Then
                        U = J + D
                        ReDim Preserve LST(U)
                        For I = 0 To D
                            LST_Items.Items.Add("Right Point " & PR(I))
                        Next
                    End If

                Catch ex As Exception

                End Try

            Case 1
                Try
                    J = L.GetUpperBound(0)
                    If J >= 0 Then

                        U = J
                        ReDim LST(U)
                        For I = 0 To J
                            LST_Items.Items.Add("Line Load " & L(I))
                        Next
                    End If

                Catch ex As Exception

                End Try

            Case 2
                Try
                    J = S.GetUpperBound(0)
                    If J >= 0 Then

                        U = J
                        ReDim LST(U)
                        For I = 0 To J
                            LST_Items.Items.Add("Surcharge " & S(I))
                        Next
                    End If

                Catch ex As Exception

                End Try
            Case 3
                Try
                    J = F.GetUpperBound(0)
                    If J >= 0 Then

                        U = J
                        ReDim LST(U)
                        For I = 0 To J
                            ' Footings are shown by the Name of the footing record at that index,
                            ' not by their number.
                            LST_Items.Items.Add(Footings(F(I)).Name)

                        Next
                    End If

                Catch ex As Exception

                End Try
            Case 4
                Try
                    J = SP.GetUpperBound(0)
                    If J >= 0 Then

                        U = J
                        ReDim LST(U)
                        For I = 0 To J
                            LST_Items.Items.Add("Support " & SP(I))
                        Next
                    End If

                Catch ex As Exception

                End Try

        End Select

    End Sub

    ''' <summary>
    ''' CheckedChanged fires both for the button being unchecked and for the one being checked, so
    ''' only the newly checked button refreshes the list.
    ''' </summary>
    Sub RB_Points_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RB_Points.CheckedChanged

        If sender.checked = True Then
            Call Update_Multiple_Form(nST, 0, PL, PR, L, S, SP, F)
        End If

    End Sub

    Private Sub RB_LineLoads_CheckedChanged(sender As Object, e As EventArgs) Handles RB_LineLoads.CheckedChanged

        If sender.checked = True Then
            Call Update_Multiple_Form(nST, 1, PL, PR, L, S, SP, F)
        End If

    End Sub

    Private Sub RB_Surcharges_CheckedChanged(sender As Object, e As EventArgs) Handles RB_Surcharges.CheckedChanged

        If sender.checked = True Then
            Call Update_Multiple_Form(nST, 2, PL, PR, L, S, SP, F)
        End If

    End Sub

    Private Sub RB_Footings_CheckedChanged(sender As Object, e As EventArgs) Handles RB_Footings.CheckedChanged

        If sender.checked = True Then
            Call Update_Multiple_Form(nST, 3, PL, PR, L, S, SP, F)
        End If

    End Sub

    Private Sub RB_Supports_CheckedChanged(sender As Object, e As EventArgs) Handles RB_Supports.CheckedChanged

        If sender.checked = True Then
            Call Update_Multiple_Form(nST, 4, PL, PR, L, S, SP, F)
        End If

    End Sub

    Private Sub BTNCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTNCancel.Click

        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()

    End Sub

    ''' <summary>
    ''' EditVal must be set before the form hides, because the constructor reads it as soon as
    ''' ShowDialog returns.
    ''' </summary>
    Private Sub BTNOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTNOk.Click

        EditVal = True
        Call UpdateBitmapsNow(DesignSections, False, nSectionCur)

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub


    ''' <summary>
    ''' Opens the editor for the selected list entry of the checked category and stops after the
    ''' first editor it opens. Each editor form is disposed right after construction, and nothing is
    ''' read back from it.
    ''' </summary>
    Private Sub LaunchEditOptions()
        Dim J, I As Integer
        Dim BWy As Boolean
        Dim B As Boolean = False
        ' The list position is used directly as the array index, which matches because
        ' Update_Multiple_Form adds entries in array order.
        I = LST_Items.SelectedIndex
        If RB_Points.Checked = True Then

            Try
                J = PL.GetUpperBound(0)
                ' BWy is False when the point is the first or last entry of the left surface
                ' (index 0 or its upper bound) and True otherwise; the value goes to
                ' FRM_Coordinates.
                If PL(I) = 0 Or PL(I) = DesignSections(nSectionCur).Stages(nST).SurfaceL.GetUpperBound(0) Then
                    BWy = False
                Else
                    BWy = True
                End If
                If J >= 0 Then

                    Dim frm As New FRM_Coordinates(DesignSections(nSectionCur).Stages(nST).SurfaceL(PL(I)).X, DesignSections(nSectionCur).Stages(nST).SurfaceL(PL(I)).Y, BWy, True, DesignSections(nSectionCur).ProjectInfo.Left, DesignSections(nSectionCur).ProjectInfo.Right, _
                                              DesignSections(nSectionCur).ProjectInfo.Bottom, DesignSections(nSectionCur).ProjectInfo.Top, nSectionCur)
                    frm.Dispose()
                    Exit Sub
                End If

            Catch ex As Exception

            End Try

            ' Reached when PL is Nothing or when indexing it throws; the right surface is then
            ' tried with the same list index.
            Try
                J = PR.GetUpperBound(0)
                If PR(I) = 0 Or PR(I) = DesignSections(nSectionCur).Stages(nST).SurfaceR.GetUpperBound(0) Then
                    BWy = False
                Else
                    BWy = True
                End If
                If J >= 0 Then
                    Dim frm As New FRM_Coordinates(DesignSections(nSectionCur).Stages(nST).SurfaceR(PR(I)).X, DesignSections(nSectionCur).Stages(nST).SurfaceR(PR(I)).Y, BWy, True, DesignSections(nSectionCur).ProjectInfo.Left, DesignSections(nSectionCur).ProjectInfo.Right, _
                                              DesignSections(nSectionCur).ProjectInfo.Bottom, DesignSections(nSectionCur).ProjectInfo.Top, nSectionCur)
                    frm.Dispose()
                    Exit Sub
                End If

            Catch ex As Exception

            End Try

        End If

        If RB_LineLoads.Checked = True Then

            Try
                J = L.GetUpperBound(0)

                If J >= 0 Then
                    Dim frm As New FRM_EditLineLoad(L(I), nST, nSectionCur)
                    frm.Dispose()
                    Exit Sub
                End If

            Catch ex As Exception

            End Try

        End If

        If RB_Surcharges.Checked = True Then

            Try
                J = S.GetUpperBound(0)
                If J >= 0 Then
                    Dim frm As New FRM_EditSurfaceLoad(S(I), nST, nSectionCur)
                    frm.Dispose()
                    Exit Sub
                End If

            Catch ex As Exception

            End Try
        End If

        If RB_Footings.Checked = True Then

            Try
                J = F.GetUpperBound(0)
                If J >= 0 Then
                    Dim frm As New FRM_Footing(1, F(I), GeneralInfo.UnitSystem, nST, False, -1, -1, -1, nSectionCur)
                    frm.Dispose()
                    Exit Sub
                End If

            Catch ex As Exception

            End Try
        End If

        If RB_Supports.Checked = True Then

            Try
                J = SP.GetUpperBound(0)
                If J >= 0 Then
                    Dim frm As New FRM_ModSupport(SP(I), nST, nSectionCur, B)
                    frm.Dispose()
                    Exit Sub
                End If

            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Asks for confirmation, then erases the selected item of the checked category from the
    ''' current section. Any answer other than Yes leaves everything unchanged.
    ''' </summary>
    Sub MyForm_EraseItems()

        Dim I As Integer = LST_Items.SelectedIndex

        Dim J As Integer
        Dim message As String = "Are you sure you want to erase this item?"
        Call Beep()
        J = MsgBox(message, MsgBoxStyle.YesNo, "DEEP: WARNING")
        If J <> MsgBoxResult.Yes Then Exit Sub

        If RB_Footings.Checked = True Then
            ' Each erase is followed by ResetCalculated on the section's stages with its current
            ' stage and True.
            Call EraseFooting(Footings, F(I), DesignSections(nSectionCur).Stages, DesignSections(nSectionCur).MyWall(0), DesignSections(nSectionCur).StageCur)
            Call ResetCalculated(DesignSections(nSectionCur).Stages, DesignSections(nSectionCur).StageCur, True)

        ElseIf RB_LineLoads.Checked = True Then
            Call Erase_LineLoad(L(I), DesignSections(nSectionCur).LineLoads)
            Call ResetCalculated(DesignSections(nSectionCur).Stages, DesignSections(nSectionCur).StageCur, True)

        ElseIf RB_Supports.Checked = True Then
            Call Erase_Support(SP(I), DesignSections(nSectionCur).Supports, DesignSections(nSectionCur), True)
            Call ResetCalculated(DesignSections(nSectionCur).Stages, DesignSections(nSectionCur).StageCur, True)

        ElseIf RB_Surcharges.Checked = True Then
            Call Erase_Surcharge(S(I), DesignSections(nSectionCur).Surcharges)
            Call ResetCalculated(DesignSections(nSectionCur).Stages, DesignSections(nSectionCur).StageCur, True)

        ElseIf RB_Points.Checked = True Then
            Try

            Catch ex As Exception

            End Try
            Try

            Catch ex As Exception

            End Try
        Else

        End If
    End Sub
    Private Sub InitFormLocale()
        ' Qualified with the module name so the call reaches the module routine rather than this
        ' same-named method.
        Call MOD_Localization.InitFormLocale(Me)
    End Sub

End Class
