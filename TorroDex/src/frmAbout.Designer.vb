Partial Class frmAbout
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.cmdOk = New System.Windows.Forms.Button
        Me.lblSoftware = New System.Windows.Forms.Label
        Me.lblVersion = New System.Windows.Forms.Label
        Me.lblAuthor = New System.Windows.Forms.Label
        Me.lblCompany = New System.Windows.Forms.Label
        Me.lblWebsite = New System.Windows.Forms.Label
        Me.lnkSiteUrl = New System.Windows.Forms.LinkLabel
        Me.SuspendLayout()
        '
        'cmdOk
        '
        Me.cmdOk.Location = New System.Drawing.Point(225, 149)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(75, 23)
        Me.cmdOk.TabIndex = 0
        Me.cmdOk.Text = "Ok"
        Me.cmdOk.UseVisualStyleBackColor = True
        AddHandler Me.cmdOk.Click, AddressOf Me.CmdOkClick
        '
        'lblSoftware
        '
        Me.lblSoftware.Location = New System.Drawing.Point(12, 9)
        Me.lblSoftware.Name = "lblSoftware"
        Me.lblSoftware.Size = New System.Drawing.Size(127, 23)
        Me.lblSoftware.TabIndex = 2
        Me.lblSoftware.Text = "Software: Email Plucker"
        '
        'lblVersion
        '
        Me.lblVersion.Location = New System.Drawing.Point(12, 32)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(100, 23)
        Me.lblVersion.TabIndex = 3
        Me.lblVersion.Text = "Version: 1.0"
        '
        'lblAuthor
        '
        Me.lblAuthor.Location = New System.Drawing.Point(12, 55)
        Me.lblAuthor.Name = "lblAuthor"
        Me.lblAuthor.Size = New System.Drawing.Size(108, 23)
        Me.lblAuthor.TabIndex = 4
        Me.lblAuthor.Text = "Author: John Doe"
        '
        'lblCompany
        '
        Me.lblCompany.Location = New System.Drawing.Point(12, 78)
        Me.lblCompany.Name = "lblCompany"
        Me.lblCompany.Size = New System.Drawing.Size(169, 23)
        Me.lblCompany.TabIndex = 5
        Me.lblCompany.Text = "Company: Sample Vendor Inc."
        '
        'lblWebsite
        '
        Me.lblWebsite.Location = New System.Drawing.Point(12, 101)
        Me.lblWebsite.Name = "lblWebsite"
        Me.lblWebsite.Size = New System.Drawing.Size(54, 23)
        Me.lblWebsite.TabIndex = 6
        Me.lblWebsite.Text = "Website:"
        '
        'lnkSiteUrl
        '
        Me.lnkSiteUrl.Location = New System.Drawing.Point(62, 101)
        Me.lnkSiteUrl.Name = "lnkSiteUrl"
        Me.lnkSiteUrl.Size = New System.Drawing.Size(182, 23)
        Me.lnkSiteUrl.TabIndex = 7
        Me.lnkSiteUrl.TabStop = True
        Me.lnkSiteUrl.Text = "http://www.vendor.example"
        AddHandler Me.lnkSiteUrl.LinkClicked, AddressOf Me.LnkSiteUrlLinkClicked
        '
        'frmAbout
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(312, 184)
        Me.Controls.Add(Me.lnkSiteUrl)
        Me.Controls.Add(Me.lblWebsite)
        Me.Controls.Add(Me.lblCompany)
        Me.Controls.Add(Me.lblAuthor)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.lblSoftware)
        Me.Controls.Add(Me.cmdOk)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAbout"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "About"
        Me.ResumeLayout(False)

    End Sub
    Private lnkSiteUrl As System.Windows.Forms.LinkLabel
    Private lblWebsite As System.Windows.Forms.Label
    Private lblCompany As System.Windows.Forms.Label
    Private lblAuthor As System.Windows.Forms.Label
    Private lblVersion As System.Windows.Forms.Label
    Private lblSoftware As System.Windows.Forms.Label
    Private cmdOk As System.Windows.Forms.Button
End Class
