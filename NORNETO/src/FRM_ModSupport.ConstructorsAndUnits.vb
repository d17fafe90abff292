' Partial form class for viewing and editing one support (prop, anchor or slab) of a design
' section at a given construction stage. The second constructor runs the whole dialog: it resolves
' the parent section, fills unit labels, clamps the wall index and depth range, loads the form
' from the support, and shows the form modally. After the dialog closes, it writes the edited
' values back into the shared DesignSections array only when GetValues is True, then disposes the
' form. The first constructor only builds the controls and records them into a localization XML
' node.
Option Explicit On
Option Strict On
Partial Public Class FRM_ModSupport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checked after ShowDialog returns; only when True are the edited values copied back into the
    ''' section's support array.
    ''' </summary>
    Public GetValues As Boolean = False
    Private MySPIndex As Integer = 0

    ''' <summary>
    ''' Localization-only constructor: builds the controls and exports them into the given XML node
    ''' without loading a support or showing the dialog.
    ''' </summary>
    Public Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)
        MyBase.New()
        Me.InitializeComponent()
        InitFormLocale()
        MOD_Localization.AddControlFormToXml(Me, xDoc, node)

    End Sub
    ''' <summary>
    ''' Calling this constructor blocks until the dialog closes, because it calls ShowDialog itself;
    ''' ValuesAreChangedB reports to the caller whether the support was overwritten.
    ''' </summary>
    Public Sub New(ByRef MyCurrentSP As Integer, ByVal MyStage As Integer, nSectionCur1 As Integer, ByRef ValuesAreChangedB As Boolean)
        MyBase.New()
        Elegant.Ui.RibbonLicenser.LicenseKey = "XXXX-XXXX-XXXX-XXXX-XXXX-XXXX-XXXX-XXXX"
        Me.InitializeComponent()
        InitFormLocale()
        Me.MyStage1 = MyStage
        Me.nSectionCur = nSectionCur1
        ' From here on, every lookup uses the parent section's index instead of the index passed
        ' in, so supports, walls and stages come from the parent.
        Dim ParentSection As Integer = MOD_DesignSections.GetMyDSparent(DesignSections, Me.nSectionCur)
        Me.nSectionCur = ParentSection
        UpdateMyUnits(DesignSections(Me.nSectionCur).MyInfo)
        Me.MySP = DesignSections(Me.nSectionCur).Supports(MyCurrentSP)
        Me.MySPindexNew = MyCurrentSP
        If LangNumber = 1 Then
            Me.SLAB_EffectI.LabelText = " Grado di incastro agli estremi (%)"
            Me.CBX_Permanent.Items(0) = "Vincolo temporaneo"
            Me.CBX_Permanent.Items(1) = "Vincolo permanente"
            Me.CHK_Slab_ApplySameLoad.Text = "Applica il carico a tutte le fasi"
        End If
        Me.Text = Me.Text & ", Stage: " & CStr(MyStage)
        ' Only stage 0's UseSprings flag decides whether this label stays visible, whatever stage
        ' is being edited.
        If DesignSections(Me.nSectionCur).Stages(0).UseSprings = False Then Me.LAB_ParatieBehave.Visible = False

        Me.LAB_Windex.Text = Me.LAB_Windex.Text & " " & CStr(Me.MySP.WallIndex) & ", End: " & CStr(Me.MySP.WallIndexEnd)

        ' A negative wall index defaults to the left wall (0). It switches to the right wall when
        ' the support's X lies within wall 1's span, e.g. wall 1 X=10, W=0.8 and support X=10.5
        ' gives 1.
        If Me.MySP.WallIndex < 0 Then
            Me.MySP.WallIndex = 0
            If DesignSections(Me.nSectionCur).UseRightWall = True Then
                If Me.MySP.X >= DesignSections(Me.nSectionCur).MyWall(1).X And Me.MySP.X <= DesignSections(Me.nSectionCur).MyWall(1).X + DesignSections(Me.nSectionCur).MyWall(1).W Then
                    Me.MySP.WallIndex = 1
                End If
            End If
        End If
        Me.tempMatIndex = Me.MySP.MatIndex
        Me.tempMatType = Me.MySP.MatType
        ' Fallback depth range is the wall's top down to top minus length (Top=0, L=12 gives 0 to
        ' -12). It is replaced by the stage-specific element top and bottom unless those calls
        ' throw.
        MyZmax = DesignSections(Me.nSectionCur).MyWall(MySP.WallIndex).Top
        MyZmin = MyZmax - DesignSections(Me.nSectionCur).MyWall(MySP.WallIndex).L
        Try
            MyZmax = DesignSections(Me.nSectionCur).WallElements(0).WallElementTopCurrentStage(MyStage, DesignSections(Me.nSectionCur).MyWall(MySP.WallIndex), DesignSections(Me.nSectionCur).WallElements, MySP.WallIndex)
            MyZmin = DesignSections(Me.nSectionCur).WallElements(0).WallElementBottomCurrentStage(MyStage, DesignSections(Me.nSectionCur).MyWall(MySP.WallIndex), DesignSections(Me.nSectionCur).WallElements, MySP.WallIndex)
        Catch ex As Exception
        End Try

        Try
            CorrelationValuePicker1.YAxisTitle = Me.CorrelationValuePicker1.YAxisTitle + " (" & MODprojectInfo.GeneralInfo.UnitF & ")"
            CorrelationValuePicker1.XAxisTitle = Me.CorrelationValuePicker1.XAxisTitle + " (" & MODprojectInfo.GeneralInfo.UnitM & ")"
            Me.CorrelationValuePicker1.showPanel(False)
            Me.DGV_SLabs.Enabled = False
            ' The moment envelope is shown only for type 3 supports when both the stage and the
            ' section are calculated; otherwise a "no envelope" label is shown instead.
            If DesignSections(Me.nSectionCur).Supports(MyCurrentSP).Type = 3 And DesignSections(Me.nSectionCur).Stages(MyStage).IsCalculated = True And DesignSections(Me.nSectionCur).IsCalculated = True Then
                Me.CorrelationValuePicker1.Visible = True
                Me.CorrelationValuePicker1.Enabled = True
                Me.LAB_EnvelopeNo.Visible = False
                ' The slab is picked by the support's Index, and the stored forces and the stage's
                ' FS_ULT value feed the envelope picker.
                UpdateMomentEnv(Slabs(DesignSections(Me.nSectionCur).Supports(MyCurrentSP).Index), DesignSections(Me.nSectionCur).Supports(MyCurrentSP).Index, DesignSections(Me.nSectionCur).Supports(MyCurrentSP).Fx, DesignSections(Me.nSectionCur).Supports(MyCurrentSP).M, DesignSections(Me.nSectionCur).Supports(MyCurrentSP).S, DesignSections(Me.nSectionCur).Supports(MyCurrentSP).FS_ULT(MyStage))
            Else
                Me.LAB_EnvelopeNo.Visible = True
                Me.CorrelationValuePicker1.Enabled = False
            End If
        Catch ex As Exception
        End Try

        UpdateSupportForm(Me.MySP, MyStage)
        UpdateResults(DesignSections(Me.nSectionCur).Supports(MyCurrentSP), MyStage)
        MySPIndex = Me.MySP.Index

        DisableNotApplicableItemsForTwoWalls(Me.MySP.Type, Me.MySP)

        tempMatIndex = Me.MySP.MatIndex
        tempMatType = Me.MySP.MatType

        If ModMain.LangNumber = 1 Then
            Me.BTN_SlaveNo.Text = "Collega ai nodi master"
            Me.BTN_SlaveYes.Text = "Collega ai nodi Slave"
        End If
        If DesignSections(nSectionCur).MyWall(Me.MySP.WallIndex).WallType = 7 Then
            TXT_X.Enabled = True
        End If
        If Me.MySP.Type = 3 Then
            If DesignSections(Me.nSectionCur).ConcCodeIndex > 1 Then
                Me.LAB_SLAB_ENVELOPES.Visible = True
            End If
        End If

        ' Setting Checked to True then False forces two CheckedChanged events, so its handlers run
        ' even though the box ends unchecked.
        CHK_ChangeType.Checked = True
        CHK_ChangeType.Checked = False

        If LangNumber = 1 Then Me.CHK_ChangeType.Text = "Modifica tipo di supporto"
        Me.ShowDialog() '..show dialog instead of form. 
        ' Cleared before the check so a cancelled dialog always reports no change.
        ValuesAreChangedB = False
        If Me.GetValues = True Then
            ValuesAreChangedB = True
            ' Form values are written into the support held in the array, not into the MySP copy,
            ' before lengths are rechecked against walls and stages.
            GetSupport(DesignSections(nSectionCur).Supports(MyCurrentSP), MyStage)
            Recheck_SupportLengths(DesignSections(Me.nSectionCur).Supports, DesignSections(Me.nSectionCur).MyWall, DesignSections(Me.nSectionCur).Stages, DesignSections(nSectionCur).ProjectInfo, DesignSections(Me.nSectionCur))

            ' Keeps the wall index resolved above if the written-back support still carries a
            ' negative one.
            If DesignSections(nSectionCur).Supports(MyCurrentSP).WallIndex < 0 Then
                DesignSections(nSectionCur).Supports(MyCurrentSP).WallIndex = Me.MySP.WallIndex
            End If
            Dim Mome As Double
            Try
                Dim j As Integer
                ' Each wale beam attached to this support index gets refreshed coordinates for the
                ' edited stage.
                For j = 0 To DesignSections(Me.nSectionCur).WaleBeams.GetUpperBound(0)
                    If DesignSections(Me.nSectionCur).WaleBeams(j).Supportindex = MyCurrentSP Then
                        DesignSections(Me.nSectionCur).WaleBeams(j).PassSupportCoordinates(DesignSections(Me.nSectionCur), MyStage, WaleSections, j)
                    End If
                Next
            Catch ex As Exception

            End Try

            Try
                ' If the fixity value cannot be converted to Double, MomentEffective keeps its
                ' previous value.
                Mome = Convert.ToDouble(Me.SLAB_EffectI.Value)
                DesignSections(Me.nSectionCur).Supports(MyCurrentSP).MomentEffective = Mome
            Catch ex As Exception

            End Try

            ' Links across the whole section are re-examined last, after every support field is
            ' final.
            Call ExamineAllLinks(Me.nSectionCur, DesignSections)
        End If
        ' The form disposes itself, since the constructor owns its full lifecycle; the caller gets
        ' back an instance that is already disposed.
        Me.Dispose()

    End Sub
    ''' <summary>
    ''' Copies the project's unit strings into the unit labels beside the inputs; stiffness labels
    ''' combine force with displacement or with radians.
    ''' </summary>
    Private Sub UpdateMyUnits(ByVal MyI As MODprojectInfo.ProjectInformation)
        Dim MyUnitI As String = MyI.UnitI
        Dim MyUnitSxx As String = MyI.UnitSxx
        Dim MyUnitA As String = MyI.UnitA
        Dim MyUnitFy As String = MyI.UnitFy
        Dim MyUnitE As String = MyI.UnitE
        Dim MyUnitM As String = MyI.UnitM

        Me.LAB_SP1.Text = MyI.UnitF & "/" & MyI.UnitD
        Me.LAB_Frot.Text = MyI.UnitF & "/rad"

        Me.LAB_S1.Text = MyI.UnitS
        Me.LAB_FL1.Text = MyI.UnitWL
        Me.LAB_FL2.Text = MyI.UnitWL
        Me.LAB_WL1.Text = MyI.UnitS

        Me.LAB_F1.Text = MyI.UnitF
        Me.LAB_F2.Text = MyI.UnitF
        Me.LAB_F3.Text = MyI.UnitF
        Me.LAB_F4.Text = MyI.UnitF
        Me.LAB_F5.Text = MyI.UnitF
        Me.LAB_F6.Text = MyI.UnitF
        Me.LAB_F7.Text = MyI.UnitF
        Me.LAB_F8.Text = MyI.UnitF
        Me.LAB_F9.Text = MyI.UnitF
        Me.LAB_F10.Text = MyI.UnitF
        Me.LAB_F11.Text = MyI.UnitF
        Me.LAB_F12.Text = MyI.UnitF
        Me.LAB_F13.Text = MyI.UnitF
        Me.LAB_F14.Text = MyI.UnitF
        Me.LAB_F15.Text = MyI.UnitF
        Me.LAB_F16.Text = MyI.UnitF
        Me.LAB_F17.Text = MyI.UnitF

        Me.LAB_M1.Text = MyUnitM
        Me.LAB_M2.Text = MyUnitM
        Me.LAB_M3.Text = MyUnitM
        Me.LAB_M4.Text = MyUnitM
        Me.LAB_M5.Text = MyUnitM
        Me.LAB_M7.Text = MyUnitM
        Me.LAB_M8.Text = MyUnitM
        Me.LAB_M9.Text = MyUnitM
        Me.LAB_M10.Text = MyUnitM
        Me.LAB_M11.Text = MyUnitM
        Me.LAB_M12.Text = MyUnitM

        Me.LAB_L2.Text = MyI.UnitL
        Me.LAB_L3.Text = MyI.UnitL
        Me.LAB_L5.Text = MyI.UnitL
        Me.LAB_L6.Text = MyI.UnitL
        Me.LAB_L8.Text = MyI.UnitL
        Me.LAB_L9.Text = MyI.UnitL
        Me.LAB_L10.Text = MyI.UnitL

    End Sub

End Class
