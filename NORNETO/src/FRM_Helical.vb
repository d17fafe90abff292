''' <summary>
''' Editor of the helical anchor sections (MOD_Helical's HelicalAnchors list, shared by all design
''' sections): manufacturer, shaft section and steel, helix plates and capacities. The session runs
''' inside the constructor on copies of the anchors; the copies replace HelicalAnchors only after OK,
''' and helical supports that point past the new last anchor are clamped to it.
''' </summary>
Public Class FRM_Helical
    ''' <summary>
    ''' Working copies. Helical_Anchor is a class, so each entry is a separate object built by
    ''' CloneHelical, and Cancel leaves the global anchors untouched.
    ''' </summary>
    Dim MyH1() As MOD_Helical.Helical_Anchor
    Public GetValues As Boolean = False
    Dim nSectionCur As Integer
    Dim CurH As Integer = -1
    Dim Loading As Boolean

    ''' <summary>
    ''' Builds the controls and adds them to the localization XML without showing the dialog.
    ''' </summary>
    Public Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)
        InitializeComponent()
        InitFormLocale()
        MOD_Localization.AddControlFormToXml(Me, xDoc, node)
    End Sub

    ''' <summary>
    ''' nH is the anchor selected when the dialog opens (clamped to the last one) and nSection the
    ''' design section the caller shows.
    ''' </summary>
    Public Sub New(ByRef nH As Integer, ByRef nSection As Integer)
        GetValues = False
        InitializeComponent()
        InitFormLocale()
        Try
            nSectionCur = MOD_DesignSections.GetMyDSparent(DesignSections, nSection)
        Catch ex As Exception
            nSectionCur = 0
        End Try
        UpdateMyUnits(GeneralInfo)

        Dim i, j, k, n As Integer
        Try
            n = HelicalAnchors.GetUpperBound(0)
        Catch ex As Exception
            n = -1
        End Try
        If n >= 0 Then
            ReDim MyH1(n)
            For i = 0 To n
                MyH1(i) = CloneHelical(HelicalAnchors(i))
                LST_Helicals.Items.Add(MyH1(i).Name)
            Next
            LST_Helicals.SelectedIndex = Math.Min(Math.Max(nH, 0), n)
        End If

        Me.ShowDialog()

        If GetValues And MyH1 IsNot Nothing Then
            n = MyH1.GetUpperBound(0)
            ReDim HelicalAnchors(n)
            For i = 0 To n
                HelicalAnchors(i) = MyH1(i)
            Next
            ' Helical anchors are anchor supports (type 0) flagged IsHelicalAnchor; their Index
            ' points into HelicalAnchors.
            For j = 0 To DesignSections.GetUpperBound(0)
                Try
                    For k = 0 To DesignSections(j).Supports.GetUpperBound(0)
                        If DesignSections(j).Supports(k).Type = enumSupportType.Anchor And DesignSections(j).Supports(k).IsHelicalAnchor = True Then
                            DesignSections(j).Supports(k).Index = Math.Min(DesignSections(j).Supports(k).Index, n)
                        End If
                    Next
                Catch ex As Exception
                End Try
            Next
            MOD_DesignSections.UpdateBitmapsNow(DesignSections, True, 0)
            MOD_DesignSections.ResetALLDesignSections(DesignSections)
        End If
        MyBase.Dispose()
    End Sub

    ''' <summary>
    ''' A field-by-field copy of an anchor. The plates are copied into new plate objects and the
    ''' tieback record (a structure) by value, so the copy shares nothing that the form edits.
    ''' </summary>
    Private Function CloneHelical(ByVal H As MOD_Helical.Helical_Anchor) As MOD_Helical.Helical_Anchor
        Dim C As New MOD_Helical.Helical_Anchor
        Dim f As System.Reflection.FieldInfo
        For Each f In GetType(MOD_Helical.Helical_Anchor).GetFields()
            f.SetValue(C, f.GetValue(H))
        Next
        If H.MyPlates IsNot Nothing Then
            Dim k As Integer
            ReDim C.MyPlates(H.MyPlates.GetUpperBound(0))
            For k = 0 To H.MyPlates.GetUpperBound(0)
                C.MyPlates(k) = New MOD_Helical.Helical_Plate
                If H.MyPlates(k) IsNot Nothing Then
                    For Each f In GetType(MOD_Helical.Helical_Plate).GetFields()
                        f.SetValue(C.MyPlates(k), f.GetValue(H.MyPlates(k)))
                    Next
                End If
            Next
        Else
            ReDim C.MyPlates(0)
            C.MyPlates(0) = New MOD_Helical.Helical_Plate
        End If
        Return C
    End Function

    ''' <summary>
    ''' Unit captions from the project units (plates lengths S and lead length in length units,
    ''' plate and shaft dimensions in displacement units, as ModifyUnits converts them).
    ''' </summary>
    Private Sub UpdateMyUnits(ByRef MyI As MODprojectInfo.ProjectInformation)
        LAB_U_Dp.Text = MyI.UnitD
        LAB_U_Tp.Text = MyI.UnitD
        LAB_U_A.Text = MyI.UnitA
        LAB_U_I.Text = MyI.UnitI
        LAB_U_Sxx.Text = MyI.UnitSxx
        LAB_U_Zxx.Text = MyI.UnitSxx
        LAB_U_Fy.Text = MyI.UnitFy
        LAB_U_Fu.Text = MyI.UnitFy
        LAB_U_E.Text = MyI.UnitE
        LAB_U_Ty.Text = MyI.UnitM
        LAB_U_Tplastic.Text = MyI.UnitM
        LAB_U_TorqueRating.Text = MyI.UnitM
        LAB_U_InitialOffset.Text = MyI.UnitL
        LAB_U_S.Text = MyI.UnitL
        LAB_U_Dh.Text = MyI.UnitD
        LAB_U_Th.Text = MyI.UnitD
        LAB_U_Pitch.Text = MyI.UnitD
        LAB_U_ShaftGroutDiameter.Text = MyI.UnitD
        LAB_U_Qs.Text = MyI.UnitF
        LAB_U_QsAll.Text = MyI.UnitF
        LAB_U_QuT.Text = MyI.UnitF
        LAB_U_Qshaft.Text = MyI.UnitF
        LAB_U_kT.Text = "1/" & MyI.UnitL
    End Sub

    Private Sub UpdateHelicalForm(ByRef H As MOD_Helical.Helical_Anchor)
        Loading = True
        TXT_Name.Text = H.Name
        TXT_MAN.Text = H.MAN
        TXT_TEL.Text = H.TEL
        TXT_WEB.Text = H.WEB
        TXT_Dp.Text = H.Dp
        TXT_Tp.Text = H.Tp
        TXT_A.Text = H.A
        TXT_I.Text = H.I
        TXT_Sxx.Text = H.Sxx
        TXT_Zxx.Text = H.Zxx
        TXT_Fy.Text = H.Fy
        TXT_Fu.Text = H.Fu
        TXT_E.Text = H.E
        TXT_Ty.Text = H.Ty
        TXT_Tplastic.Text = H.Tplastic
        TXT_Nhelix.Text = H.Nhelix
        TXT_InitialOffset.Text = H.InitialOffset
        TXT_Dh.Text = H.MyPlates(0).Dh
        TXT_S.Text = H.MyPlates(0).S
        TXT_Th.Text = H.MyPlates(0).Th
        TXT_Pitch.Text = H.MyPlates(0).Pitch
        TXT_Qs.Text = H.MyPlates(0).Qs
        TXT_QsAll.Text = H.MyPlates(0).QsAll
        TXT_QuT.Text = H.QuT
        TXT_Qshaft.Text = H.Qshaft
        CHK_UseTorqueRatingMethod.Checked = H.UseTorqueRatingMethod
        TXT_kT.Text = H.kT
        TXT_TorqueRating.Text = H.TorqueRating
        TXT_kT.Enabled = H.UseTorqueRatingMethod
        TXT_TorqueRating.Enabled = H.UseTorqueRatingMethod
        CHK_ShaftIsGrouted.Checked = H.ShaftIsGrouted
        TXT_ShaftGroutDiameter.Text = H.ShaftGroutDiameter
        TXT_ShaftGroutDiameter.Enabled = H.ShaftIsGrouted
        TXT_ElasticModification.Text = H.ElasticModification
        Loading = False
    End Sub

    Private Sub LST_Helicals_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LST_Helicals.SelectedIndexChanged
        Dim k As Integer = LST_Helicals.SelectedIndex
        If k < 0 Then Exit Sub
        CurH = k
        UpdateHelicalForm(MyH1(k))
    End Sub

    Private Sub TXT_Name_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Name.TextChanged
        If Loading Or CurH < 0 Then Exit Sub
        MyH1(CurH).Name = TXT_Name.Text
        ' The helical's tieback record carries the same name when the file is written.
        MyH1(CurH).MyTB.Name = TXT_Name.Text
        LST_Helicals.Items(CurH) = TXT_Name.Text
    End Sub

    Private Sub TXT_Text_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_MAN.Validated, TXT_TEL.Validated, TXT_WEB.Validated
        If CurH < 0 Then Exit Sub
        If sender Is TXT_MAN Then MyH1(CurH).MAN = TXT_MAN.Text
        If sender Is TXT_TEL Then MyH1(CurH).TEL = TXT_TEL.Text
        If sender Is TXT_WEB Then MyH1(CurH).WEB = TXT_WEB.Text
    End Sub

    Private Sub CHK_UseTorqueRatingMethod_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHK_UseTorqueRatingMethod.CheckedChanged
        TXT_kT.Enabled = CHK_UseTorqueRatingMethod.Checked
        TXT_TorqueRating.Enabled = CHK_UseTorqueRatingMethod.Checked
        If Loading Or CurH < 0 Then Exit Sub
        MyH1(CurH).UseTorqueRatingMethod = CHK_UseTorqueRatingMethod.Checked
    End Sub

    Private Sub CHK_ShaftIsGrouted_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHK_ShaftIsGrouted.CheckedChanged
        TXT_ShaftGroutDiameter.Enabled = CHK_ShaftIsGrouted.Checked
        If Loading Or CurH < 0 Then Exit Sub
        MyH1(CurH).ShaftIsGrouted = CHK_ShaftIsGrouted.Checked
    End Sub

    ''' <summary>
    ''' Throws with a user message for an empty, non-numeric or negative entry; zero is accepted.
    ''' </summary>
    Private Sub ValidatePositiveNumber(ByVal sender As Object)
        If sender.Text.Length = 0 Then
            Throw New Exception("This is a required field")
        End If
        Dim MyValue As String = sender.Text
        If IsNumeric(MyValue) = False Then
            Throw New Exception("Enter a numeric value")
        End If
        If CDbl(MyValue) < 0 Then
            Throw New Exception("Enter a positive value")
        End If
    End Sub

    ''' <summary>
    ''' The number of plates must be a whole number of at least 1.
    ''' </summary>
    Private Sub ValidatePlates(ByVal sender As Object)
        ValidatePositiveNumber(sender)
        If CDbl(sender.Text) < 1 Or CDbl(sender.Text) <> Math.Round(CDbl(sender.Text)) Then
            Throw New Exception("Enter a whole number of 1 or more")
        End If
    End Sub

    Private Function NumberBoxes() As Object()
        Return New Object() {TXT_Dp, TXT_Tp, TXT_A, TXT_I, TXT_Sxx, TXT_Zxx, TXT_Fy, TXT_Fu, TXT_E, TXT_Ty, TXT_Tplastic,
                             TXT_InitialOffset, TXT_Dh, TXT_S, TXT_Th, TXT_Pitch, TXT_Qs, TXT_QsAll, TXT_QuT, TXT_Qshaft,
                             TXT_kT, TXT_TorqueRating, TXT_ShaftGroutDiameter, TXT_ElasticModification}
    End Function

    Private Sub TXT_Number_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Dp.Validating, TXT_Tp.Validating, TXT_A.Validating, TXT_I.Validating, TXT_Sxx.Validating, TXT_Zxx.Validating, TXT_Fy.Validating, TXT_Fu.Validating, TXT_E.Validating, TXT_Ty.Validating, TXT_Tplastic.Validating, TXT_InitialOffset.Validating, TXT_Dh.Validating, TXT_S.Validating, TXT_Th.Validating, TXT_Pitch.Validating, TXT_Qs.Validating, TXT_QsAll.Validating, TXT_QuT.Validating, TXT_Qshaft.Validating, TXT_kT.Validating, TXT_TorqueRating.Validating, TXT_ShaftGroutDiameter.Validating, TXT_ElasticModification.Validating, TXT_Nhelix.Validating
        Try
            If sender Is TXT_Nhelix Then
                ValidatePlates(sender)
            Else
                ValidatePositiveNumber(sender)
            End If
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes a checked box into the shown anchor; plate values go to plate 0, the plate every
    ''' anchor has and the one written on the anchor's main line.
    ''' </summary>
    Private Sub TXT_Number_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Dp.Validated, TXT_Tp.Validated, TXT_A.Validated, TXT_I.Validated, TXT_Sxx.Validated, TXT_Zxx.Validated, TXT_Fy.Validated, TXT_Fu.Validated, TXT_E.Validated, TXT_Ty.Validated, TXT_Tplastic.Validated, TXT_InitialOffset.Validated, TXT_Dh.Validated, TXT_S.Validated, TXT_Th.Validated, TXT_Pitch.Validated, TXT_Qs.Validated, TXT_QsAll.Validated, TXT_QuT.Validated, TXT_Qshaft.Validated, TXT_kT.Validated, TXT_TorqueRating.Validated, TXT_ShaftGroutDiameter.Validated, TXT_ElasticModification.Validated, TXT_Nhelix.Validated
        ErrorProvider1.SetError(sender, "")
        If Loading Or CurH < 0 Then Exit Sub
        Dim v As Double = CDbl(sender.Text)
        With MyH1(CurH)
            Select Case sender.Name
                Case "TXT_Dp" : .Dp = v
                Case "TXT_Tp" : .Tp = v
                Case "TXT_A" : .A = v
                Case "TXT_I" : .I = v
                Case "TXT_Sxx" : .Sxx = v
                Case "TXT_Zxx" : .Zxx = v
                Case "TXT_Fy" : .Fy = v
                Case "TXT_Fu" : .Fu = v
                Case "TXT_E" : .E = v
                Case "TXT_Ty" : .Ty = v
                Case "TXT_Tplastic" : .Tplastic = v
                Case "TXT_Nhelix" : .Nhelix = CInt(v)
                Case "TXT_InitialOffset" : .InitialOffset = v
                Case "TXT_Dh" : .MyPlates(0).Dh = v
                Case "TXT_S" : .MyPlates(0).S = v
                Case "TXT_Th" : .MyPlates(0).Th = v
                Case "TXT_Pitch" : .MyPlates(0).Pitch = v
                Case "TXT_Qs" : .MyPlates(0).Qs = v
                Case "TXT_QsAll" : .MyPlates(0).QsAll = v
                Case "TXT_QuT" : .QuT = v
                Case "TXT_Qshaft" : .Qshaft = v
                Case "TXT_kT" : .kT = v
                Case "TXT_TorqueRating" : .TorqueRating = v
                Case "TXT_ShaftGroutDiameter" : .ShaftGroutDiameter = v
                Case "TXT_ElasticModification" : .ElasticModification = v
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Appends a copy of the shown anchor under a new name and selects it.
    ''' </summary>
    Private Sub BTN_New_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN_New.Click
        Dim n As Integer
        If MyH1 Is Nothing Then
            n = 0
            ReDim MyH1(0)
            MyH1(0) = New MOD_Helical.Helical_Anchor
        Else
            n = MyH1.GetUpperBound(0) + 1
            ReDim Preserve MyH1(n)
            MyH1(n) = CloneHelical(MyH1(Math.Max(CurH, 0)))
        End If
        MyH1(n).Name = "Helical " & CStr(n)
        LST_Helicals.Items.Add(MyH1(n).Name)
        LST_Helicals.SelectedIndex = n
    End Sub

    ''' <summary>
    ''' Removes the selected anchor; the last remaining one cannot be deleted.
    ''' </summary>
    Private Sub BTN_Delete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN_Delete.Click
        Dim k, n As Integer
        k = LST_Helicals.SelectedIndex
        If k < 0 Or MyH1 Is Nothing Then Exit Sub
        n = MyH1.GetUpperBound(0)
        If n = 0 Then
            MsgBox("At least one helical anchor is required.", MsgBoxStyle.Exclamation, "DEEP: Helical anchors")
            Exit Sub
        End If
        If MsgBox("Delete helical anchor " & MyH1(k).Name & "?", MsgBoxStyle.YesNo, "DEEP: Helical anchors") <> MsgBoxResult.Yes Then Exit Sub
        Array_RemoveItem(MyH1, k)
        CurH = -1
        LST_Helicals.Items.RemoveAt(k)
        LST_Helicals.SelectedIndex = Math.Min(k, n - 1)
    End Sub

    Private Sub BTNOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        ' Runs Validating and Validated of every box, so a value typed last is written into the
        ' shown item even when the focus never left its box.
        If Not Me.ValidateChildren() Then Exit Sub
        Dim B As Object
        For Each B In NumberBoxes()
            Try
                ValidatePositiveNumber(B)
            Catch ex As Exception
                ErrorProvider1.SetError(B, ex.Message)
                Exit Sub
            End Try
        Next
        Try
            ValidatePlates(TXT_Nhelix)
        Catch ex As Exception
            ErrorProvider1.SetError(TXT_Nhelix, ex.Message)
            Exit Sub
        End Try
        If CurH >= 0 Then
            MyH1(CurH).MAN = TXT_MAN.Text
            MyH1(CurH).TEL = TXT_TEL.Text
            MyH1(CurH).WEB = TXT_WEB.Text
        End If
        GetValues = True
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub BTNCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNCancel.Click
        GetValues = False
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub InitFormLocale()
        MOD_Localization.InitFormLocale(Me)
    End Sub
End Class
