' Lets the user edit a list of slabs on a working copy and write the edits back to shared
' module-level state. The second constructor runs the whole edit: it copies either the global
' Slabs or the slabs inside ConcreteLaggingSections into MySL1, fills the list and rebar combo
' boxes, and shows itself modally. After the dialog closes, getValues decides whether MySL1
' replaces the source. On write-back it clamps slab support indices, refreshes bitmaps and resets
' all design sections. The first constructor only registers the form's controls into an XML node.
Imports DEEPLibrary
Imports DEEPLibrary.MOD_Slabs
Imports NORNETO.MOD_Concrete

Partial Public Class FRM_Slabs
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads no slab data, so it is only used to record the form's controls into the given XML
    ''' element.
    ''' </summary>
    Public Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As Xml.XmlElement)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()
        AddControlFormToXml(Me, xDoc, node)
    End Sub
    ''' <summary>
    ''' Shows and disposes the form itself, so callers must not call ShowDialog on the returned
    ''' instance.
    ''' </summary>
    Public Sub New(ByVal nSectionCur1 As Integer, ByVal nSindex As Integer, ByVal UseConcreteLaggingSections As Boolean)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()

        ' Must be set before UpdateMyUnits and Update_RedesignItems index DesignSections with it.
        nSectionCur = nSectionCur1

        UpdateMaterials1()

        UpdateYieldStrengths()

        Dim i As Integer
        Dim IND As Integer

        If UseConcreteLaggingSections = False Then

            IND = Slabs.GetUpperBound(0)
            ReDim Preserve MySL1(IND)

            Call UpdateMyUnits(DesignSections(nSectionCur).MyInfo)

            For i = 0 To IND

                CopySlab(Slabs(i), MySL1(i))
                ' Envelopes are copied only for a calculated section; any exception here is
                ' ignored, and the slab still gets its strengths and list entry.
                Try
                    If DesignSections(nSectionCur1).IsCalculated = True Then

                        Dim j As Integer
                        Dim N As Integer = Slabs(i).Menv.GetUpperBound(0)

                        ' Fresh arrays of upper bound N are allocated, then filled element by
                        ' element.
                        ReDim MySL1(i).Menv(N)
                        ReDim MySL1(i).Nenv(N)

                        For j = 0 To N

                            MySL1(i).Menv(j) = Slabs(i).Menv(j)
                            MySL1(i).Nenv(j) = Slabs(i).Nenv(j)

                        Next


                    End If


                Catch ex As System.Exception

                End Try

                MySL1(i).Fc = Slabs(i).Fc
                MySL1(i).Fy = Slabs(i).Fy
                LST_Slabs.Items.Add(MySL1(i).Name)

            Next
        Else

            IND = ConcreteLaggingSections.GetUpperBound(0)
            ReDim Preserve MySL1(IND)

            Call UpdateMyUnits(DesignSections(nSectionCur).MyInfo)

            For i = 0 To IND

                CopySlab(ConcreteLaggingSections(i).MySlab, MySL1(i))

                MySL1(i).Fc = ConcreteLaggingSections(i).MySlab.Fc
                MySL1(i).Fy = ConcreteLaggingSections(i).MySlab.Fy
                LST_Slabs.Items.Add(MySL1(i).Name)
            Next


        End If



        ' Bottom and top bars use section 0's size standard, while the vertical bar uses
        ' nDesignSection's.
        UploadARebarCBX(Me.CBX_Rbot, Rebars, DesignSections(0).SizeStandard)
        UploadARebarCBX(Me.CBX_Rtop, Rebars, DesignSections(0).SizeStandard)
        UploadARebarCBX(Me.CBX_Rv, Rebars, DesignSections(nDesignSection).SizeStandard)

        ' Clamps the start selection, e.g. nSindex 5 with IND 2 selects 2, and -1 selects 0.
        LST_Slabs.SelectedIndex = Math.Max(Math.Min(nSindex, IND), 0)

        CorrelationValuePicker1.YAxisTitle += " (" & GeneralInfo.UnitF & ")"
        CorrelationValuePicker1.XAxisTitle += " (" & GeneralInfo.UnitM & ")"

        CorrelationValuePicker1.showPanel(False)

        Update_RedesignItems(DesignSections(nSectionCur).DEEP_RED(0))

        Dim Conc As Boolean = False

        ' The labels switch to fck/fyk for the Eurocode2 size standard.
        If DesignSections(0).SizeStandard = rebarStandards.Eurocode2 Then
            Conc = True
        End If

        If Conc Then
            Label16.Text = "fck"
            Label5.Text = "fyk"

        Else

        End If

        ShowDialog()

        ' When false, the edits in MySL1 are discarded and nothing is written back.
        If getValues = False Then

        Else

            IND = MySL1.GetUpperBound(0)
            If Not UseConcreteLaggingSections Then
                ' Without Preserve, Slabs is rebuilt with exactly IND+1 entries from the working
                ' copy.
                ReDim Slabs(IND)
                For i = 0 To IND

                    CopySlab(MySL1(i), Slabs(i))

                Next


                Try

                    Dim j As Integer

                    For j = 0 To DesignSections.GetUpperBound(0)

                        Try
                            For i = 0 To DesignSections(j).Supports.GetUpperBound(0)
                                If DesignSections(j).Supports(i).Type = SupportInfo.SupportType.SlabSupport Then
                                    ' Keeps support references inside the new slab range, e.g.
                                    ' Index 4 with IND 2 becomes 2.
                                    DesignSections(j).Supports(i).Index = Math.Min(DesignSections(j).Supports(i).Index, IND)
                                End If
                            Next
                        Catch ex As Exception

                        End Try
                    Next

                Catch ex As Exception

                End Try
            Else
                ReDim Preserve ConcreteLaggingSections(IND)
                Dim NCL = New ConcreteLagging("temp")
                For i = 0 To IND


                    CopySlab(MySL1(i), ConcreteLaggingSections(i).MySlab)
                Next
            End If
            ' Runs only after write-back, so bitmaps and sections reflect the edited slabs.
            UpdateBitmapsNow(DesignSections, True, nSectionCur)
            ResetALLDesignSections(DesignSections)
        End If

        Me.Dispose()

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Designer components are released only on an explicit dispose, not from the finalizer
        ' path.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
