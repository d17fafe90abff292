' Loads localized report text from an XML language file and looks it up by id, holds shared report
' settings, and exports a DevExpress report to a Word document through Office interop.
' initializeStrings must run first, or lstr and sstr return only empty strings. exportToWord
' renders the report, then copies each page into its own one-page report. It exports that page to
' a temporary RTF file, appends the file to one Word document and deletes it before saving.
Imports System.Drawing.Imaging
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraReports.Parameters
Imports System.Drawing

Partial Module Reports
    Public xmlPath As String = Application.StartupPath & "\temp_xml\"
    Public strings As System.Xml.XmlNode = Nothing
    Public sectionsStrings As System.Xml.XmlNode = Nothing
    ''' <summary>
    ''' Any failure, such as unloaded strings or no matching node, gives an empty string instead of
    ''' an exception.
    ''' </summary>
    Function lstr(ByRef id As String) As String
        Try
            lstr = strings.SelectSingleNode(id).InnerText
        Catch e As Exception
            lstr = ""
        End Try
    End Function
    ''' <summary>
    ''' A numeric id becomes the element name "Str" plus the number, so 7 reads node Str7.
    ''' </summary>
    Function lstr(ByRef id As Integer) As String
        Try
            lstr = strings.SelectSingleNode("Str" & id).InnerText
        Catch e As Exception
            lstr = ""
        End Try
    End Function

    ''' <summary>
    ''' Section ids use the "Sec" prefix, so 3 reads node Sec3.
    ''' </summary>
    Function sstr(ByRef id As Integer) As String
        Try
            sstr = sectionsStrings.SelectSingleNode("Sec" & id).InnerText
        Catch e As Exception
            sstr = ""
        End Try
    End Function

    Sub initializeStrings()
        Dim path As String = Application.StartupPath
        Dim pos As Integer
        Try
            pos = path.LastIndexOf("DEEP")
            ' A match at index 0 is not trimmed; otherwise C:\DEEP\bin\Debug becomes C:\DEEP,
            ' where the Language folder is looked up.
            If pos > 0 Then
                path = path.Remove(pos + 4)
            End If
        Catch e As Exception
        End Try
        Dim doc As New Xml.XmlDataDocument()
        doc.Load(path & "\Language\" & CurrentLanguage.name & "Report.xml")
        strings = doc.SelectSingleNode("Language").SelectSingleNode("ReportStrings")
        sectionsStrings = doc.SelectSingleNode("Language").SelectSingleNode("SectionStrings")
    End Sub
    ''' <summary>
    ''' The logo is copied from a newly created form's image when the module is initialized.
    ''' </summary>
    Public logoImage As New Bitmap(New FRM_Reports().imgReportLogo.Image)
    Public useInfoRectInSketches As Boolean = True
    Public useInfoRectInGraphs As Boolean = True
    Dim initialized As Boolean = False

    Sub initlialize()
        Try
            SubReport.initialize()
        Catch ex As Exception

        End Try
    End Sub

    Function exportToWord(ByRef report As DevExpress.XtraReports.UI.XtraReport, ByRef fileName As String) As Boolean
        If IsNothing(report) Then
            exportToWord = False
            Exit Function
        End If
        Dim wrdApp As Microsoft.Office.Interop.Word.ApplicationClass = Nothing
        Try
            report.ExportOptions.Rtf.ExportMode = RtfExportMode.SingleFilePageByPage

            ' The report must be rendered before its Pages can be read below.
            report.CreateDocument()


            wrdApp = New Microsoft.Office.Interop.Word.ApplicationClass
            Dim wrdDocs As Microsoft.Office.Interop.Word.Documents = _
                           wrdApp.Documents

            Dim wrdDoc As Microsoft.Office.Interop.Word.Document = wrdDocs.Add()

            Dim i As Integer
            For i = 0 To report.Pages.Count - 1
                Dim xr As DevExpress.XtraReports.UI.XtraReport = New DevExpress.XtraReports.UI.XtraReport
                Dim cpb As ReportHeaderBand = New ReportHeaderBand
                xr.ExportOptions.Rtf.ExportMode = RtfExportMode.SingleFilePageByPage
                xr.Bands.Add(cpb)
                xr.CreateDocument()
                xr.Pages.Add(report.Pages(i))
                xr.PrintingSystem.ContinuousPageNumbering = True
                ' For fileName "out.doc", page 0 goes to "out.doc0_tmp.rtf".
                Dim tmpName As String = fileName & i.ToString() & "_tmp.rtf"
                xr.ExportToRtf(tmpName)
                ' Each page is inserted at the end, so the pages keep their order.
                wrdDoc.Range().Paragraphs.Last.Range.InsertFile(tmpName)

                System.IO.File.Delete(tmpName)
            Next
            wrdDoc.SaveAs(fileName)

            wrdApp.Quit()
            exportToWord = True
        Catch e As Exception
            ' Word is quit without saving, and the function returns False.
            If wrdApp IsNot Nothing Then
                Try
                    wrdApp.Quit(False)
                Catch ex As Exception
                End Try
            End If
            exportToWord = False
        End Try
    End Function

End Module
