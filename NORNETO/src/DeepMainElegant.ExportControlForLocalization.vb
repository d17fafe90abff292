' Exports the main window's menus and popup menus into an XML document for localization by passing
' each part to the MOD_Localization helpers. The form itself is registered first, and the value
' returned for it becomes the parent for every popup-menu and application-menu item. If the design
' tab control holds at least one page, the FormMainNew hosted on the first page is registered as a
' user control, and its menus go under the value returned for it instead. The method never reads
' or edits xDoc itself; all XML work happens inside the helpers, which receive xDoc and a parent
' value on every call.
Partial Public Class DeepMainElegant
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Neither xDoc nor node is reassigned in this method, so passing them ByRef does not change
    ''' what the caller holds afterwards. Both are forwarded unchanged to the two registration
    ''' calls. Only xDoc goes on to the recursive helpers, which get one of the two returned parents
    ''' instead of node.
    ''' </summary>
    Public Sub ExportControlForLocalization(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)
        ' The returned value is kept in xFormNode and used only as the parent for the popup and
        ' application menus at the end of the method. Those loops run whether or not a design tab
        ' exists.
        Dim xFormNode = MOD_Localization.AddControlFormToXml(Me, xDoc, node)

        ' With no tab pages, the whole design-view section is skipped: no user control is
        ' registered and none of its menus are exported. Only the form-level menus below are
        ' processed then.
        If TabControlDesignSection.TabPages.Count > 0 Then

            ' Only the first tab page's first control is used. If that page has no controls,
            ' Controls(0) throws ArgumentOutOfRangeException. If its first control is not a
            ' FormMainNew, CType throws InvalidCastException and nothing after this line runs.
            Dim oForm As FormMainNew = CType(TabControlDesignSection.TabPages(0).Controls(0), FormMainNew)

            ' The form is handed over through a UserControl-typed variable. Afterwards, oForm is
            ' re-read from that variable, so the menu loops below use whatever object ouserControl
            ' holds once the call returns.
            Dim ouserControl As Windows.Forms.UserControl = oForm
            Dim xUserControlNode = MOD_Localization.AddUserControlToXml(ouserControl, xDoc, node)
            oForm = CType(ouserControl, FormMainNew)


            ' oNode is the value returned for the user control. Every menu of the hosted form is
            ' attached under it rather than under xFormNode, so in the export those items sit
            ' beneath the user control and not beneath the main form.
            Dim oNode As System.Xml.XmlElement = xUserControlNode

            ' Eight of the classic menus below (Excavation through Footing, including CNTM_Right)
            ' walk their MenuItems collections with RecurseMenuItemItemXml. One top-level item is
            ' passed per call, and any descent into submenus is left to that helper.
            For Each oItem As MenuItem In oForm.ExcavationMenu.MenuItems
                Call MOD_Localization.RecurseMenuItemItemXml(oItem, xDoc, oNode)
            Next
            For Each oItem As MenuItem In oForm.SupportMenu.MenuItems
                Call MOD_Localization.RecurseMenuItemItemXml(oItem, xDoc, oNode)
            Next
            For Each oItem As MenuItem In oForm.WallMenu.MenuItems
                Call MOD_Localization.RecurseMenuItemItemXml(oItem, xDoc, oNode)
            Next
            For Each oItem As MenuItem In oForm.BoringsMenu.MenuItems
                Call MOD_Localization.RecurseMenuItemItemXml(oItem, xDoc, oNode)
            Next
            For Each oItem As MenuItem In oForm.SurchargeMenu.MenuItems
                Call MOD_Localization.RecurseMenuItemItemXml(oItem, xDoc, oNode)
            Next
            For Each oItem As MenuItem In oForm.LineLoadMenu.MenuItems
                Call MOD_Localization.RecurseMenuItemItemXml(oItem, xDoc, oNode)
            Next
            For Each oItem As MenuItem In oForm.CNTM_Right.MenuItems
                Call MOD_Localization.RecurseMenuItemItemXml(oItem, xDoc, oNode)
            Next
            For Each oItem As MenuItem In oForm.FootingMenu.MenuItems
                Call MOD_Localization.RecurseMenuItemItemXml(oItem, xDoc, oNode)
            Next

            ' BuildingMenu and CNTM_Stages are ToolStrip-based, so they use the ToolStrip variant
            ' of the helper. Because the loop variable is typed as ToolStripMenuItem, each entry
            ' of Items is cast. A separator or any other non-menu-item entry in either strip would
            ' throw InvalidCastException.
            For Each oItem As ToolStripMenuItem In oForm.BuildingMenu.Items
                Call MOD_Localization.RecurseToolMenuItemItemXml(oItem, xDoc, oNode)
            Next
            For Each oItem As ToolStripMenuItem In oForm.CNTM_Stages.Items
                Call MOD_Localization.RecurseToolMenuItemItemXml(oItem, xDoc, oNode)
            Next
            ' GeneralActMenu is a classic menu again, so it goes back to RecurseMenuItemItemXml
            ' with the same oNode parent. It is processed last among the hosted form's menus.
            For Each oItem As MenuItem In oForm.GeneralActMenu.MenuItems
                Call MOD_Localization.RecurseMenuItemItemXml(oItem, xDoc, oNode)
            Next

        End If


        ' Every numbered popup menu listed from here on is walked the same way, with each item
        ' placed under xFormNode. A popup menu not named in one of these loops is left out of the
        ' export, so adding a new one requires adding another loop. Each entry in Items is cast to
        ' Control by the typed loop variable, and an entry that is not a Control throws
        ' InvalidCastException.
        For Each oItem As Windows.Forms.Control In PopupMenu1.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next
        For Each oItem As Windows.Forms.Control In PopupMenu2.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next
        For Each oItem As Windows.Forms.Control In PopupMenu3.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next

        For Each oItem As Windows.Forms.Control In PopupMenu5.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next

        For Each oItem As Windows.Forms.Control In PopupMenu6.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next

        For Each oItem As Windows.Forms.Control In PopupMenu7.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next

        For Each oItem As Windows.Forms.Control In PopupMenu8.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next

        For Each oItem As Windows.Forms.Control In PopupMenu9.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next

        For Each oItem As Windows.Forms.Control In PopupMenu10.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next

        For Each oItem As Windows.Forms.Control In PopupMenu11.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next

        For Each oItem As Windows.Forms.Control In PopupMenu12.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next
        For Each oItem As Windows.Forms.Control In PopupMenu13.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next

        For Each oItem As Windows.Forms.Control In PopupMenu14.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next

        For Each oItem As Windows.Forms.Control In PopupMenu15.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next

        For Each oItem As Windows.Forms.Control In PopupMenu16.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next

        For Each oItem As Windows.Forms.Control In PopupMenu17.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next

        For Each oItem As Windows.Forms.Control In PopupMenu18.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next

        For Each oItem As Windows.Forms.Control In PopupMenu19.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next

        For Each oItem As Windows.Forms.Control In PopupMenu20.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next

        For Each oItem As Windows.Forms.Control In PopupMenu21.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next

        For Each oItem As Windows.Forms.Control In PopupMenu22.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next

        For Each oItem As Windows.Forms.Control In PopupMenu23.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next
        For Each oItem As Windows.Forms.Control In PopupMenu24.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next
        For Each oItem As Windows.Forms.Control In PopupMenu25.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next
        For Each oItem As Windows.Forms.Control In PopupMenu26.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next
        For Each oItem As Windows.Forms.Control In PopupMenu27.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next
        For Each oItem As Windows.Forms.Control In PopupMenu28.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next
        For Each oItem As Windows.Forms.Control In PopupMenu29.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next

        For Each oItem As Windows.Forms.Control In PopupMenu30.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next
        For Each oItem As Windows.Forms.Control In PopupMenu31.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next

        For Each oItem As Windows.Forms.Control In PopupMenu32.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next
        For Each oItem As Windows.Forms.Control In PopupMenu33.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next
        For Each oItem As Windows.Forms.Control In PopupMenu34.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next
        For Each oItem As Windows.Forms.Control In PopupMenu35.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next
        For Each oItem As Windows.Forms.Control In PopupMenu36.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next
        For Each oItem As Windows.Forms.Control In PopupMenu37.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next
        For Each oItem As Windows.Forms.Control In PopupMenu38.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next

        For Each oItem As Windows.Forms.Control In PopupMenu39.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next
        For Each oItem As Windows.Forms.Control In PopupMenu40.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next

        For Each oItem As Windows.Forms.Control In PopupMenu41.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next

        For Each oItem As Windows.Forms.Control In PopupMenu42.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next
        For Each oItem As Windows.Forms.Control In PopupMenu43.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next
        For Each oItem As Windows.Forms.Control In PopupMenu44.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next
        For Each oItem As Windows.Forms.Control In PopupMenu45.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next
        For Each oItem As Windows.Forms.Control In PopupMenu46.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next
        For Each oItem As Windows.Forms.Control In PopupMenu47.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next

        For Each oItem As Windows.Forms.Control In PopupMenu48.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next

        For Each oItem As Windows.Forms.Control In PopupMenu49.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next

        For Each oItem As Windows.Forms.Control In PopupMenu50.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next

        For Each oItem As Windows.Forms.Control In PopupMenu51.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next
        For Each oItem As Windows.Forms.Control In PopupMenu52.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next
        For Each oItem As Windows.Forms.Control In PopupMenu53.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next
        For Each oItem As Windows.Forms.Control In PopupMenu54.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next
        For Each oItem As Windows.Forms.Control In PopupMenu55.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next


        ' The application menu and its right-pane popup are exported after all numbered popups.
        ' Their items also go under xFormNode, not under the user-control node, and they are
        ' exported even when there is no design tab page.
        For Each oItem As Windows.Forms.Control In ApplicationMenu1.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next

        ' This is the final loop, so its items are the last ones handed to the helpers. No further
        ' steps follow before the method returns.
        For Each oItem As Windows.Forms.Control In ApplicationMenuRightPanePopupMenu1.Items
            Call MOD_Localization.RecurseControlXml(oItem, xDoc, xFormNode)
        Next

    End Sub

End Class
