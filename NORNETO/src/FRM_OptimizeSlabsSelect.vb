Imports System
Imports System.Math


Public Class FRM_OptimizeSlabsSelect

    Private GetValsB As Boolean = False
    ''' <summary>
    ''' Stays -1 when the dialog is cancelled or closed. It is set to the chosen list index only
    ''' after OK.
    ''' </summary>
    Public MyVAL As Integer = -1

    Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()
        ' Aggiungere le istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        InitFormLocale()
        ' Records this form's controls under node for translation.
        AddControlFormToXml(Me, xDoc, node)

    End Sub

    Public Sub New(ByRef MyL() As Integer, ByRef MyA() As Double, ByRef tempS() As String)

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()
        ' Aggiungere le istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        InitFormLocale()

        Dim MySec As Integer
        MySec = nDesignSection
        MySec = GetMyDSparent(DesignSections, MySec)

        For i As Integer = 0 To tempS.GetUpperBound(0)
            LST.Items.Add(tempS(i))
        Next

        ' tempS must hold at least one entry, otherwise setting index 0 throws.
        LST.SelectedIndex = 0

        ' ShowDialog blocks inside the constructor. Both buttons set DialogResult and hide the form,
        ' which ends the modal loop, so the caller reads MyVAL once New returns.
        ShowDialog()
        If GetValsB = True Then
            MyVAL = LST.SelectedIndex
            ExamineAllLinks(MySec, DesignSections)
        End If


    End Sub

    Public Sub New(ByRef tempS() As String, ByRef MyDescribe As String, ByRef MyListText As String)

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()
        ' Aggiungere le istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        InitFormLocale()

        Dim MySec As Integer
        MySec = nDesignSection
        MySec = GetMyDSparent(DesignSections, MySec)

        For i As Integer = 0 To tempS.GetUpperBound(0)
            LST.Items.Add(tempS(i))
        Next

        Me.Text = MyDescribe
        Me.GroupBox1.Text = MyListText

        LST.SelectedIndex = 0

        ShowDialog()
        If GetValsB = True Then
            MyVAL = LST.SelectedIndex
            ExamineAllLinks(MySec, DesignSections)
        End If
    End Sub


    Private Sub UpdateLST(ByRef SL() As Object, ByRef MyA() As Double, ByRef MyI As ProjectInformation, ByRef IsCircularB As Boolean)

        Dim Mys As String

        For I As Integer = 0 To SL.GetUpperBound(0)
            Mys = ""

            Mys = "Asteel= " & Round(MyA(I), MyI.RoundA) & " " & MyI.UnitA

            Mys = Mys & ": Reinforcement= " & Slab_ReturnReinforcementString(SL(I), " ", IsCircularB)


            Mys = Mys & ", Size:  D= " & Math.Round(SL(I).D, 3) & " " & MyI.UnitD & ", B= " & Math.Round(SL(I).Bf, 3) & " " & MyI.UnitD

            LST.Items.Add(Mys)
        Next


    End Sub

    Private Sub BTNCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub BTNOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        ' Set before hiding so the check after ShowDialog sees the confirmation.
        GetValsB = True
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub



    Private Sub InitFormLocale()
        MOD_Localization.InitFormLocale(Me)
    End Sub

End Class
