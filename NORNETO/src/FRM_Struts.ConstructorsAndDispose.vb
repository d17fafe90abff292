' Two constructors for the struts form. One builds the form only to add its controls to an XML
' localization document. The other lists the current struts, shows the form as a modal dialog,
' and, if GetValues is true afterwards, writes the edited struts back to ModMain.Struts, caps
' strut-type support indices, and redraws and resets every design section.
Imports System.Math
Imports VB = Microsoft.VisualBasic
Imports DEEPEXCLOUD.OBJECTS.Utility

Partial Public Class FRM_Struts
    Inherits System.Windows.Forms.Form

    Public Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)
        GetValues = False
        InitializeComponent()
        InitFormLocale()
        MOD_Localization.AddControlFormToXml(Me, xDoc, node)
    End Sub

    Public Sub New(ByVal nSindex As Integer)
        GetValues = False
        InitializeComponent()
        InitFormLocale()
        UpdateMyUnits(ModMain.DesignSections(ModMain.nDesignSection).MyInfo)
        UpdateMaterials1()
        Dim nStruts, i, j, k As Integer
        MOD_SteelBeams.UpdateBeamListFromDataBase(CBX_SteelSection, ModMain.DesignSections(ModMain.nDesignSection).SizeStandard, ModMain.ReadMetricSteelMemberDatabase, False, True)
        MOD_SteelBeams.UpdatePipeListFromDB("~", CBX_Pipe, ModMain.DesignSections(ModMain.nDesignSection).SizeStandard)
        UpdateEUdesignations(ModMain.Show_EuropeanBeamDimensions)
        Try
            ' GetUpperBound throws when Struts is Nothing, so -1 marks an empty list and skips
            ' filling the list box.
            nStruts = ModMain.Struts.GetUpperBound(0)
        Catch ex As Exception
            nStruts = -1
        End Try
        If Not nStruts < 0 Then
            ReDim Preserve MyST1(nStruts)
            MyST1 = ModMain.Struts
            For i = 0 To nStruts
                LST_Struts.Items.Add(MyST1(i).Name)
            Next
            ReDim MyST1(nStruts)
            MyST1 = ModMain.Struts
            UpdateStrutForm(MyST1(0))
            ' Clamps the requested selection to the last strut, e.g. nSindex 5 with upper bound 2
            ' selects index 2.
            LST_Struts.SelectedIndex = Math.Min(nSindex, nStruts)
        End If
        Update_RedesignItems(ModMain.DesignSections(ModMain.nDesignSection).DEEP_RED(0))
        ShowDialog()
        If GetValues Then
            nStruts = MyST1.GetUpperBound(0)
            ' Rebuilds the global array at the edited size and copies each strut across.
            ReDim ModMain.Struts(nStruts)
            For i = 0 To nStruts
                ModMain.Struts(i) = MyST1(i)
            Next
            Try
                For j = 0 To ModMain.DesignSections.GetUpperBound(0)
                    Try
                        For k = 0 To ModMain.DesignSections(j).Supports.GetUpperBound(0)
                            If ModMain.DesignSections(j).Supports(k).Type = 2 Or ModMain.DesignSections(j).Supports(k).Type = 1 Then
                                ' Supports of type 1 or 2 keep an index into the struts array, so
                                ' an index of 4 becomes 2 when only three struts remain.
                                ModMain.DesignSections(j).Supports(k).Index = Math.Min(ModMain.DesignSections(j).Supports(k).Index, nStruts)
                            End If
                        Next
                    Catch ex As Exception
                    End Try
                Next
            Catch ex As Exception
            End Try
            MOD_DesignSections.UpdateBitmapsNow(ModMain.DesignSections, True, 0)
            MOD_DesignSections.ResetALLDesignSections(ModMain.DesignSections)
        End If
        ' Releases the form after the modal dialog has closed.
        MyBase.Dispose()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
