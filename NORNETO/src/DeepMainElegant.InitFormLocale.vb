Option Explicit On

Partial Public Class DeepMainElegant
    Inherits System.Windows.Forms.Form

#Region " change language functions "

    '----------------------------------------------------
    ' funzione che imposta la lingua a runtime sul form
    '----------------------------------------------------
    Private Sub InitFormLocale()

        ' imposta la lingua sul form
        MOD_Localization.InitFormLocale(Me)

        ' imposta la lingua nelle section buttons
        For Each smi As System.Windows.Forms.ToolStripMenuItem In CNTM_Sections.Items
            ' The typed loop variable casts every entry to ToolStripMenuItem, so a separator or
            ' any other item type added to CNTM_Sections would throw an InvalidCastException here.
            MOD_Localization.InitToolMenuItem(smi, Me.Name)
        Next

        ' imposta la lingua nel PopupMenu1
        With PopupMenu1
            ' Each popup menu is listed by name, so a popup added to the form is covered by this
            ' method only if it gets a block of its own like this one.
            For Each ctr As Control In .Items
                ' Every item of the menu is cast to Control by the loop variable and passed down
                ' with this form's name rather than the menu's, the same as for every other menu
                ' in this method.
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu1

        ' imposta la lingua nel PopupMenu2
        With PopupMenu2
            ' Like every block here, this walks only the items this menu holds at the moment of
            ' the call; items added to it later stay in whatever language they were created with
            ' until this method runs again.
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu2


        ' imposta la lingua nel PopupMenu3
        With PopupMenu3
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu3


        ' imposta la lingua nel PopupMenu5
        With PopupMenu5
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu5

        ' imposta la lingua nel PopupMenu6
        With PopupMenu6
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu6


        ' imposta la lingua nel PopupMenu7
        With PopupMenu7
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu7

        ' imposta la lingua nel PopupMenu8
        With PopupMenu8
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu8

        ' imposta la lingua nel PopupMenu9
        With PopupMenu9
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu9

        ' imposta la lingua nel PopupMenu10
        With PopupMenu10
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu10

        ' imposta la lingua nel PopupMenu11
        With PopupMenu11
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu11

        ' imposta la lingua nel PopupMenu12
        With PopupMenu12
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu12

        ' imposta la lingua nel PopupMenu13
        With PopupMenu13
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu13

        ' imposta la lingua nel PopupMenu14
        With PopupMenu14
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu14

        ' imposta la lingua nel PopupMenu15
        With PopupMenu15
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu15

        ' imposta la lingua nel PopupMenu16
        With PopupMenu16
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu16

        ' imposta la lingua nel PopupMenu17
        With PopupMenu17
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu17

        ' imposta la lingua nel PopupMenu18
        With PopupMenu18
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu18

        ' imposta la lingua nel PopupMenu19
        With PopupMenu19
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu19

        ' imposta la lingua nel PopupMenu20
        With PopupMenu20
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu20

        ' imposta la lingua nel PopupMenu21
        With PopupMenu21
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu21

        ' imposta la lingua nel PopupMenu22
        With PopupMenu22
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu22

        ' imposta la lingua nel PopupMenu23
        With PopupMenu23
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu23

        ' imposta la lingua nel PopupMenu24
        With PopupMenu24
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu24

        ' imposta la lingua nel PopupMenu25
        With PopupMenu25
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu25

        ' imposta la lingua nel PopupMenu26
        With PopupMenu26
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu26

        ' imposta la lingua nel PopupMenu27
        With PopupMenu27
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu27

        ' imposta la lingua nel PopupMenu28
        With PopupMenu28
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu28

        ' imposta la lingua nel PopupMenu29
        With PopupMenu29
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu29

        ' imposta la lingua nel PopupMenu30
        With PopupMenu30
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu30

        ' imposta la lingua nel PopupMenu31
        With PopupMenu31
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu31

        ' imposta la lingua nel PopupMenu32
        With PopupMenu32
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu32

        ' imposta la lingua nel PopupMenu33
        With PopupMenu33
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu33

        ' imposta la lingua nel PopupMenu34
        With PopupMenu34
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu34

        ' imposta la lingua nel PopupMenu35
        With PopupMenu35
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu35

        ' imposta la lingua nel PopupMenu36
        With PopupMenu36
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu36

        ' imposta la lingua nel PopupMenu37
        With PopupMenu37
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu37

        ' imposta la lingua nel PopupMenu38
        With PopupMenu38
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu38

        ' imposta la lingua nel PopupMenu39
        With PopupMenu39
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu39

        ' imposta la lingua nel PopupMenu40
        With PopupMenu40
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu40

        ' imposta la lingua nel PopupMenu41
        With PopupMenu41
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu41

        ' imposta la lingua nel PopupMenu42
        With PopupMenu42
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu42

        ' imposta la lingua nel PopupMenu43
        With PopupMenu43
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu43

        ' imposta la lingua nel PopupMenu43
        With PopupMenu43
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu43


        ' imposta la lingua nel PopupMenu44
        With PopupMenu44
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu44

        ' imposta la lingua nel PopupMenu45
        With PopupMenu45
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu45

        ' imposta la lingua nel PopupMenu46
        With PopupMenu46
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu46

        ' imposta la lingua nel PopupMenu47
        With PopupMenu47
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu47

        ' imposta la lingua nel PopupMenu48
        With PopupMenu48
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu48

        ' imposta la lingua nel PopupMenu49
        With PopupMenu49
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu49

        ' imposta la lingua nel PopupMenu50
        With PopupMenu50
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu50

        ' imposta la lingua nel PopupMenu51
        With PopupMenu51
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu51

        ' imposta la lingua nel PopupMenu52
        With PopupMenu52
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu52

        ' imposta la lingua nel PopupMenu53
        With PopupMenu53
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu53

        ' imposta la lingua nel PopupMenu54
        With PopupMenu54
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu54

        ' imposta la lingua nel PopupMenu55
        With PopupMenu55
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine PopupMenu55

        ' imposta la lingua nel ApplicationMenu1
        With ApplicationMenu1
            ' This loop covers only the items of ApplicationMenu1 itself.
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine ApplicationMenu1

        ' imposta la lingua nel ApplicationMenuRightPanePopupMenu1
        With ApplicationMenuRightPanePopupMenu1
            ' The right-pane popup of the application menu gets a pass of its own.
            For Each ctr As Control In .Items
                MOD_Localization.RecursiveInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine ApplicationMenuRightPanePopupMenu1

        ' imposta la lingua nel ToolStrip1
        With ToolStrip1
            ' Toolstrip entries are ToolStripItem objects rather than Controls, so this loop types
            ' them as ToolStripItem and hands them to the toolstrip helper. Separators therefore
            ' pass through this loop without a cast failure.
            For Each ctr As System.Windows.Forms.ToolStripItem In .Items
                ' The form's name is passed here as for the menus.
                MOD_Localization.InnerToolstripInitFormLocale(ctr, Me.Name)
            Next
        End With
        ' fine ToolStrip1


        ' imposta la lingua nel TabControlDesignSection
        For Each tbp As System.Windows.Forms.TabPage In TabControlDesignSection.TabPages
            ' Each design-section page must hold a UserControl as its first child: an empty page
            ' makes Controls(0) throw, and a first child of any other type makes the CType throw,
            ' ending the whole language switch partway through.
            Dim x As System.Windows.Forms.UserControl = CType(tbp.Controls(0), System.Windows.Forms.UserControl)
            ' Only pages whose first control is a FormMainNew are translated here; any other
            ' UserControl placed first on a page keeps its previous text after the language
            ' changes.
            If TypeOf (x) Is FormMainNew Then
                ' The page translates itself through its own InitFormLocale rather than through
                ' the recursive helper with this form's name, so its texts follow whatever rules
                ' that class applies.
                CType(x, FormMainNew).InitFormLocale()
            End If
        Next

        ' imposta la lingua nei nomi delle sezioni
        Translate_DSnames(ModMain.LangNumber)

    End Sub

#End Region

End Class
