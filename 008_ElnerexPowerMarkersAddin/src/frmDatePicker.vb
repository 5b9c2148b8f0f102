Friend Class frmDatePicker

#Region " Constructors "

    Friend Sub New()
        InitializeComponent()
        With Me
            ' Resource Strings
            .Text = Utilities.f_Format(My.Resources.MmPowerMarkersAddin.T_TabGroup_Caption, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
            .btnOK.Text = Utilities.f_Format(My.Resources.MmPowerMarkersAddin.T_Btn_OK, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
            .btnCancel.Text = Utilities.f_Format(My.Resources.MmPowerMarkersAddin.T_Btn_Cancel, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")

            ' Init
            .DialogResult = DialogResult.Cancel
        End With
    End Sub

#End Region

#Region " Properties "

    ' Pass the initially selected date; returns the
    ' new selected date (or the original if cancel)
    Friend Property TargetDate() As Date
        Get
            ' Returns the stored field, not the picker, so a date changed in the picker only
            ' counts once OK copies it back.
            Return Me.d__TargetDate
        End Get
        Set(ByVal value As Date)
            Me.d__TargetDate = value
            ' The value must lie within the picker's MinDate and MaxDate or this assignment
            ' throws, so an unset Date cannot be passed here.
            Me.ctrlDatePicker.Value = Me.d__TargetDate         ' copy to the date picker control
        End Set
    End Property
    Private d__TargetDate As Date

    ' Pass a custom prompt
    Friend Property Prompt() As String
        Get
            Return Me.s__Prompt
        End Get
        Set(ByVal value As String)
            Me.s__Prompt = value
            Me.lblPrompt.Text = Utilities.f_Format(Me.s__Prompt, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
        End Set
    End Property
    Private s__Prompt As String

#End Region

#Region " Button Handlers "

    ' OK button handler
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.d__TargetDate = Me.ctrlDatePicker.Value      ' use the selected value
        Me.DialogResult = DialogResult.OK               ' accept and close
        Me.Close()
    End Sub

    ' Cancel button handler
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Leaves the stored date untouched, so TargetDate still returns the date that was passed
        ' in.
        Me.DialogResult = DialogResult.Cancel
    End Sub

#End Region

End Class
