' Stand-in for Microsoft.Office.Interop.Word (Word automation: the application, document and the objects the report export drives), written from the program's calls.
Namespace Microsoft.Office.Interop.Word

    ' Constants, with the values of Word's object model.
    Public Enum WdParagraphAlignment
        wdAlignParagraphRight = 2
    End Enum

    Public Enum WdFieldType
        wdFieldNumPages = 26
        wdFieldPage = 33
    End Enum

    Public Enum WdSeekView
        wdSeekMainDocument = 0
        wdSeekCurrentPageHeader = 9
    End Enum

    Public Enum WdAutoFitBehavior
        wdAutoFitWindow = 2
    End Enum

    Public Enum WdRowHeightRule
        wdRowHeightAuto = 0
    End Enum

    Public Enum WdSaveOptions
        wdDoNotSaveChanges = 0
    End Enum

    ''' <summary>
    ''' The application. No Word runs here: documents are built in memory and saved as one RTF
    ''' file holding the inserted RTF files in order, with the paragraphs, page breaks and header
    ''' fields added through the object model. Registered under the ProgID Word.Application for
    ''' the late-bound path (Type.GetTypeFromProgID + Activator.CreateInstance).
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)>
    <System.Runtime.InteropServices.ProgId("Word.Application")>
    <System.Runtime.InteropServices.Guid("2E5F6C4A-7B1D-4C8E-9A3F-5D6E7F8A9B0C")>
    <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDispatch)>
    Public Class ApplicationClass

        Private ReadOnly myDocuments As Documents
        Private myWindow As Window

        Public Sub New()
            myDocuments = New Documents(Me)
        End Sub

        Public ReadOnly Property Documents() As Documents
            Get
                Return myDocuments
            End Get
        End Property

        ''' <summary>The window of the most recently added document.</summary>
        Public ReadOnly Property ActiveWindow() As Window
            Get
                If myWindow Is Nothing Then Throw New System.InvalidOperationException("No document is open.")
                Return myWindow
            End Get
        End Property

        Friend Sub Activate(ByVal doc As Document)
            myWindow = New Window(doc)
        End Sub

        ''' <summary>Closes every document without saving.</summary>
        Public Sub Quit()
            myDocuments.Clear()
            myWindow = Nothing
        End Sub

        Public Sub Quit(ByVal SaveChanges As Object)
            Quit()
        End Sub

    End Class

    Public Class Documents

        Private ReadOnly app As ApplicationClass
        Private ReadOnly list As New List(Of Document)

        Friend Sub New(ByVal app As ApplicationClass)
            Me.app = app
        End Sub

        ''' <summary>Creates a new empty document and makes it the active one.</summary>
        Public Function Add() As Document
            Dim d As New Document()
            list.Add(d)
            app.Activate(d)
            Return d
        End Function

        Public ReadOnly Property Count() As Integer
            Get
                Return list.Count
            End Get
        End Property

        Friend Sub Clear()
            list.Clear()
        End Sub

    End Class

    ''' <summary>
    ''' A document: the main text and the page header, each kept as RTF, plus the font and
    ''' colour tables gathered from the inserted files.
    ''' </summary>
    Public Class Document

        Friend ReadOnly Body As New Story()
        Friend ReadOnly Header As New Story()
        Friend ReadOnly Fonts As New List(Of String)
        Friend ReadOnly Colors As New List(Of String)
        Private ReadOnly myTables As New Tables()

        ''' <summary>The whole main text.</summary>
        Public Function Range() As Range
            Return New Range(Me, Body)
        End Function

        ''' <summary>
        ''' Tables of the document. The stand-in keeps inserted text as RTF and does not lay it out,
        ''' so it holds no table objects to fit.
        ''' </summary>
        Public ReadOnly Property Tables() As Tables
            Get
                Return myTables
            End Get
        End Property

        ''' <summary>Writes the document as a single RTF file.</summary>
        Public Sub SaveAs(ByVal FileName As Object)
            Dim sb As New System.Text.StringBuilder()
            sb.Append("{\rtf1\ansi\ansicpg1252\deff0")
            sb.Append("{\fonttbl")
            If Fonts.Count = 0 Then
                sb.Append("{\f0\fswiss Arial;}")
            Else
                For Each f As String In Fonts
                    sb.Append(f)
                Next
            End If
            sb.Append("}")
            sb.Append("{\colortbl;")
            For Each c As String In Colors
                sb.Append(c).Append(";")
            Next
            sb.Append("}")
            If Header.Text.Length > 0 Then
                sb.Append("{\header\pard\plain").Append(Header.AlignmentWord).Append(" ").Append(Header.Text.ToString()).Append("\par}")
            End If
            sb.Append(Body.AlignmentWord).Append(Body.Text.ToString())
            sb.Append("}")
            System.IO.File.WriteAllText(CStr(FileName), sb.ToString(), Rtf.Latin1)
        End Sub

        ''' <summary>Appends an RTF file: its fonts and colours join the document's tables.</summary>
        Friend Sub AppendRtfFile(ByVal story As Story, ByVal fileName As String)
            Dim piece As Rtf.Piece = Rtf.Read(System.IO.File.ReadAllText(fileName, Rtf.Latin1))
            Dim fontMap As New Dictionary(Of Integer, Integer)
            For Each kv As KeyValuePair(Of Integer, String) In piece.Fonts
                Dim n As Integer = Fonts.Count
                fontMap(kv.Key) = n
                Fonts.Add("{\f" & n & kv.Value & "}")
            Next
            Dim colorOffset As Integer = Colors.Count
            Colors.AddRange(piece.Colors)
            story.Text.Append("{").Append(Rtf.Renumber(piece.Body, fontMap, colorOffset)).Append("}")
        End Sub

    End Class

    ''' <summary>Main text or header text of a document, as RTF.</summary>
    Friend Class Story
        Public ReadOnly Text As New System.Text.StringBuilder()
        Public Alignment As Integer = -1

        Public ReadOnly Property AlignmentWord() As String
            Get
                Select Case Alignment
                    Case 1 : Return "\qc"
                    Case WdParagraphAlignment.wdAlignParagraphRight : Return "\qr"
                    Case 3 : Return "\qj"
                    Case Else : Return ""
                End Select
            End Get
        End Property
    End Class

    ''' <summary>A place in a story; the stand-in always works at the story's end.</summary>
    Public Class Range

        Friend ReadOnly Doc As Document
        Friend ReadOnly Story As Story

        Friend Sub New(ByVal doc As Document, ByVal story As Story)
            Me.Doc = doc
            Me.Story = story
        End Sub

        Public ReadOnly Property Paragraphs() As Paragraphs
            Get
                Return New Paragraphs(Doc, Story)
            End Get
        End Property

        ''' <summary>Inserts the contents of an RTF file.</summary>
        Public Sub InsertFile(ByVal FileName As Object)
            Doc.AppendRtfFile(Story, CStr(FileName))
        End Sub

        ''' <summary>Inserts a page break.</summary>
        Public Sub InsertBreak()
            Story.Text.Append("\page ")
        End Sub

    End Class

    Public Class Paragraphs

        Private ReadOnly doc As Document
        Private ReadOnly story As Story

        Friend Sub New(ByVal doc As Document, ByVal story As Story)
            Me.doc = doc
            Me.story = story
        End Sub

        Public ReadOnly Property Last() As Paragraph
            Get
                Return New Paragraph(doc, story)
            End Get
        End Property

        ''' <summary>Adds an empty paragraph at the end.</summary>
        Public Sub Add()
            story.Text.Append("\par ")
        End Sub

        Public Property Alignment() As WdParagraphAlignment
            Get
                Return CType(story.Alignment, WdParagraphAlignment)
            End Get
            Set(ByVal value As WdParagraphAlignment)
                story.Alignment = value
            End Set
        End Property

    End Class

    Public Class Paragraph

        Private ReadOnly doc As Document
        Private ReadOnly story As Story

        Friend Sub New(ByVal doc As Document, ByVal story As Story)
            Me.doc = doc
            Me.story = story
        End Sub

        Public ReadOnly Property Range() As Range
            Get
                Return New Range(doc, story)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Shared part of the pane and the selection: both answer Paragraphs with the paragraphs of
    ''' the story being edited (the program reads the pane's Paragraphs member on the selection).
    ''' </summary>
    Public MustInherit Class StoryView

        Friend ReadOnly Win As Window

        Friend Sub New(ByVal win As Window)
            Me.Win = win
        End Sub

        Public ReadOnly Property Paragraphs() As Paragraphs
            Get
                Return New Paragraphs(Win.Doc, Win.CurrentStory)
            End Get
        End Property

    End Class

    Public Class Window

        Friend ReadOnly Doc As Document
        Friend Seek As WdSeekView = WdSeekView.wdSeekMainDocument
        Private ReadOnly myPane As Pane

        Friend Sub New(ByVal doc As Document)
            Me.Doc = doc
            myPane = New Pane(Me)
        End Sub

        ''' <summary>The story the selection is in: the header while the view is on it, else the main text.</summary>
        Friend ReadOnly Property CurrentStory() As Story
            Get
                If Seek = WdSeekView.wdSeekCurrentPageHeader Then Return Doc.Header
                Return Doc.Body
            End Get
        End Property

        Public ReadOnly Property ActivePane() As Pane
            Get
                Return myPane
            End Get
        End Property

        Public ReadOnly Property Selection() As Selection
            Get
                Return New Selection(Me)
            End Get
        End Property

    End Class

    Public Class Pane
        Inherits StoryView

        Friend Sub New(ByVal win As Window)
            MyBase.New(win)
        End Sub

        Public ReadOnly Property View() As View
            Get
                Return New View(Win)
            End Get
        End Property

        Public ReadOnly Property Selection() As Selection
            Get
                Return New Selection(Win)
            End Get
        End Property

    End Class

    Public Class View

        Private ReadOnly win As Window

        Friend Sub New(ByVal win As Window)
            Me.win = win
        End Sub

        Public Property SeekView() As WdSeekView
            Get
                Return win.Seek
            End Get
            Set(ByVal value As WdSeekView)
                win.Seek = value
            End Set
        End Property

    End Class

    ''' <summary>The insertion point, at the end of the current story.</summary>
    Public Class Selection
        Inherits StoryView

        Friend Sub New(ByVal win As Window)
            MyBase.New(win)
        End Sub

        Public ReadOnly Property Range() As Range
            Get
                Return New Range(Win.Doc, Win.CurrentStory)
            End Get
        End Property

        Public ReadOnly Property Fields() As Fields
            Get
                Return New Fields()
            End Get
        End Property

        Public Sub TypeText(ByVal Text As String)
            Win.CurrentStory.Text.Append(Rtf.Escape(Text))
        End Sub

    End Class

    Public Class Fields

        ''' <summary>Inserts a PAGE or NUMPAGES field at the range.</summary>
        Public Sub Add(ByVal Range As Range, ByVal Type As WdFieldType)
            Dim code As String
            Select Case Type
                Case WdFieldType.wdFieldPage : code = "PAGE"
                Case WdFieldType.wdFieldNumPages : code = "NUMPAGES"
                Case Else : Throw New System.ArgumentException("Field type " & CInt(Type) & " is not supported.")
            End Select
            Range.Story.Text.Append("{\field{\*\fldinst " & code & "}{\fldrslt 1}}")
        End Sub

    End Class

    Public Class Tables

        Private ReadOnly list As New List(Of Table)

        Public ReadOnly Property Count() As Integer
            Get
                Return list.Count
            End Get
        End Property

        ''' <summary>Table by 1-based index.</summary>
        Public Function Item(ByVal Index As Integer) As Table
            Return list(Index - 1)
        End Function

    End Class

    Public Class Table
        Public Property AllowAutoFit As Boolean
        Public Property LeftPadding As Single
        Public Property RightPadding As Single
        Public ReadOnly Property Rows As New Rows()
        Public Property Behavior As WdAutoFitBehavior

        Public Sub AutoFitBehavior(ByVal Behavior As WdAutoFitBehavior)
            Me.Behavior = Behavior
        End Sub
    End Class

    Public Class Rows
        Public Property HeightRule As WdRowHeightRule
    End Class

End Namespace
