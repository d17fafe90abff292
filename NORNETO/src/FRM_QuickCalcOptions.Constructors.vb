' Shows calculation options for one stage of a design section as a modal dialog that runs entirely
' inside the constructor. The main constructor picks the section, loads the stage into the
' controls through Update_CalcForm, then localizes and sizes the form and blocks in ShowDialog.
' Only when GetValues is True afterwards are bitmaps refreshed, values copied back by GetCalcData
' and links re-examined; the form is disposed either way.
Imports NORNETO.MOD_DesignSections
Imports NORNETO.MOD_Geometry
Imports NORNETO.MOD_Eurocodes

Partial Public Class FRM_QuickCalcOptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' While False, closing the dialog leaves the design section untouched.
    ''' </summary>
    Dim GetValues As Boolean = False

#Region "Combaco"

    ''' <summary>
    ''' Builds the form only to pass it, with the given document and element, to
    ''' AddControlFormToXml; no dialog is shown.
    ''' </summary>
    Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)
        ' Questa chiamata è richiesta dalla finestra di progettazione.
        InitializeComponent()
        InitFormLocale()
        ' Aggiungere il codice di inizializzazione dopo la chiamata a InitializeComponent
        AddControlFormToXml(Me, xDoc, node)
    End Sub

#End Region

    Public Sub New(ByVal MyN As Integer, ByVal EditRight As Boolean, ByVal EditBoth As Boolean, ByVal nDES1 As Integer, ByVal OptionSelect As Integer)
        ' Questa chiamata è richiesta dalla finestra di progettazione.
        InitializeComponent()
        InitFormLocale()
        Me.nDES = nDES1
        ' With option 18 the given index is used as is, and links are not re-examined later; other
        ' options work on the section returned by GetMyDSparent.
        If Not OptionSelect = 18 Then
            Me.nDES = GetMyDSparent(DesignSections, Me.nDES)
        End If
        Me.Width = 245
        Me.Height = 350
        If LangNumber = 1 Then '1=Italian, 2=Engish, 3=German,4=French
            CBX_ProblemType.Items.Clear()
            CBX_ProblemType.Items.Add("Paratie affacciate (scavo tra le due)")
            CBX_ProblemType.Items.Add("Cofferdam (scavo esterno alle paratie)")
            CBX_ProblemType.Items.Add("Scavo a sinistra")
            CBX_ProblemType.Items.Add("Scavo a destra")
            CBX_ProblemType.Text = CBX_ProblemType.Items.Item(0)
            Me.Text = "Opzioni di calcolo"
        End If
        EditRight1 = EditRight
        EditBoth1 = EditBoth
        OptionSelect1 = OptionSelect

        LAB_S3.Text = MODprojectInfo.GeneralInfo.UnitS
        RB_PrestThisStage.Text = RB_PrestThisStage.Text & " (" & MyN & ")"

        ' EditRight loads stage MyN from the second wall's StagesR instead of Stages.
        If EditRight = False Then
            Update_CalcForm(DesignSections(nDES).Stages(MyN), nDES, MyN)
        Else
            Update_CalcForm(DesignSections(nDES).StagesR(MyN), nDES, MyN)
        End If
        ' If neither wall flag applies and the section has no right wall, tSTR stays Nothing and
        ' the title gains only a trailing space.
        Dim tSTR As String
        If EditBoth = True Then
            tSTR = "for Both Walls"
            If LangNumber = 1 Then '1=Italian, 2=Engish, 3=German,4=French
                tSTR = " "
            End If
        Else
            If EditRight = True Then
                tSTR = "for 2nd Wall ONLY"
                If LangNumber = 1 Then '1=Italian, 2=Engish, 3=German,4=French
                    tSTR = "per 2a paratia"
                End If
            End If
            If DesignSections(nDES).UseRightWall = True And EditRight = False Then
                tSTR = "for 1st Wall ONLY"
                If LangNumber = 1 Then '1=Italian, 2=Engish, 3=German,4=French
                    tSTR = "per 1a paratia"
                End If
            End If
        End If
        Me.Text = Me.Text & " " & tSTR
        Me.Width = EfgGroupBox2.Width + 10
        ' Options 7, 8 and 19 stack EfgGroupBox2 below their own group and move the buttons, so
        ' the height set below follows the buttons.
        If OptionSelect1 = 7 Or OptionSelect1 = 8 Then
            Me.Width = GRB_7_8.Width + 10
            EfgGroupBox2.Top = GRB_7_8.Height + GRB_7_8.Left + 10
            RBTN_OK_.Top = RBTN_OK_.Top + 15
            RBTN_Cancel_.Top = RBTN_OK_.Top
        End If
        If OptionSelect1 = 6 Then
            Me.Width = EfgGroup6_Settlement.Width + 10
        End If
        If OptionSelect1 = 19 Then
            Me.Width = Group_Basal.Width + 10
            EfgGroupBox2.Top = Group_Basal.Height + Group_Basal.Left + 10
            RBTN_OK_.Top = EfgGroupBox2.Top + EfgGroupBox2.Height + 5
            RBTN_Cancel_.Top = RBTN_OK_.Top
        End If

        Me.Height = RBTN_OK_.Top + RBTN_OK_.Height + 30
        ' A Stages upper bound of 4 gives range boxes of 1 and 4; a bound of 1 or less starts the
        ' range at 0.
        Nst = DesignSections(nDES).Stages.GetUpperBound(0)
        TXT_Pr2.Text = Nst
        If Nst > 1 Then
            TXT_Pr1.Text = 1
        Else
            TXT_Pr1.Text = 0
        End If


        ShowDialog()

        If GetValues = True Then
            UpdateBitmapsNow(DesignSections, True, nDES)
            ' Option 17 on a two-wall section saves to both walls, whatever EditBoth was passed.
            If OptionSelect1 = 17 And DesignSections(nDES).UseRightWall = True Then EditBoth = True
            GetCalcData(MyN, EditRight, EditBoth, DesignSections(nDES))
            If Not OptionSelect = 18 Then
                ExamineAllLinks(nDES, DesignSections)
            End If

        End If

        MyBase.Dispose()

    End Sub

End Class
