''' <summary>
''' Edits the card in gcard: its text, word, image file and back text. OK writes the boxes back into
''' gcard; the caller then stores it in the deck.
''' </summary>
Public Class frmEditCard

    Public Sub New(ByVal isNew As Boolean)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        OK_Button.Text = My.Resources.MmBrainstormAddIn.ecOK_Button
        Cancel_Button.Text = My.Resources.MmBrainstormAddIn.ecCancel_Button
        ' The menu item texts name the two uses, e.g. "New Card..." gives the title "New Card".
        If isNew Then
            Me.Text = My.Resources.MmBrainstormAddIn.NewCardToolStripMenuItem.TrimEnd("."c)
        Else
            Me.Text = My.Resources.MmBrainstormAddIn.EditCardToolStripMenuItem.TrimEnd("."c)
        End If

    End Sub

    Private Sub frmEditCard_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtText.Text = gcard.Text
        txtWord.Text = gcard.Word
        txtImage.Text = gcard.Image
        txtBackText.Text = gcard.BackText
        p_CentreForm(Me)
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        gcard.Text = txtText.Text
        gcard.Word = txtWord.Text
        gcard.Image = txtImage.Text
        gcard.BackText = txtBackText.Text
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
