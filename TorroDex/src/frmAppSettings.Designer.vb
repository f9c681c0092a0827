Partial Class frmAppSettings
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Designer variable used to keep track of non-visual components.
	''' </summary>
	Private components As System.ComponentModel.IContainer
	
	''' <summary>
	''' Disposes resources used by the form.
	''' </summary>
	''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If components IsNot Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub
	
	''' <summary>
	''' This method is required for Windows Forms designer support.
	''' Do not change the method contents inside the source code editor. The Forms designer might
	''' not be able to load this method if it was changed manually.
	''' </summary>
	Private Sub InitializeComponent()
		Me.txtUserAgent = New System.Windows.Forms.TextBox()
		Me.lblUserAgent = New System.Windows.Forms.Label()
		Me.grpProxy = New System.Windows.Forms.GroupBox()
		Me.grpAuthentication = New System.Windows.Forms.GroupBox()
		Me.txtPassword = New System.Windows.Forms.TextBox()
		Me.txtUsername = New System.Windows.Forms.TextBox()
		Me.lblPassword = New System.Windows.Forms.Label()
		Me.lblUsername = New System.Windows.Forms.Label()
		Me.chkRequiresAuth = New System.Windows.Forms.CheckBox()
		Me.txtPort = New System.Windows.Forms.TextBox()
		Me.lblPort = New System.Windows.Forms.Label()
		Me.txtProxyDomain = New System.Windows.Forms.TextBox()
		Me.lblProxyDomain = New System.Windows.Forms.Label()
		Me.chkUseProxy = New System.Windows.Forms.CheckBox()
		Me.cmdOk = New System.Windows.Forms.Button()
		Me.grpProxy.SuspendLayout()
		Me.grpAuthentication.SuspendLayout()
		Me.SuspendLayout()
		'
		'txtUserAgent
		'
		Me.txtUserAgent.Location = New System.Drawing.Point(115, 9)
		Me.txtUserAgent.Name = "txtUserAgent"
		Me.txtUserAgent.Size = New System.Drawing.Size(165, 20)
		Me.txtUserAgent.TabIndex = 0
		Me.txtUserAgent.Text = "Email Plucker"
		'
		'lblUserAgent
		'
		Me.lblUserAgent.Location = New System.Drawing.Point(12, 12)
		Me.lblUserAgent.Name = "lblUserAgent"
		Me.lblUserAgent.Size = New System.Drawing.Size(97, 23)
		Me.lblUserAgent.TabIndex = 1
		Me.lblUserAgent.Text = "User Agent String:"
		'
		'grpProxy
		'
		Me.grpProxy.Controls.Add(Me.grpAuthentication)
		Me.grpProxy.Controls.Add(Me.txtPort)
		Me.grpProxy.Controls.Add(Me.lblPort)
		Me.grpProxy.Controls.Add(Me.txtProxyDomain)
		Me.grpProxy.Controls.Add(Me.lblProxyDomain)
		Me.grpProxy.Location = New System.Drawing.Point(12, 79)
		Me.grpProxy.Name = "grpProxy"
		Me.grpProxy.Size = New System.Drawing.Size(268, 196)
		Me.grpProxy.TabIndex = 2
		Me.grpProxy.TabStop = False
		Me.grpProxy.Text = "Proxy"
		'
		'grpAuthentication
		'
		Me.grpAuthentication.Controls.Add(Me.txtPassword)
		Me.grpAuthentication.Controls.Add(Me.txtUsername)
		Me.grpAuthentication.Controls.Add(Me.lblPassword)
		Me.grpAuthentication.Controls.Add(Me.lblUsername)
		Me.grpAuthentication.Controls.Add(Me.chkRequiresAuth)
		Me.grpAuthentication.Location = New System.Drawing.Point(7, 82)
		Me.grpAuthentication.Name = "grpAuthentication"
		Me.grpAuthentication.Size = New System.Drawing.Size(255, 105)
		Me.grpAuthentication.TabIndex = 6
		Me.grpAuthentication.TabStop = False
		Me.grpAuthentication.Text = "Authentication"
		'
		'txtPassword
		'
		Me.txtPassword.Location = New System.Drawing.Point(73, 69)
		Me.txtPassword.Name = "txtPassword"
		Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
		Me.txtPassword.Size = New System.Drawing.Size(176, 20)
		Me.txtPassword.TabIndex = 8
		'
		'txtUsername
		'
		Me.txtUsername.Location = New System.Drawing.Point(73, 43)
		Me.txtUsername.Name = "txtUsername"
		Me.txtUsername.Size = New System.Drawing.Size(176, 20)
		Me.txtUsername.TabIndex = 7
		'
		'lblPassword
		'
		Me.lblPassword.Location = New System.Drawing.Point(6, 69)
		Me.lblPassword.Name = "lblPassword"
		Me.lblPassword.Size = New System.Drawing.Size(100, 23)
		Me.lblPassword.TabIndex = 6
		Me.lblPassword.Text = "Password:"
		'
		'lblUsername
		'
		Me.lblUsername.Location = New System.Drawing.Point(6, 46)
		Me.lblUsername.Name = "lblUsername"
		Me.lblUsername.Size = New System.Drawing.Size(61, 23)
		Me.lblUsername.TabIndex = 5
		Me.lblUsername.Text = "Username:"
		'
		'chkRequiresAuth
		'
		Me.chkRequiresAuth.Location = New System.Drawing.Point(6, 19)
		Me.chkRequiresAuth.Name = "chkRequiresAuth"
		Me.chkRequiresAuth.Size = New System.Drawing.Size(142, 24)
		Me.chkRequiresAuth.TabIndex = 4
		Me.chkRequiresAuth.Text = "Requires Authentication"
		Me.chkRequiresAuth.UseVisualStyleBackColor = True
		AddHandler Me.chkRequiresAuth.CheckedChanged, AddressOf Me.ChkRequiresAuthCheckedChanged
		'
		'txtPort
		'
		Me.txtPort.Location = New System.Drawing.Point(223, 19)
		Me.txtPort.Name = "txtPort"
		Me.txtPort.Size = New System.Drawing.Size(40, 20)
		Me.txtPort.TabIndex = 3
		Me.txtPort.Text = "8080"
		'
		'lblPort
		'
		Me.lblPort.Location = New System.Drawing.Point(183, 22)
		Me.lblPort.Name = "lblPort"
		Me.lblPort.Size = New System.Drawing.Size(34, 23)
		Me.lblPort.TabIndex = 2
		Me.lblPort.Text = "Port:"
		'
		'txtProxyDomain
		'
		Me.txtProxyDomain.Location = New System.Drawing.Point(66, 22)
		Me.txtProxyDomain.Name = "txtProxyDomain"
		Me.txtProxyDomain.Size = New System.Drawing.Size(99, 20)
		Me.txtProxyDomain.TabIndex = 1
		'
		'lblProxyDomain
		'
		Me.lblProxyDomain.Location = New System.Drawing.Point(7, 25)
		Me.lblProxyDomain.Name = "lblProxyDomain"
		Me.lblProxyDomain.Size = New System.Drawing.Size(53, 23)
		Me.lblProxyDomain.TabIndex = 0
		Me.lblProxyDomain.Text = "Domain:"
		'
		'chkUseProxy
		'
		Me.chkUseProxy.Location = New System.Drawing.Point(19, 49)
		Me.chkUseProxy.Name = "chkUseProxy"
		Me.chkUseProxy.Size = New System.Drawing.Size(104, 24)
		Me.chkUseProxy.TabIndex = 5
		Me.chkUseProxy.Text = "Use Proxy"
		Me.chkUseProxy.UseVisualStyleBackColor = True
		AddHandler Me.chkUseProxy.CheckedChanged, AddressOf Me.ChkUseProxyCheckedChanged
		'
		'cmdOk
		'
		Me.cmdOk.Location = New System.Drawing.Point(205, 288)
		Me.cmdOk.Name = "cmdOk"
		Me.cmdOk.Size = New System.Drawing.Size(75, 23)
		Me.cmdOk.TabIndex = 6
		Me.cmdOk.Text = "Ok"
		Me.cmdOk.UseVisualStyleBackColor = True
		AddHandler Me.cmdOk.Click, AddressOf Me.CmdOkClick
		'
		'frmAppSettings
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(296, 323)
		Me.Controls.Add(Me.cmdOk)
		Me.Controls.Add(Me.grpProxy)
		Me.Controls.Add(Me.chkUseProxy)
		Me.Controls.Add(Me.lblUserAgent)
		Me.Controls.Add(Me.txtUserAgent)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmAppSettings"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Application Settings"
		AddHandler Load, AddressOf Me.FrmAppSettingsLoad
		Me.grpProxy.ResumeLayout(False)
		Me.grpProxy.PerformLayout()
		Me.grpAuthentication.ResumeLayout(False)
		Me.grpAuthentication.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
	Private txtUserAgent As System.Windows.Forms.TextBox
	Private lblUserAgent As System.Windows.Forms.Label
	Private grpProxy As System.Windows.Forms.GroupBox
	Private grpAuthentication As System.Windows.Forms.GroupBox
	Private txtPassword As System.Windows.Forms.TextBox
	Private txtUsername As System.Windows.Forms.TextBox
	Private lblPassword As System.Windows.Forms.Label
	Private lblUsername As System.Windows.Forms.Label
	Private chkRequiresAuth As System.Windows.Forms.CheckBox
	Private lblProxyDomain As System.Windows.Forms.Label
	Private lblPort As System.Windows.Forms.Label
	Private txtPort As System.Windows.Forms.TextBox
	Private txtProxyDomain As System.Windows.Forms.TextBox
	Private chkUseProxy As System.Windows.Forms.CheckBox
	Private cmdOk As System.Windows.Forms.Button
End Class
