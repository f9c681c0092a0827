Imports System.Xml

Partial Public Class frmAppSettings
    
    ''' <summary>
    ''' The designer call creates the controls and attaches every event handler, including the Load
    ''' handler, so it must run before any control is used.
    ''' </summary>
    Public Sub New()
        '
        ' The Me.InitializeComponent call is required for Windows Forms designer support.
        '
        Me.InitializeComponent()
    End Sub
	
	''' <summary>
	''' Enables or disables only the host and port fields and the authentication checkbox; it never
	''' changes chkRequiresAuth.Checked or the credential boxes, which keep whatever state the other
	''' handler gave them.
	''' </summary>
	Public Sub ChkUseProxyCheckedChanged(sender As Object, e As EventArgs)
		If(chkUseProxy.Checked) Then
			lblProxyDomain.Enabled = True
			lblPort.Enabled = True
			txtProxyDomain.Enabled = True
			txtPort.Enabled = True
			chkRequiresAuth.Enabled = True
		Else
			lblProxyDomain.Enabled = False
			lblPort.Enabled = False
			txtProxyDomain.Enabled = False
			txtPort.Enabled = False
			chkRequiresAuth.Enabled = False
		End If
	End Sub
	
	''' <summary>
	''' Enables the username and password fields and their labels only while authentication is
	''' checked.
	''' </summary>
	Public Sub ChkRequiresAuthCheckedChanged(sender As Object, e As EventArgs)
		If(chkRequiresAuth.Checked) Then
			lblUsername.Enabled = True
			lblPassword.Enabled = True
			txtUsername.Enabled = True
			txtPassword.Enabled = True
		Else
			lblUsername.Enabled = False
			lblPassword.Enabled = False
			txtUsername.Enabled = False
			txtPassword.Enabled = False
		End If
	End Sub
	
	''' <summary>
	''' The settings file is read by relative path from the current working directory; if the Root
	''' element or any child is missing, SelectSingleNode returns Nothing and reading InnerText
	''' throws.
	''' </summary>
	Public Sub FrmAppSettingsLoad(sender As Object, e As EventArgs)
		' set the form to the application settings
		Dim xmlDoc As XmlDocument = New XmlDocument()
		xmlDoc.Load("AppSettings.xml")
		' create the nodes
		Dim node As XmlNode = xmlDoc.SelectSingleNode("Root")
		Dim userAgentNode As XmlNode = node.SelectSingleNode("UserAgent")
		Dim useProxyNode As XmlNode = node.SelectSingleNode("UseProxy")
		Dim requiresAuthNode As XmlNode = node.SelectSingleNode("RequiresAuth")
		Dim proxyDomainNode As XmlNode = node.SelectSingleNode("ProxyDomain")
		Dim proxyPortNode As XmlNode = node.SelectSingleNode("ProxyPort")
		Dim proxyUsernameNode As XmlNode = node.SelectSingleNode("ProxyUsername")
		Dim proxyPasswordNode As XmlNode = node.SelectSingleNode("ProxyPassword")
		' set the UserAgent string
		txtUserAgent.Text = userAgentNode.InnerText
		' set the checkbox and textboxes
		If(useProxyNode.InnerText = "True") Then
			chkUseProxy.Checked = True
			chkRequiresAuth.Enabled = True
			lblProxyDomain.Enabled = True
			lblPort.Enabled = True
			txtPort.Enabled = True
			txtProxyDomain.Enabled = True
		Else
			chkUseProxy.Checked = False
			chkRequiresAuth.Enabled = False
			lblProxyDomain.Enabled = False
			lblPort.Enabled = False
			txtPort.Enabled = False
			txtProxyDomain.Enabled = False
		End If
		
		' Evaluated separately from UseProxy, so the credential fields can be enabled while the
		' proxy fields are disabled.
		If (requiresAuthNode.InnerText = "True") Then
			chkRequiresAuth.Checked = True
			lblPassword.Enabled = True
			lblUsername.Enabled = True
			txtPassword.Enabled = True
			txtUsername.Enabled = True
		Else
			chkRequiresAuth.Checked = False
			lblPassword.Enabled = False
			lblUsername.Enabled = False
			txtPassword.Enabled = False
			txtUsername.Enabled = False
		End If
		' set the rest of the textboxes
		txtProxyDomain.Text = proxyDomainNode.InnerText
		txtPort.Text = proxyPortNode.InnerText
		txtUsername.Text = proxyUsernameNode.InnerText
		' decrypt the password
		Dim encryptedPassword As String = proxyPasswordNode.InnerText
		' An empty stored password skips decryption, so DecryptString only ever receives non-empty
		' text.
		If (encryptedPassword <> string.Empty) Then
			Dim simpleAES as SimpleAES = New SimpleAES()
			txtPassword.Text = simpleAES.DecryptString(encryptedPassword)
		Else
			txtPassword.Text = ""
		End If
	End Sub
	
	''' <summary>
	''' Each check that fails shows a message and returns before anything is written, leaving the
	''' dialog open. The credential checks depend only on chkRequiresAuth.Checked, so they still run
	''' when the proxy is off. The port is checked only for being empty, and its text is saved
	''' exactly as typed.
	''' </summary>
	Public Sub CmdOkClick(sender As Object, e As EventArgs)
		' perform some basic form validation on the proxy settings
		If(chkUseProxy.Checked) Then
			If(txtPort.Text = string.Empty) Then
				MsgBox("You must enter a port number. Default is 8080.")
				Exit Sub
			End If
			If(txtProxyDomain.Text = string.Empty) Then
				MsgBox("You must enter a proxy domain.")
				Exit Sub
			End If
		End If
		' validate the authentication settings
		If(chkRequiresAuth.Checked) Then
			If(txtPassword.Text = string.Empty) Then
				MsgBox("You must enter a password for the proxy server.")
				Exit Sub
			End If
			If(txtUsername.Text = string.Empty) Then
				MsgBox("You must enter a username for the proxy server.")
				Exit Sub
			End If
		End If
		' save the settings to xml
		Dim xmlDoc As XmlDocument = New XmlDocument()
		' The existing file is reloaded and its nodes are changed in place, so any other content
		' in it is kept, but all seven elements must already exist.
		xmlDoc.Load("AppSettings.xml")
		' create the nodes
		Dim node As XmlNode = xmlDoc.SelectSingleNode("Root")
		Dim userAgentNode As XmlNode = node.SelectSingleNode("UserAgent")
		Dim useProxyNode As XmlNode = node.SelectSingleNode("UseProxy")
		Dim requiresAuthNode As XmlNode = node.SelectSingleNode("RequiresAuth")
		Dim proxyDomainNode As XmlNode = node.SelectSingleNode("ProxyDomain")
		Dim proxyPortNode As XmlNode = node.SelectSingleNode("ProxyPort")
		Dim proxyUsernameNode As XmlNode = node.SelectSingleNode("ProxyUsername")
		Dim proxyPasswordNode As XmlNode = node.SelectSingleNode("ProxyPassword")
		' set the UserAgent string
		userAgentNode.InnerText = txtUserAgent.Text
		' set the checkbox and textboxes
		If (chkUseProxy.Checked) Then
			useProxyNode.InnerText = "True"
		Else
			useProxyNode.InnerText = "False"
		End If
		' set the rest of the textboxes
		proxyDomainNode.InnerText = txtProxyDomain.Text
		proxyPortNode.InnerText = txtPort.Text
		' save the authentication settings
		If(chkRequiresAuth.Checked) Then
			requiresAuthNode.InnerText = "True"
		Else
			requiresAuthNode.InnerText = "False"
		End If
		proxyUsernameNode.InnerText = txtUsername.Text
		' set the password node
		Dim simpleAES as SimpleAES = New SimpleAES()
		' Unlike loading, saving encrypts even an empty password, so the stored text is whatever
		' EncryptToString returns for an empty string, and the next load passes it to
		' DecryptString.
		proxyPasswordNode.InnerText = simpleAES.EncryptToString(txtPassword.Text)
		' save the changes to the xml
		xmlDoc.Save("AppSettings.xml")
		' Close dialog
		Me.Close()
	End Sub
End Class
