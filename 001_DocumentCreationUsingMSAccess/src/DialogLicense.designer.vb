<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class DialogLicense
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()>
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		Try
			If disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()>
	Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DialogLicense))
		Me.btnActivate = New System.Windows.Forms.Button()
		Me.txtLicense = New System.Windows.Forms.TextBox()
		Me.lblLicense = New System.Windows.Forms.Label()
		Me.btnBuy = New System.Windows.Forms.Button()
		Me.lblLicenseStatus = New System.Windows.Forms.Label()
		Me.SuspendLayout()
		'
		'btnActivate
		'
		Me.btnActivate.Location = New System.Drawing.Point(420, 46)
		Me.btnActivate.Name = "btnActivate"
		Me.btnActivate.Size = New System.Drawing.Size(102, 32)
		Me.btnActivate.TabIndex = 0
		Me.btnActivate.Text = "Activate"
		Me.btnActivate.UseVisualStyleBackColor = True
		'
		'txtLicense
		'
		Me.txtLicense.Location = New System.Drawing.Point(135, 9)
		Me.txtLicense.Name = "txtLicense"
		Me.txtLicense.Size = New System.Drawing.Size(385, 26)
		Me.txtLicense.TabIndex = 1
		'
		'lblLicense
		'
		Me.lblLicense.AutoSize = True
		Me.lblLicense.Location = New System.Drawing.Point(9, 12)
		Me.lblLicense.Name = "lblLicense"
		Me.lblLicense.Size = New System.Drawing.Size(64, 20)
		Me.lblLicense.TabIndex = 2
		Me.lblLicense.Text = "License"
		'
		'btnBuy
		'
		Me.btnBuy.Location = New System.Drawing.Point(304, 46)
		Me.btnBuy.Name = "btnBuy"
		Me.btnBuy.Size = New System.Drawing.Size(102, 32)
		Me.btnBuy.TabIndex = 3
		Me.btnBuy.Text = "Buy"
		Me.btnBuy.UseVisualStyleBackColor = True
		'
		'lblLicenseStatus
		'
		Me.lblLicenseStatus.AutoEllipsis = True
		Me.lblLicenseStatus.Location = New System.Drawing.Point(9, 98)
		Me.lblLicenseStatus.Name = "lblLicenseStatus"
		Me.lblLicenseStatus.Size = New System.Drawing.Size(510, 63)
		Me.lblLicenseStatus.TabIndex = 4
		Me.lblLicenseStatus.Text = "Label1"
		'
		'DialogLicense
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(536, 183)
		Me.Controls.Add(Me.lblLicenseStatus)
		Me.Controls.Add(Me.btnBuy)
		Me.Controls.Add(Me.lblLicense)
		Me.Controls.Add(Me.txtLicense)
		Me.Controls.Add(Me.btnActivate)
		Me.HelpButton = True
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "DialogLicense"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "License"
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub

	Friend WithEvents btnActivate As Button
	Friend WithEvents txtLicense As TextBox
	Friend WithEvents lblLicense As Label
	Friend WithEvents btnBuy As Button
	Friend WithEvents lblLicenseStatus As Label
End Class
