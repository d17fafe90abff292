' Ribbon click handlers that choose how earth pressure and wall friction are applied on the
' driving and resisting sides of the wall. Each handler first passes the choice to an existing
' menu or toolbar handler, which changes the model. It then rebuilds the caption of the matching
' ribbon drop-down from its Tag plus a short label. Next it calls refreshViews inside a Try that
' discards any exception. Only the driving friction handlers ask whether to apply the change to
' all stages. Several pressure handlers also show a hint tooltip placed relative to the
' Conventional Methods ribbon group, then invalidate the form so it repaints.
Imports DEEPEX
Imports DEEPCLOUD
Imports System.Net.Mail
Imports ZedGraph
Imports WinForms = System.Windows.Forms
Imports System.Xml.Serialization
Imports Elegant.Ui
Imports System.Security.Cryptography
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraPrinting

Partial Public Class DeepMainElegant
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set a conventional method for driving side wall friction. Either No friction or Coulomb
    ''' </summary>
    Private Sub RBTM_DR_D_No2_Click(sender As Object, e As EventArgs) Handles RBTM_DR_D_No2.Click
        ' The label defaults to English and switches to Italian only when LangNumber is 1; every
        ' other language value keeps the English text.
        Dim myText As String = "No friction"
        If LangNumber = 1 Then
            myText = "No attrito"
        End If
        ' False selects the no-friction option; the Coulomb handler below makes the same call with
        ' True.
        Dim useFriction As Boolean = False
        Dim msgTitle As String, msgText As String
        If Not LangNumber = 1 Then
            msgText = "Would you like to apply this change to all stages?"
            msgTitle = "Warning: Apply to all stages?"
        Else
            msgText = "Si desidera applicare la modifica a tutte le fasi?"
            msgTitle = "ParatiePlus: Avviso"
        End If
        ' applyAllStages starts as False and becomes True only on a Yes answer, so a No answer
        ' passes False to the friction handler.
        Dim applyAllStages As Boolean
        If MsgBox(msgText, MsgBoxStyle.YesNo, msgTitle) = MsgBoxResult.Yes Then
            applyAllStages = True
        End If
        ' The model change is made before the caption is touched. The fixed 1 is passed unchanged
        ' by both driving friction handlers.
        DriveFrictionToolStripButton14_Click(useFriction, 1, applyAllStages)
        ' The caption joins the Tag and the label with a space. For example, a Tag of "Mode" gives
        ' "Mode No friction". The pressure drop-downs further down use a line break instead.
        RibbonDrop_Drive_FrictionMode2.Text = RibbonDrop_Drive_FrictionMode2.Tag & " " & myText
        ' If refreshViews fails, the exception is dropped, so the friction setting already applied
        ' stays in place and the handler returns normally.
        Try
            refreshViews()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Set a conventional method for driving side wall friction. Either No friction or Coulomb
    ''' </summary>
    Private Sub RBTM_DR_D_Coulomb2_Click(sender As Object, e As EventArgs) Handles RBTM_DR_D_Coulomb2.Click
        ' Unlike the no-friction label, "Coulomb" is not translated for LangNumber 1.
        Dim myText As String = "Coulomb"
        Dim useFriction As Boolean = True
        Dim msgTitle As String, msgText As String
        If Not LangNumber = 1 Then
            msgText = "Would you like to apply this change to all stages?"
            msgTitle = "Warning: Apply to all stages?"
        Else
            msgText = "Si desidera applicare la modifica a tutte le fasi?"
            msgTitle = "ParatiePlus: Avviso"
        End If
        Dim applyAllStages As Boolean
        If MsgBox(msgText, MsgBoxStyle.YesNo, msgTitle) = MsgBoxResult.Yes Then
            applyAllStages = True
        End If
        ' This is the same call as in the no-friction handler; only useFriction differs, and the
        ' stage question works the same way.
        DriveFrictionToolStripButton14_Click(useFriction, 1, applyAllStages)
        RibbonDrop_Drive_FrictionMode2.Text = RibbonDrop_Drive_FrictionMode2.Tag & " " & myText
        Try
            refreshViews()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Set a conventional method for resisting side wall friction. Either a No friction, Coulomb, Caquot or Lancellotta formula
    ''' </summary>
    Private Sub RBTM_RES_D_Ignore2_Click(sender As Object, e As EventArgs) Handles RBTM_RES_D_Ignore2.Click
        Dim myText As String = "No friction"
        If LangNumber = 1 Then
            myText = "No attrito"
        End If
        ' The resisting-side handlers ask no stage question; each passes the fixed 1 and a
        ' showToolTip flag that is False.
        Dim showToolTip As Boolean = False
        ' Only the base friction switch is called here; neither the Caquot nor the Lancellotta
        ' handler is invoked when friction is turned off.
        TLSTR_ResFriction_Click(False, 1, showToolTip)
        RibbonDrop_RES_FrictionMode2.Text = RibbonDrop_RES_FrictionMode2.Tag & " " & myText
        Try
            refreshViews()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Set a conventional method for resisting side wall friction. Either a No friction, Coulomb, Caquot or Lancellotta formula
    ''' </summary>
    Private Sub RBTM_RES_D_Columb2_Click(sender As Object, e As EventArgs) Handles RBTM_RES_D_Columb2.Click
        Dim showToolTip2 As Boolean = False
        Dim myText As String = "Coulomb"
        ' Base friction is switched on first; the formula handler then runs with its own choice.
        TLSTR_ResFriction_Click(True, 1, showToolTip2)
        ' Passing False to the Caquot handler with friction on gives plain Coulomb. The
        ' Lancellotta handler is not called here.
        TLSTR_ResFrictionCaquot_Click(False, 1, False, showToolTip2)
        Dim Change As Boolean = True
        RibbonDrop_RES_FrictionMode2.Text = RibbonDrop_RES_FrictionMode2.Tag & " " & myText
        Try
            refreshViews()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Set a conventional method for resisting side wall friction. Either a No friction, Coulomb, Caquot or Lancellotta formula
    ''' </summary>
    Private Sub RBTM_RES_D_Caquot2_Click(sender As Object, e As EventArgs) Handles RBTM_RES_D_Caquot2.Click
        Dim showToolTip2 As Boolean = False
        Dim myText As String = "Caquot"
        Dim Change As Boolean = True
        ' Caquot and Lancellotta both need base friction on, so each of their handlers makes this
        ' call before selecting its formula.
        TLSTR_ResFriction_Click(True, 1, showToolTip2)
        ' This is the same order as the Coulomb handler, but with True in the Caquot handler's
        ' first argument.
        TLSTR_ResFrictionCaquot_Click(True, 1, False, showToolTip2)

        RibbonDrop_RES_FrictionMode2.Text = RibbonDrop_RES_FrictionMode2.Tag & " " & myText
        Try
            refreshViews()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Set a conventional method for resisting side wall friction. Either a No friction, Coulomb, Caquot or Lancellotta formula
    ''' </summary>
    Private Sub RBTM_RES_D_Lancellotta2_Click(sender As Object, e As EventArgs) Handles RBTM_RES_D_Lancellotta2.Click
        Dim myText As String = "Lancellotta"
        Dim Change As Boolean = True
        Dim showToolTip2 As Boolean = False
        TLSTR_ResFriction_Click(True, 1, showToolTip2)
        ' The Lancellotta handler has the same argument layout as the Caquot one: the selection
        ' flag, 1, False, then the tooltip flag.
        TLSTR_ResFrictionLancellotta_Click(True, 1, False, showToolTip2)

        RibbonDrop_RES_FrictionMode2.Text = RibbonDrop_RES_FrictionMode2.Tag & " " & myText
        Try
            refreshViews()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Set Ka as active driving.
    ''' </summary>
    Private Sub RBTM_Drive_Ka_Click(sender As Object, e As EventArgs) Handles RBTM_Drive_Ka.Click
        Dim myText As String
        Dim showToolTip As Boolean = False
        ' The pressure model is changed before the caption, so refreshViews below draws the new
        ' choice.
        DriveKaToolStripMenuItem_Click()
        myText = "Active"

        ' vbCrLf places the label on its own line under the Tag text, giving a two-line caption.
        RibbonDrop_Drive.Text = RibbonDrop_Drive.Tag & vbCrLf & myText
        ' For Ka and Ko showToolTip is never set to True, so this hint block is skipped.
        If showToolTip Then
            Me.RibbonDrop_Drive.ScreenTip.Text = "Double click options."
            Dim myPoint As New Point()
            myPoint = Me.RibbonGroup_Conventional_Methods.Location
            ' sender is typed as Object, so Width and Height are looked up at run time. The Double
            ' result of "/" is converted to an Integer on assignment. For example, with the group
            ' at (400, 10) and a sender 80 wide and 24 high, X = 400 + 40 − 20 = 420 and Y = 10 +
            ' 24 + 30 = 64.
            myPoint.X = myPoint.X + sender.Width / 2 - 20
            myPoint.Y = myPoint.Y + sender.height + 30
            ' The hint is placed in form coordinates, because Me is passed as the window and the
            ' point comes from the group location. It disappears after 1000 ms.
            Me.ToolTip1.Show("Double click on the drop down button" & vbCrLf & "for more options", Me, myPoint, 1000)
        End If
        Try
            refreshViews()
        Catch

        End Try
        ' refreshViews runs first, then the form is invalidated so it repaints, even if
        ' refreshViews threw.
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Set Ko as active driving
    ''' </summary>
    Private Sub RBTM_Drive_Ko_Click(sender As Object, e As EventArgs) Handles RBTM_Drive_Ko.Click
        Dim myText As String
        Dim showToolTip As Boolean = False
        ' This mirrors the Ka handler; only the called menu handler and the "At-rest" label
        ' differ.
        DriveKoToolStripMenuItem_Click()
        myText = "At-rest"

        RibbonDrop_Drive.Text = RibbonDrop_Drive.Tag & vbCrLf & myText
        If showToolTip Then
            Me.RibbonDrop_Drive.ScreenTip.Text = "Double click options."
            Dim myPoint As New Point()
            myPoint = Me.RibbonGroup_Conventional_Methods.Location
            myPoint.X = myPoint.X + sender.Width / 2 - 20
            myPoint.Y = myPoint.Y + sender.height + 30
            Me.ToolTip1.Show("Double click on the drop down button" & vbCrLf & "for more options", Me, myPoint, 1000)
        End If
        Try
            refreshViews()
        Catch

        End Try
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Set a Peck based method as Active driving option
    ''' </summary>
    Private Sub RBTM_Drive_Peck_Click(sender As Object, e As EventArgs) Handles RBTM_Drive_Peck.Click
        Dim showToolTip As Boolean = False
        Dim myText As String
        DrivePeckToolStripMenuItem_Click()
        myText = "Peck"
        ' Setting the flag to True means the Peck, Trapezoid, FHWA, 2step and User options show
        ' the double-click hint every time they are picked.
        showToolTip = True
        RibbonDrop_Drive.Text = RibbonDrop_Drive.Tag & vbCrLf & myText
        If showToolTip Then
            Me.RibbonDrop_Drive.ScreenTip.Text = "Double click options."
            Dim myPoint As New Point()
            myPoint = Me.RibbonGroup_Conventional_Methods.Location
            myPoint.X = myPoint.X + sender.Width / 2 - 20
            myPoint.Y = myPoint.Y + sender.height + 30
            Me.ToolTip1.Show("Double click on the drop down button" & vbCrLf & "for more options", Me, myPoint, 1000)
        End If

        Try
            refreshViews()
        Catch

        End Try
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Set a custom trapezoidal shape for active driving
    ''' </summary>
    Private Sub RBTM_Drive_CustomTrap_Click(sender As Object, e As EventArgs) Handles RBTM_Drive_CustomTrap.Click
        Dim showToolTip As Boolean = False
        Dim myText As String
        ' The trapezoid settings are applied by the menu handler; this handler only updates the
        ' caption and shows the hint.
        DriveCustomTrapezoidalToolStripMenuItem_Click()
        myText = "Trapezoid"
        showToolTip = True
        RibbonDrop_Drive.Text = RibbonDrop_Drive.Tag & vbCrLf & myText
        If showToolTip Then
            Me.RibbonDrop_Drive.ScreenTip.Text = "Double click options."
            Dim myPoint As New Point()
            myPoint = Me.RibbonGroup_Conventional_Methods.Location
            myPoint.X = myPoint.X + sender.Width / 2 - 20
            myPoint.Y = myPoint.Y + sender.height + 30
            Me.ToolTip1.Show("Double click on the drop down button" & vbCrLf & "for more options", Me, myPoint, 1000)
        End If

        Try
            refreshViews()
        Catch

        End Try
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Set a FHWA method for active driving
    ''' </summary>
    Private Sub RBTM_Drive_FHWA_Click(sender As Object, e As EventArgs) Handles RBTM_Drive_FHWA.Click
        Dim showToolTip As Boolean = False
        Dim myText As String
        ' The FHWA choice goes through FHWAApparentToolStripMenuItem_Click; the rest of this
        ' handler matches the other driving handlers.
        FHWAApparentToolStripMenuItem_Click()
        myText = "FHWA"
        showToolTip = True
        RibbonDrop_Drive.Text = RibbonDrop_Drive.Tag & vbCrLf & myText
        If showToolTip Then
            Me.RibbonDrop_Drive.ScreenTip.Text = "Double click options."
            Dim myPoint As New Point()
            myPoint = Me.RibbonGroup_Conventional_Methods.Location
            myPoint.X = myPoint.X + sender.Width / 2 - 20
            myPoint.Y = myPoint.Y + sender.height + 30
            Me.ToolTip1.Show("Double click on the drop down button" & vbCrLf & "for more options", Me, myPoint, 1000)
        End If
        Try
            refreshViews()
        Catch

        End Try
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Set a 2step method for active driving
    ''' </summary>
    Private Sub RBTM_Drive_TwoStep_Click(sender As Object, e As EventArgs) Handles RBTM_Drive_TwoStep.Click
        Dim showToolTip As Boolean = False
        Dim myText As String
        ' The label "2step Rect" is what appears on the second line of the drive caption.
        TwoStepRectToolStripMenuItem_Click()
        myText = "2step Rect"
        showToolTip = True
        RibbonDrop_Drive.Text = RibbonDrop_Drive.Tag & vbCrLf & myText
        If showToolTip Then
            Me.RibbonDrop_Drive.ScreenTip.Text = "Double click options."
            Dim myPoint As New Point()
            myPoint = Me.RibbonGroup_Conventional_Methods.Location
            myPoint.X = myPoint.X + sender.Width / 2 - 20
            myPoint.Y = myPoint.Y + sender.height + 30
            Me.ToolTip1.Show("Double click on the drop down button" & vbCrLf & "for more options", Me, myPoint, 1000)
        End If
        Try
            refreshViews()
        Catch

        End Try
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Apply a user decided pressure diagram for active driving
    ''' </summary>
    Private Sub RBTM_Drive_User_Click(sender As Object, e As EventArgs) Handles RBTM_Drive_User.Click
        Dim showToolTip As Boolean = False
        Dim myText As String
        ' The user-defined diagram is set by UserToolStripMenuItem_Click; the caption then reads
        ' "User".
        UserToolStripMenuItem_Click()
        myText = "User"
        showToolTip = True
        RibbonDrop_Drive.Text = RibbonDrop_Drive.Tag & vbCrLf & myText
        If showToolTip Then
            Me.RibbonDrop_Drive.ScreenTip.Text = "Double click options."
            Dim myPoint As New Point()
            myPoint = Me.RibbonGroup_Conventional_Methods.Location
            myPoint.X = myPoint.X + sender.Width / 2 - 20
            myPoint.Y = myPoint.Y + sender.height + 30
            Me.ToolTip1.Show("Double click on the drop down button" & vbCrLf & "for more options", Me, myPoint, 1000)
        End If
        Try
            refreshViews()
        Catch

        End Try
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Set Kp as resistance
    ''' </summary>
    Private Sub RBTM_RES_Kp_Click(sender As Object, e As EventArgs) Handles RBTM_RES_Kp.Click
        ' On the resisting side the model change also happens before the label is chosen and the
        ' caption is updated.
        RES_KpToolStripMenuItem_Click()
        Dim myText As String
        ' With LangNumber 1 the label is the symbol "Kp"; in every other case it is the word
        ' "Passive".
        If LangNumber = 1 Then
            myText = "Kp"
        Else
            myText = "Passive"
        End If
        Dim Change As Boolean = True
        RibbonDrop_Resist.Text = RibbonDrop_Resist.Tag & vbCrLf & myText
        ' Change is set to True just above, so the hint tooltip is always shown here. The Else
        ' branch sets the same screen-tip text without the tooltip.
        If Change Then
            RibbonDrop_Resist.ScreenTip.Text = "Double click."
            Dim myPoint As New Point()
            myPoint = Me.RibbonGroup_Conventional_Methods.Location
            myPoint.X = myPoint.X + sender.Width / 2 - 20
            myPoint.Y = myPoint.Y + sender.height + 30
            Me.ToolTip1.Show("Double click on the drop down button" & vbCrLf & "for more options", Me, myPoint, 1000)
        Else
            RibbonDrop_Resist.ScreenTip.Text = "Double click."
        End If
        Try
            refreshViews()
        Catch

        End Try
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Set Ko as resistance
    ''' </summary>
    Private Sub RBTM_RES_Ko_Click(sender As Object, e As EventArgs) Handles RBTM_RES_Ko.Click
        ' Plain at-rest resistance goes through RES_AtrestToolStripMenuItem_Click. The
        ' multiple-of-Ko option below calls RES_KoToolStripMenuItem_Click.
        RES_AtrestToolStripMenuItem_Click()
        Dim myText As String
        If LangNumber = 1 Then
            myText = "Ko"
        Else
            myText = "At-rest"
        End If
        RibbonDrop_Resist.Text = RibbonDrop_Resist.Tag & vbCrLf & myText
        ' Change has no initializer, so it is False. Only the Else branch runs: the screen tip is
        ' set and no tooltip appears.
        Dim Change As Boolean
        If Change Then
            RibbonDrop_Resist.ScreenTip.Text = "Double click."
            Dim myPoint As New Point()
            myPoint = Me.RibbonGroup_Conventional_Methods.Location
            myPoint.X = myPoint.X + sender.Width / 2 - 20
            myPoint.Y = myPoint.Y + sender.height + 30
            Me.ToolTip1.Show("Double click on the drop down button" & vbCrLf & "for more options", Me, myPoint, 1000)
        Else
            RibbonDrop_Resist.ScreenTip.Text = "Double click."
        End If
        Try
            refreshViews()
        Catch

        End Try
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Set a multiple of Ko as resistance
    ''' </summary>
    Private Sub RBTM_RES_KoMult_Click(sender As Object, e As EventArgs) Handles RBTM_RES_KoMult.Click
        ' The multiplied at-rest option calls RES_KoToolStripMenuItem_Click; with LangNumber 1 the
        ' label ends in F, otherwise in M.
        RES_KoToolStripMenuItem_Click()
        Dim myText As String
        If LangNumber = 1 Then
            myText = "Ko x F"
        Else
            myText = "At-rest x M"
        End If
        ' As in the Kp handler, Change is True, so the tooltip is shown below the Conventional
        ' Methods group for 1000 ms.
        Dim Change As Boolean = True
        RibbonDrop_Resist.Text = RibbonDrop_Resist.Tag & vbCrLf & myText
        If Change Then
            RibbonDrop_Resist.ScreenTip.Text = "Double click."
            Dim myPoint As New Point()
            myPoint = Me.RibbonGroup_Conventional_Methods.Location
            myPoint.X = myPoint.X + sender.Width / 2 - 20
            myPoint.Y = myPoint.Y + sender.height + 30
            Me.ToolTip1.Show("Double click on the drop down button" & vbCrLf & "for more options", Me, myPoint, 1000)
        Else
            RibbonDrop_Resist.ScreenTip.Text = "Double click."
        End If
        Try
            refreshViews()
        Catch

        End Try
        ' The form is repainted after the refresh attempt, whether or not refreshViews threw.
        Me.Invalidate()
    End Sub

End Class
