''' <summary>
''' Starts TorroDex: the About box first, then the Application Settings dialog; the program ends
''' when the settings dialog closes.
''' </summary>
Module Program

    <STAThread()>
    Sub Main()
        Application.EnableVisualStyles()
        Call New frmAbout().ShowDialog()
        Call New frmAppSettings().ShowDialog()
    End Sub

End Module
