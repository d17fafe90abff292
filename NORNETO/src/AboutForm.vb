''' <summary>
''' About box of the main window. The product, version, copyright and description come from the
''' assembly information; MyVersion is the project-file version the program writes.
''' </summary>
Public Class AboutForm

    Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()
        AddControlFormToXml(Me, xDoc, node)

    End Sub

    ''' <summary>
    ''' OpenMode is the Tag of the button that opened the box: 1 (Check for Updates) checks the update
    ''' list first (MOD_Updates) and offers the download of a newer version of this edition; the box
    ''' opens on the product page. The box is shown modally; New returns when it is closed.
    ''' </summary>
    Public Sub New(ByRef OpenMode As Integer)
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()

        Try
            With My.Application.Info
                LAB_Product.Text = .ProductName
                If .Title <> "" Then Me.Text = "About " & .Title
                LAB_Version.Text = "Version " & .Version.ToString & "   (project file version " & ModMain.MyVersion & ")"
                LAB_Copyright.Text = .Copyright
                LAB_Company.Text = .CompanyName
                TXT_Description.Text = .Description
            End With
        Catch ex As Exception
        End Try

        Try
            Dim s As String = ""
            s &= "Program folder: " & ModMain.ParentDirectory & vbCrLf
            s &= "Executable: " & Application.ExecutablePath & vbCrLf
            s &= "Operating system: " & Environment.OSVersion.ToString & vbCrLf
            s &= "64-bit process: " & Environment.Is64BitProcess & vbCrLf
            s &= ".NET runtime: " & Environment.Version.ToString & vbCrLf
            s &= "Culture: " & Globalization.CultureInfo.CurrentCulture.Name & vbCrLf
            TXT_System.Text = s
        Catch ex As Exception
        End Try

        TAB_About.SelectedTab = TAB_Product
        If OpenMode = 1 Then
            Try
                Dim wwwAD As String = ""
                Dim sameEdition As Boolean = False
                If Check_Update(MyProgName, wwwAD, sameEdition) And sameEdition Then Download_Update(wwwAD, True)
            Catch ex As Exception
            End Try
        End If

        ShowDialog()
    End Sub

    Private Sub BTNOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub InitFormLocale()
        MOD_Localization.InitFormLocale(Me)
    End Sub

End Class
