''' <summary>
''' Localization of the windows. English is the program's own language: the designer texts are the
''' English texts. Other languages come from the XML files of the Language folder
''' (&lt;Name&gt;.xml, written with AddControlFormToXml and the Recurse...Xml routines):
''' &lt;Language id=".." name=".."&gt; &lt;Form name="FRM_X" text=".."&gt; &lt;Control name=".." text=".." labeltext=".."&gt;
''' ... &lt;Item name=".." text=".."/&gt; ... &lt;/Form&gt; &lt;/Language&gt;.
''' A text that the current language file does not hold keeps the control's own (English) text.
''' </summary>
Module MOD_Localization

    Public Class Lang

        ''' <summary>One language of the language list (shown by name).</summary>
        Public Class Language
            Public id As Integer
            Public name As String
            ''' <summary>Full path of the language file, "" when there is none.</summary>
            Public FileName As String = ""

            Public Sub New(ByVal myId As Integer, ByVal myName As String, ByVal myFile As String)
                id = myId
                name = myName
                FileName = myFile
            End Sub

            Public Overrides Function ToString() As String
                Return name
            End Function
        End Class

        Private Shared Languages As New List(Of Language)

        ''' <summary>
        ''' Builds the language list: English (id 0) and Italian (id 1), the languages the program
        ''' handles, and every further language file of the Language folder (its root's id and name
        ''' attributes, else the next free id and the file name). Sets ModMain.CurrentLanguage to the
        ''' language of ModMain.LangNumber when none is set yet.
        ''' </summary>
        Public Shared Sub initialize()
            Languages = New List(Of Language)
            Languages.Add(New Language(0, "English", LanguageFile("English")))
            Languages.Add(New Language(1, "Italian", LanguageFile("Italian")))
            Try
                Dim folder As String = LanguageFolder()
                If IO.Directory.Exists(folder) Then
                    For Each f As String In IO.Directory.GetFiles(folder, "*.xml")
                        Dim nm As String = IO.Path.GetFileNameWithoutExtension(f)
                        ' the report string files (EnglishReport.xml, ...) belong to the reports
                        If nm.EndsWith("Report", StringComparison.OrdinalIgnoreCase) Then Continue For
                        If Languages.Exists(Function(l) String.Equals(l.name, nm, StringComparison.OrdinalIgnoreCase)) Then Continue For
                        Dim myId As Integer = -1
                        Try
                            Using r As Xml.XmlReader = Xml.XmlReader.Create(f)
                                r.MoveToContent()
                                Dim a As String = r.GetAttribute("id")
                                If Not a Is Nothing Then myId = CInt(a)
                                Dim b As String = r.GetAttribute("name")
                                If Not String.IsNullOrEmpty(b) Then nm = b
                            End Using
                        Catch ex As Exception
                            Continue For
                        End Try
                        If myId < 0 OrElse Languages.Exists(Function(l) l.id = myId) Then
                            myId = Languages.Max(Function(l) l.id) + 1
                        End If
                        Languages.Add(New Language(myId, nm, f))
                    Next
                End If
            Catch ex As Exception
            End Try
            If ModMain.CurrentLanguage Is Nothing Then
                ModMain.CurrentLanguage = ById(ModMain.LangNumber)
                If ModMain.CurrentLanguage Is Nothing Then ModMain.CurrentLanguage = Languages(0)
            End If
        End Sub

        Public Shared Function GetLangaugesOrderedById() As List(Of Language)
            If Languages.Count = 0 Then initialize()
            Return Languages.OrderBy(Function(l) l.id).ToList
        End Function

        Friend Shared Function ById(ByVal myId As Integer) As Language
            Return Languages.Find(Function(l) l.id = myId)
        End Function
    End Class

    ''' <summary>Texts of the current language, per form name and control name (Nothing: own texts).</summary>
    Private Translations As Dictionary(Of String, Dictionary(Of String, Xml.XmlElement))

    ''' <summary>The own (English) text of every control, menu item and label changed so far.</summary>
    Private ReadOnly OwnTexts As New System.Runtime.CompilerServices.ConditionalWeakTable(Of Object, Dictionary(Of String, String))

    ''' <summary>
    ''' The Language folder: beside the program, or in the DEEP folder above it (as the report strings).
    ''' </summary>
    Friend Function LanguageFolder() As String
        Dim path As String = Application.StartupPath
        Try
            Dim pos As Integer = path.LastIndexOf("DEEP")
            If pos > 0 Then
                Dim p2 As String = path.Remove(pos + 4)
                If IO.Directory.Exists(p2 & "\Language") Then path = p2
            End If
        Catch ex As Exception
        End Try
        Return IO.Path.Combine(path, "Language")
    End Function

    Private Function LanguageFile(ByVal name As String) As String
        Dim f As String = IO.Path.Combine(LanguageFolder(), name & ".xml")
        If IO.File.Exists(f) Then Return f
        Return ""
    End Function

    ''' <summary>
    ''' Makes the language with this id current: its file (if any) is read and the texts of the
    ''' windows localized from now on come from it.
    ''' </summary>
    Public Sub SetCurrentLanguage(ByRef LangId As Integer)
        Dim L As Lang.Language = Lang.ById(LangId)
        If L Is Nothing Then
            Lang.initialize()
            L = Lang.ById(LangId)
        End If
        Translations = Nothing
        ModMain.LangNumber = LangId
        If L Is Nothing Then Exit Sub
        ModMain.CurrentLanguage = L
        If L.FileName = "" OrElse Not IO.File.Exists(L.FileName) Then Exit Sub
        Try
            Dim xDoc As New Xml.XmlDocument
            xDoc.Load(L.FileName)
            Dim T As New Dictionary(Of String, Dictionary(Of String, Xml.XmlElement))(StringComparer.OrdinalIgnoreCase)
            For Each fNode As Xml.XmlElement In xDoc.GetElementsByTagName("Form")
                Dim fName As String = fNode.GetAttribute("name")
                If fName = "" Then Continue For
                Dim D As Dictionary(Of String, Xml.XmlElement) = Nothing
                If Not T.TryGetValue(fName, D) Then
                    D = New Dictionary(Of String, Xml.XmlElement)(StringComparer.OrdinalIgnoreCase)
                    T(fName) = D
                End If
                D("") = fNode
                For Each c As Xml.XmlNode In fNode.SelectNodes(".//*[@name]")
                    Dim e As Xml.XmlElement = CType(c, Xml.XmlElement)
                    Dim n As String = e.GetAttribute("name")
                    If Not D.ContainsKey(n) Then D(n) = e
                Next
            Next
            Translations = T
        Catch ex As Exception
            Translations = Nothing
        End Try
    End Sub

    '==============================================================================================
    ' Reading (applying a language)
    '==============================================================================================

    Private Function FindEntry(ByVal FormName As String, ByVal ItemName As String) As Xml.XmlElement
        If Translations Is Nothing OrElse FormName Is Nothing OrElse ItemName Is Nothing Then Return Nothing
        Dim D As Dictionary(Of String, Xml.XmlElement) = Nothing
        If Not Translations.TryGetValue(FormName, D) Then Return Nothing
        Dim e As Xml.XmlElement = Nothing
        If D.TryGetValue(ItemName, e) Then Return e
        Return Nothing
    End Function

    ''' <summary>
    ''' Sets one text property of obj from the entry's attribute; without a translation the own text
    ''' kept from an earlier language switch comes back.
    ''' </summary>
    Private Sub ApplyText(ByVal obj As Object, ByVal entry As Xml.XmlElement, ByVal attr As String, ByVal getter As Func(Of String), ByVal setter As Action(Of String))
        Dim own As Dictionary(Of String, String) = OwnTexts.GetOrCreateValue(obj)
        Dim value As String = Nothing
        If Not entry Is Nothing AndAlso entry.HasAttribute(attr) Then value = entry.GetAttribute(attr)
        If Not value Is Nothing Then
            If Not own.ContainsKey(attr) Then own(attr) = getter()
            setter(value)
        ElseIf own.ContainsKey(attr) Then
            setter(own(attr))
        End If
    End Sub

    Private Sub ApplyControl(ByVal C As Control, ByVal entry As Xml.XmlElement)
        Try
            ApplyText(C, entry, "text", Function() C.Text, Sub(s) C.Text = s)
            Dim pLabel As Reflection.PropertyInfo = C.GetType.GetProperty("LabelText", GetType(String))
            If Not pLabel Is Nothing AndAlso pLabel.CanWrite Then
                ApplyText(C, entry, "labeltext", Function() CStr(pLabel.GetValue(C, Nothing)), Sub(s) pLabel.SetValue(C, s, Nothing))
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>Localizes a whole form (or user control) and all its controls.</summary>
    Public Sub InitFormLocale(ByVal F As Control)
        If F Is Nothing Then Exit Sub
        ApplyControl(F, FindEntry(F.Name, ""))
        For Each C As Control In F.Controls
            RecursiveInitFormLocale(C, F.Name)
        Next
        If TypeOf F Is Form Then
            Dim mm As MainMenu = CType(F, Form).Menu
            If Not mm Is Nothing Then
                For Each mi As MenuItem In mm.MenuItems
                    InitMenuItem(mi, F.Name)
                Next
            End If
        End If
        If Not F.ContextMenuStrip Is Nothing Then
            For Each it As ToolStripItem In F.ContextMenuStrip.Items
                InitToolMenuItem(it, F.Name)
            Next
        End If
    End Sub

    ''' <summary>Localizes a control of form FormName and its children (tool strip items included).</summary>
    Public Sub RecursiveInitFormLocale(ByVal C As Control, ByVal FormName As String)
        If C Is Nothing Then Exit Sub
        If C.Name <> "" Then ApplyControl(C, FindEntry(FormName, C.Name))
        If TypeOf C Is ToolStrip Then
            For Each it As ToolStripItem In CType(C, ToolStrip).Items
                InnerToolstripInitFormLocale(it, FormName)
            Next
        End If
        For Each ch As Control In C.Controls
            RecursiveInitFormLocale(ch, FormName)
        Next
    End Sub

    ''' <summary>Localizes a tool strip item of form FormName and its drop-down items.</summary>
    Public Sub InnerToolstripInitFormLocale(ByVal It As ToolStripItem, ByVal FormName As String)
        If It Is Nothing Then Exit Sub
        If It.Name <> "" Then
            Dim e As Xml.XmlElement = FindEntry(FormName, It.Name)
            ApplyText(It, e, "text", Function() It.Text, Sub(s) It.Text = s)
            ApplyText(It, e, "tooltip", Function() It.ToolTipText, Sub(s) It.ToolTipText = s)
        End If
        If TypeOf It Is ToolStripDropDownItem Then
            For Each sub1 As ToolStripItem In CType(It, ToolStripDropDownItem).DropDownItems
                InnerToolstripInitFormLocale(sub1, FormName)
            Next
        End If
    End Sub

    ''' <summary>Localizes a menu item of a context menu strip (and its sub-items).</summary>
    Public Sub InitToolMenuItem(ByVal It As ToolStripItem, ByVal FormName As String)
        InnerToolstripInitFormLocale(It, FormName)
    End Sub

    ''' <summary>Localizes a classic menu item of form FormName and its sub-items.</summary>
    Public Sub InitMenuItem(ByVal Mi As MenuItem, ByVal FormName As String)
        If Mi Is Nothing Then Exit Sub
        If Mi.Name <> "" Then ApplyText(Mi, FindEntry(FormName, Mi.Name), "text", Function() Mi.Text, Sub(s) Mi.Text = s)
        For Each sub1 As MenuItem In Mi.MenuItems
            InitMenuItem(sub1, FormName)
        Next
    End Sub

    '==============================================================================================
    ' Writing (exporting the texts to translate)
    '==============================================================================================

    Private Function ParentNode(ByRef xDoc As Xml.XmlDocument, ByVal node As Xml.XmlElement) As Xml.XmlElement
        If Not node Is Nothing Then Return node
        If xDoc.DocumentElement Is Nothing Then
            Dim root As Xml.XmlElement = xDoc.CreateElement("Language")
            If Not ModMain.CurrentLanguage Is Nothing Then
                root.SetAttribute("id", ModMain.CurrentLanguage.id.ToString)
                root.SetAttribute("name", ModMain.CurrentLanguage.name)
            End If
            xDoc.AppendChild(root)
        End If
        Return xDoc.DocumentElement
    End Function

    ''' <summary>
    ''' Writes a form (or user control) with the texts of all its controls under node (the root
    ''' &lt;Language&gt; element when node is Nothing) and returns the form's element.
    ''' </summary>
    Public Function AddControlFormToXml(ByVal F As Control, ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement) As Xml.XmlElement
        If F Is Nothing Or xDoc Is Nothing Then Return Nothing
        Dim parent As Xml.XmlElement = ParentNode(xDoc, node)
        Dim xForm As Xml.XmlElement = xDoc.CreateElement("Form")
        xForm.SetAttribute("name", F.Name)
        If Not String.IsNullOrEmpty(F.Text) Then xForm.SetAttribute("text", F.Text)
        parent.AppendChild(xForm)
        For Each C As Control In F.Controls
            RecurseControlXml(C, xDoc, xForm)
        Next
        If TypeOf F Is Form Then
            Dim mm As MainMenu = CType(F, Form).Menu
            If Not mm Is Nothing Then
                For Each mi As MenuItem In mm.MenuItems
                    RecurseMenuItemItemXml(mi, xDoc, xForm)
                Next
            End If
        End If
        If Not F.ContextMenuStrip Is Nothing Then
            For Each it As ToolStripItem In F.ContextMenuStrip.Items
                RecurseToolMenuItemItemXml(it, xDoc, xForm)
            Next
        End If
        Return xForm
    End Function

    ''' <summary>Same as AddControlFormToXml for a user control (the design section page).</summary>
    Public Function AddUserControlToXml(ByVal U As UserControl, ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement) As Xml.XmlElement
        Return AddControlFormToXml(U, xDoc, node)
    End Function

    ''' <summary>
    ''' Writes a control (name, text, label text) under parent and its children under it; a control
    ''' without a name passes its children to parent.
    ''' </summary>
    Public Sub RecurseControlXml(ByVal C As Control, ByRef xDoc As Xml.XmlDocument, ByRef parent As Xml.XmlElement)
        If C Is Nothing Or xDoc Is Nothing Then Exit Sub
        Dim here As Xml.XmlElement = ParentNode(xDoc, parent)
        If C.Name <> "" Then
            Dim e As Xml.XmlElement = xDoc.CreateElement("Control")
            e.SetAttribute("name", C.Name)
            If Not String.IsNullOrEmpty(C.Text) Then e.SetAttribute("text", C.Text)
            Try
                Dim pLabel As Reflection.PropertyInfo = C.GetType.GetProperty("LabelText", GetType(String))
                If Not pLabel Is Nothing Then
                    Dim s As String = CStr(pLabel.GetValue(C, Nothing))
                    If Not String.IsNullOrEmpty(s) Then e.SetAttribute("labeltext", s)
                End If
            Catch ex As Exception
            End Try
            here.AppendChild(e)
            here = e
        End If
        If TypeOf C Is ToolStrip Then
            For Each it As ToolStripItem In CType(C, ToolStrip).Items
                RecurseToolMenuItemItemXml(it, xDoc, here)
            Next
        End If
        For Each ch As Control In C.Controls
            RecurseControlXml(ch, xDoc, here)
        Next
    End Sub

    ''' <summary>Writes a tool strip item (name, text, tool tip) and its drop-down items under parent.</summary>
    Public Sub RecurseToolMenuItemItemXml(ByVal It As ToolStripItem, ByRef xDoc As Xml.XmlDocument, ByRef parent As Xml.XmlElement)
        If It Is Nothing Or xDoc Is Nothing Then Exit Sub
        Dim here As Xml.XmlElement = ParentNode(xDoc, parent)
        If It.Name <> "" Then
            Dim e As Xml.XmlElement = xDoc.CreateElement("Item")
            e.SetAttribute("name", It.Name)
            If Not String.IsNullOrEmpty(It.Text) Then e.SetAttribute("text", It.Text)
            If Not String.IsNullOrEmpty(It.ToolTipText) Then e.SetAttribute("tooltip", It.ToolTipText)
            here.AppendChild(e)
            here = e
        End If
        If TypeOf It Is ToolStripDropDownItem Then
            For Each sub1 As ToolStripItem In CType(It, ToolStripDropDownItem).DropDownItems
                RecurseToolMenuItemItemXml(sub1, xDoc, here)
            Next
        End If
    End Sub

    ''' <summary>Writes a classic menu item and its sub-items under parent.</summary>
    Public Sub RecurseMenuItemItemXml(ByVal Mi As MenuItem, ByRef xDoc As Xml.XmlDocument, ByRef parent As Xml.XmlElement)
        If Mi Is Nothing Or xDoc Is Nothing Then Exit Sub
        Dim here As Xml.XmlElement = ParentNode(xDoc, parent)
        If Mi.Name <> "" Then
            Dim e As Xml.XmlElement = xDoc.CreateElement("Item")
            e.SetAttribute("name", Mi.Name)
            If Not String.IsNullOrEmpty(Mi.Text) Then e.SetAttribute("text", Mi.Text)
            here.AppendChild(e)
            here = e
        End If
        For Each sub1 As MenuItem In Mi.MenuItems
            RecurseMenuItemItemXml(sub1, xDoc, here)
        Next
    End Sub

End Module
