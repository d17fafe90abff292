''' <summary>
''' One-value input box: a title, a prompt and a starting value. The caller shows it with ShowDialog
''' and reads getValue when the result is OK.
''' </summary>
Public Class FRM_GenericInput

    Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()
        AddControlFormToXml(Me, xDoc, node)

    End Sub

    ''' <summary>
    ''' sTitle is the window title, sMessage the prompt above the box and sValue the text the box
    ''' starts with. The dialog is not shown here: the caller calls ShowDialog.
    ''' </summary>
    Public Sub New(ByRef sTitle As String, ByRef sMessage As String, ByRef sValue As String)
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()
        Me.Text = sTitle
        LAB_Message.Text = sMessage
        TXT_Value.Text = sValue
    End Sub

    ''' <summary>
    ''' The text in the box, without leading or trailing blanks.
    ''' </summary>
    Public ReadOnly Property getValue As String
        Get
            Return Trim(TXT_Value.Text)
        End Get
    End Property

    Private Sub BTNOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub BTNCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub FRM_GenericInput_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        TXT_Value.Focus()
    End Sub

    Private Sub InitFormLocale()
        MOD_Localization.InitFormLocale(Me)
    End Sub

End Class
