Public Class frmAbout

    ''' <summary>
    ''' Builds the labels, link and Ok button from the designer half of this class before the form
    ''' is shown.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

End Class
