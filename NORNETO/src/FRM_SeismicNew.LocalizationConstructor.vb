' Constructor overload that builds the form and then writes the form and the items of each of its
' seven context menus into a localization XML document under the given node.
Option Strict Off
Option Explicit On

Imports System.Math
Imports CLR_Utilities
Imports DeepExCloud

Partial Class FRM_SeismicNew
    Inherits System.Windows.Forms.Form

    Dim GetValues As Boolean = False
    Dim IsUpdatingB As Boolean = True

    Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)
        ' This call is required by the designer.
        InitializeComponent()
        ' Called right after InitializeComponent, so any control it touches already exists.
        InitFormLocale()

        ' Add any initialization after the InitializeComponent() call.

        'Localization translations
        'form
        Dim newnode As Xml.XmlElement = MOD_Localization.AddControlFormToXml(Me, xDoc, node)

        'control
        For Each subitem As ToolStripItem In Me.CNTM_Abase.Items
            ' Passing newnode, the element returned for the form, puts every menu item's entry
            ' under that form's element rather than directly under node; only top-level items are
            ' looped here, and any nested items are left to the called routine.
            MOD_Localization.RecurseToolMenuItemItemXml(subitem, xDoc, newnode)
        Next
        For Each subitem As ToolStripItem In Me.CNTM_Importance.Items
            MOD_Localization.RecurseToolMenuItemItemXml(subitem, xDoc, newnode)
        Next
        For Each subitem As ToolStripItem In Me.CNTM_R.Items
            MOD_Localization.RecurseToolMenuItemItemXml(subitem, xDoc, newnode)
        Next
        For Each subitem As ToolStripItem In Me.CNTM_S.Items
            MOD_Localization.RecurseToolMenuItemItemXml(subitem, xDoc, newnode)
        Next
        For Each subitem As ToolStripItem In Me.CNTM_Stopo.Items
            MOD_Localization.RecurseToolMenuItemItemXml(subitem, xDoc, newnode)
        Next
        For Each subitem As ToolStripItem In Me.CNTM_VmaxByAmax.Items
            MOD_Localization.RecurseToolMenuItemItemXml(subitem, xDoc, newnode)
        Next
        ' The general-purpose ContextMenuStrip1 is recorded the same way as the named menus above.
        For Each subitem As ToolStripItem In Me.ContextMenuStrip1.Items
            MOD_Localization.RecurseToolMenuItemItemXml(subitem, xDoc, newnode)
        Next
    End Sub

End Class
