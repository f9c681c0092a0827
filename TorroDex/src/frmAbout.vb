Public Class frmAbout

    ''' <summary>
    ''' Builds the labels, link and Ok button from the designer half of this class before the form
    ''' is shown.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Closes the About box.
    ''' </summary>
    Public Sub CmdOkClick(sender As Object, e As EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Opens the link's own text, the site's address, with the system's default handler.
    ''' </summary>
    Public Sub LnkSiteUrlLinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
        Process.Start(lnkSiteUrl.Text)
    End Sub

End Class
