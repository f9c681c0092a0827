' The tests change the working directory and show forms, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class AboutTests

    <Fact>
    Public Sub OkClosesTheShownAboutBox()
        Dim about As New frmAbout()
        about.Show()
        DirectCast(about.Controls("cmdOk"), Button).PerformClick()
        Assert.True(about.IsDisposed)
    End Sub

End Class

''' <summary>
''' xUnit builds a new instance for each Fact, so the constructor and Dispose run around every test:
''' each test gets its own empty temporary folder as the current directory. The tests rely on the
''' dialog reading and writing AppSettings.xml in the current directory.
''' </summary>
Public Class AppSettingsTests
    Implements IDisposable

    ''' <summary>
    ''' Field initializers run before the constructor body, so this holds the directory from before
    ''' the change, and Dispose can restore it.
    ''' </summary>
    Private ReadOnly startDirectory As String = Environment.CurrentDirectory
    Private ReadOnly workDirectory As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    ''' <summary>
    ''' The order matches the expected arrays in the load and reload asserts, which compare position
    ''' by position.
    ''' </summary>
    Private Shared ReadOnly TextBoxes As String() = {"txtUserAgent", "txtProxyDomain", "txtPort", "txtUsername", "txtPassword"}
    ''' <summary>
    ''' chkRequiresAuth is listed here, so the asserts check that the auth checkbox follows the
    ''' proxy checkbox.
    ''' </summary>
    Private Shared ReadOnly ProxyFields As String() = {"lblProxyDomain", "lblPort", "txtProxyDomain", "txtPort", "chkRequiresAuth"}
    Private Shared ReadOnly CredentialFields As String() = {"lblUsername", "lblPassword", "txtUsername", "txtPassword"}

    Public Sub New()
        Directory.CreateDirectory(workDirectory)
        Environment.CurrentDirectory = workDirectory
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.CurrentDirectory = startDirectory
        ' The directory is restored first so that the process is no longer inside the folder when
        ' it is deleted recursively.
        Directory.Delete(workDirectory, True)
    End Sub

    ''' <summary>
    ''' The XML is joined as plain text with no escaping, so the arguments must not hold markup
    ''' characters. The password argument is the stored Base64 text, and Base64 never contains XML
    ''' markup characters.
    ''' </summary>
    Private Shared Sub WriteSettings(useProxy As String, requiresAuth As String, domain As String, username As String, password As String)
        File.WriteAllText("AppSettings.xml",
            "<Root><UserAgent>Crawler/2.0</UserAgent><UseProxy>" & useProxy & "</UseProxy><RequiresAuth>" & requiresAuth &
            "</RequiresAuth><ProxyDomain>" & domain & "</ProxyDomain><ProxyPort>3128</ProxyPort><ProxyUsername>" & username &
            "</ProxyUsername><ProxyPassword>" & password & "</ProxyPassword></Root>")
    End Sub

    ''' <summary>
    ''' Show returns at once, unlike ShowDialog, so the test keeps control while the form stays open
    ''' and loaded.
    ''' </summary>
    Private Shared Function ShowSettings() As frmAppSettings
        Dim settings As New frmAppSettings()
        settings.Show()
        Return settings
    End Function

    ''' <summary>
    ''' searchAllChildren is True, so controls inside containers are found. If no control has the
    ''' name, the index (0) throws.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(form As Form, name As String) As T
        Return DirectCast(form.Controls.Find(name, True)(0), T)
    End Function

    Private Shared Function Enabled(form As Form, names As String()) As Boolean()
        Return names.Select(Function(name) Find(Of Control)(form, name).Enabled).ToArray()
    End Function

    <Fact>
    Public Sub LoadFillsTheFieldsAndEnablesCredentialsApartFromTheProxy()
        ' The file holds the password encrypted, so the text-box assert below shows that the
        ' dialog decrypts it on load.
        WriteSettings("False", "True", "proxy.example.com", "alice", New SimpleAES().EncryptToString("s3cret"))
        Dim settings As frmAppSettings = ShowSettings()

        Assert.Equal({"Crawler/2.0", "proxy.example.com", "3128", "alice", "s3cret"},
            TextBoxes.Select(Function(name) Find(Of TextBox)(settings, name).Text))
        Assert.False(Find(Of CheckBox)(settings, "chkUseProxy").Checked)
        Assert.True(Find(Of CheckBox)(settings, "chkRequiresAuth").Checked)
        ' UseProxy is False but RequiresAuth is True, so the proxy fields are disabled and the
        ' credential fields are still enabled. The credentials follow only the auth checkbox.
        Assert.Equal({False, False, False, False, False}, Enabled(settings, ProxyFields))
        Assert.Equal({True, True, True, True}, Enabled(settings, CredentialFields))
        settings.Close()
    End Sub

    <Fact>
    Public Sub EachCheckboxEnablesOnlyTheFieldsItsHandlerNames()
        WriteSettings("False", "False", "", "", "")
        Dim settings As frmAppSettings = ShowSettings()
        Dim useProxy As CheckBox = Find(Of CheckBox)(settings, "chkUseProxy")
        Dim requiresAuth As CheckBox = Find(Of CheckBox)(settings, "chkRequiresAuth")

        useProxy.Checked = True
        Assert.Equal({True, True, True, True, True}, Enabled(settings, ProxyFields))
        Assert.Equal({False, False, False, False}, Enabled(settings, CredentialFields))
        requiresAuth.Checked = True
        Assert.Equal({True, True, True, True}, Enabled(settings, CredentialFields))
        ' Unchecking the proxy disables chkRequiresAuth but keeps it checked, so the credential
        ' fields stay enabled until requiresAuth itself is cleared.
        useProxy.Checked = False
        Assert.Equal({False, False, False, False, False}, Enabled(settings, ProxyFields))
        Assert.True(requiresAuth.Checked)
        Assert.Equal({True, True, True, True}, Enabled(settings, CredentialFields))
        requiresAuth.Checked = False
        Assert.Equal({False, False, False, False}, Enabled(settings, CredentialFields))
        settings.Close()
    End Sub

    <Fact>
    Public Sub OkSavesTheSettingsWithThePasswordEncryptedAndANewDialogLoadsThem()
        WriteSettings("False", "False", "", "", "")
        Dim settings As frmAppSettings = ShowSettings()
        Find(Of TextBox)(settings, "txtUserAgent").Text = "Agent/3"
        Find(Of CheckBox)(settings, "chkUseProxy").Checked = True
        Find(Of TextBox)(settings, "txtProxyDomain").Text = "gateway.example.org"
        Find(Of TextBox)(settings, "txtPort").Text = "8888"
        Find(Of CheckBox)(settings, "chkRequiresAuth").Checked = True
        Find(Of TextBox)(settings, "txtUsername").Text = "bob"
        Find(Of TextBox)(settings, "txtPassword").Text = "hunter2"
        Find(Of Button)(settings, "cmdOk").PerformClick()
        ' A form shown with Show is disposed when it closes, so this shows that Ok closed the
        ' dialog.
        Assert.True(settings.IsDisposed)

        ' The With initializer loads the XML before SelectSingleNode runs on the new document.
        Dim root As XmlNode = New XmlDocument() With {.InnerXml = File.ReadAllText("AppSettings.xml")}.SelectSingleNode("Root")
        Assert.Equal({"Agent/3", "True", "True", "gateway.example.org", "8888", "bob"},
            {"UserAgent", "UseProxy", "RequiresAuth", "ProxyDomain", "ProxyPort", "ProxyUsername"}.Select(Function(name) root.SelectSingleNode(name).InnerText))
        Dim storedPassword As String = root.SelectSingleNode("ProxyPassword").InnerText
        ' This checks for a substring, so the plain password may not appear anywhere in the stored
        ' text, even inside other characters.
        Assert.DoesNotContain("hunter2", storedPassword)
        Assert.Equal("hunter2", New SimpleAES().DecryptString(storedPassword))

        ' The second dialog reads the file that the first one wrote, which checks the full round
        ' trip.
        Dim reloaded As frmAppSettings = ShowSettings()
        Assert.Equal({"Agent/3", "gateway.example.org", "8888", "bob", "hunter2"},
            TextBoxes.Select(Function(name) Find(Of TextBox)(reloaded, name).Text))
        Assert.True(Find(Of CheckBox)(reloaded, "chkUseProxy").Checked)
        Assert.True(Find(Of CheckBox)(reloaded, "chkRequiresAuth").Checked)
        reloaded.Close()
    End Sub

    <Fact>
    Public Sub OkWithTheProxyOnAndNoPortShowsAMessageAndWritesNothing()
        WriteSettings("True", "False", "proxy.example.com", "", "")
        Dim before As String = File.ReadAllText("AppSettings.xml")
        Dim settings As frmAppSettings = ShowSettings()
        Find(Of TextBox)(settings, "txtPort").Text = ""
        Dim messages As New List(Of String)
        ' The message box that cmdOk shows blocks PerformClick until it closes. This timer fires
        ' inside that modal loop, records the caption of each extra form, and closes it.
        Dim closer As New Timer() With {.Interval = 200}
        AddHandler closer.Tick, Sub()
                                    ' ToArray copies the open forms first, because closing a form
                                    ' while enumerating OpenForms directly would change the
                                    ' collection.
                                    For Each open As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                                        If open IsNot settings Then
                                            messages.Add(open.Text)
                                            open.Close()
                                        End If
                                    Next
                                End Sub
        closer.Start()
        Find(Of Button)(settings, "cmdOk").PerformClick()
        closer.Stop()

        ' Exactly one extra form appeared, and this assert checks its caption.
        Assert.Equal({"TorroDex"}, messages)
        ' The file is byte-for-byte unchanged, and the dialog stays open and visible. The failed
        ' check only warns, without saving or closing.
        Assert.Equal(before, File.ReadAllText("AppSettings.xml"))
        Assert.False(settings.IsDisposed)
        Assert.True(settings.Visible)
        settings.Close()
    End Sub

End Class
