Partial Public Class DeepMainElegant
    Inherits System.Windows.Forms.Form

#Region "Import"

    ' The engine's own text project. No file extension for it is named anywhere in the program,
    ' so the dialog offers text files and all files.
    Private Const ParatieImportFilter As String = "PARATIE text project (*.txt)|*.txt|All files (*.*)|*.*"

    ''' <summary>
    ''' File > Import: asks for a project of the spring-model engine, reads it and builds a new
    ''' project whose one design section is made from that file (as File > New makes one, then
    ''' WINPARA_ImportProject fills it). The current project is replaced.
    ''' </summary>
    Public Sub ImportFromParatie7()
        OpenFileDialog1.Filter = ParatieImportFilter
        OpenFileDialog1.CheckFileExists = True
        OpenFileDialog1.FileName = ""
        If OpenFileDialog1.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
        Dim FileName As String = OpenFileDialog1.FileName
        Dim Text As String
        Try
            Text = IO.File.ReadAllText(FileName)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "DeepXcav: Import file cannot be imported")
            Exit Sub
        End Try
        If Not ImportFromParatieText(Text) Then
            MsgBox("The file holds no project data that can be imported:" & vbNewLine & FileName, MsgBoxStyle.OkOnly, "DeepXcav: Import file cannot be imported")
            Exit Sub
        End If
        MyProjectFilename = ""
        Me.Text = Me.Tag & "Imported: " & IO.Path.GetFileName(FileName)
    End Sub

    ''' <summary>
    ''' Builds the project from the engine's text: a new default project in the file's unit
    ''' system, section 0 filled from the text, then the views refreshed. False, with the project
    ''' left as it was, when the text holds no project object with a MeasUnit line or when its
    ''' project object is refused.
    ''' </summary>
    Public Function ImportFromParatieText(ByVal Text As String) As Boolean
        Dim MyU As Integer = MOD_ImportParatie.WINPARA_FileUnitSystem(Text)
        If MyU = 0 Then Return False
        If Not MOD_ImportParatie.WINPARA_ProjectAccepted(Text, DesignSections(0)) Then Return False
        If tabFormHash Is Nothing Then tabFormHash = New Dictionary(Of TabPage, FormMainNew)
        CloseAllSectionViews()
        ' CreateNewProject builds its defaults in the unit system the section already holds
        ReDim Preserve DesignSections(0)
        DesignSections(0).ProjectInfo.UnitSystem = MyU
        CreateNewProject(DesignSections, False, True)
        Dim OK As Boolean = MOD_ImportParatie.WINPARA_ImportProject(Text, DesignSections(0), 0)
        GeneralInfo = DesignSections(0).MyInfo
        Try
            DesignSections_WallsToWallSections(DesignSections, WallSections, RT_WallSections)
        Catch ex As Exception
        End Try
        nDesignSection = 0
        ' the view CreateNewProject opened shows the section before the import
        CloseAllSectionViews()
        newDesignSectionView(0)
        ' section list, boring list, wall list, tree and views, as after opening a file
        UpdateMainWindowAfterLoad()
        Return OK
    End Function

#End Region

End Class
