<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmStatusDialog
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		If m_vb6FormDefInstance Is Nothing Then
			If m_InitializingDefInstance Then
				m_vb6FormDefInstance = Me
			Else
				Try
					If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
						m_vb6FormDefInstance = Me
					End If
				Catch
				End Try
			End If
		End If
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents lnkMinimize As System.Windows.Forms.LinkLabel
	Public WithEvents cmdPause As System.Windows.Forms.LinkLabel
	Public WithEvents CancelButton_Renamed As System.Windows.Forms.LinkLabel
	Public WithEvents lblCounts As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents lblFolder As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents lblFile As System.Windows.Forms.Label
	Public WithEvents lblDoing As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.lnkMinimize = New System.Windows.Forms.LinkLabel
		Me.cmdPause = New System.Windows.Forms.LinkLabel
		Me.CancelButton_Renamed = New System.Windows.Forms.LinkLabel
		Me.lblCounts = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.lblFolder = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.lblFile = New System.Windows.Forms.Label
		Me.lblDoing = New System.Windows.Forms.Label
		Me.SuspendLayout()
		lnkMinimize.Location = New System.Drawing.Point(264, 112)
		lnkMinimize.Name = "lnkMinimize"
		lnkMinimize.Size = New System.Drawing.Size(152, 20)
		lnkMinimize.TabIndex = 4
		lnkMinimize.TabStop = True
		lnkMinimize.Text = "Minimize"
		lnkMinimize.TextAlign = System.Drawing.ContentAlignment.TopCenter
		cmdPause.Location = New System.Drawing.Point(664, 112)
		cmdPause.Name = "cmdPause"
		cmdPause.Size = New System.Drawing.Size(49, 20)
		cmdPause.TabIndex = 3
		cmdPause.TabStop = True
		cmdPause.Text = "Pause"
		cmdPause.TextAlign = System.Drawing.ContentAlignment.TopRight
		CancelButton_Renamed.Location = New System.Drawing.Point(12, 112)
		CancelButton_Renamed.Name = "CancelButton_Renamed"
		CancelButton_Renamed.Size = New System.Drawing.Size(78, 17)
		CancelButton_Renamed.TabIndex = 2
		CancelButton_Renamed.TabStop = True
		CancelButton_Renamed.Text = "Cancel"
		lblCounts.BackColor = System.Drawing.SystemColors.Control
		lblCounts.Cursor = System.Windows.Forms.Cursors.Default
		lblCounts.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		lblCounts.ForeColor = System.Drawing.SystemColors.ControlText
		lblCounts.Location = New System.Drawing.Point(128, 80)
		lblCounts.Name = "lblCounts"
		lblCounts.RightToLeft = System.Windows.Forms.RightToLeft.No
		lblCounts.Size = New System.Drawing.Size(593, 17)
		lblCounts.TabIndex = 9
		Label2.BackColor = System.Drawing.SystemColors.Control
		Label2.Cursor = System.Windows.Forms.Cursors.Default
		Label2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Label2.Location = New System.Drawing.Point(8, 80)
		Label2.Name = "Label2"
		Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Label2.Size = New System.Drawing.Size(113, 17)
		Label2.TabIndex = 8
		Label2.Text = "Counts:"
		Label3.BackColor = System.Drawing.SystemColors.Control
		Label3.Cursor = System.Windows.Forms.Cursors.Default
		Label3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Label3.ForeColor = System.Drawing.SystemColors.ControlText
		Label3.Location = New System.Drawing.Point(8, 28)
		Label3.Name = "Label3"
		Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Label3.Size = New System.Drawing.Size(113, 17)
		Label3.TabIndex = 7
		Label3.Text = "Current Folder:"
		lblFolder.BackColor = System.Drawing.SystemColors.Control
		lblFolder.Cursor = System.Windows.Forms.Cursors.Default
		lblFolder.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		lblFolder.ForeColor = System.Drawing.SystemColors.ControlText
		lblFolder.Location = New System.Drawing.Point(128, 28)
		lblFolder.Name = "lblFolder"
		lblFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
		lblFolder.Size = New System.Drawing.Size(593, 17)
		lblFolder.TabIndex = 6
		lblFolder.Text = "lblFile"
		Label1.BackColor = System.Drawing.SystemColors.Control
		Label1.Cursor = System.Windows.Forms.Cursors.Default
		Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Label1.Location = New System.Drawing.Point(8, 48)
		Label1.Name = "Label1"
		Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Label1.Size = New System.Drawing.Size(113, 17)
		Label1.TabIndex = 5
		Label1.Text = "Current File:"
		lblFile.BackColor = System.Drawing.SystemColors.Control
		lblFile.Cursor = System.Windows.Forms.Cursors.Default
		lblFile.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		lblFile.ForeColor = System.Drawing.SystemColors.ControlText
		lblFile.Location = New System.Drawing.Point(128, 48)
		lblFile.Name = "lblFile"
		lblFile.RightToLeft = System.Windows.Forms.RightToLeft.No
		lblFile.Size = New System.Drawing.Size(593, 17)
		lblFile.TabIndex = 1
		lblFile.Text = "lblFile"
		lblDoing.BackColor = System.Drawing.SystemColors.Control
		lblDoing.Cursor = System.Windows.Forms.Cursors.Default
		lblDoing.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		lblDoing.ForeColor = System.Drawing.SystemColors.ControlText
		lblDoing.Location = New System.Drawing.Point(8, 8)
		lblDoing.Name = "lblDoing"
		lblDoing.RightToLeft = System.Windows.Forms.RightToLeft.No
		lblDoing.Size = New System.Drawing.Size(713, 17)
		lblDoing.TabIndex = 0
		lblDoing.Text = "lblDoing"
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(725, 132)
		Me.ControlBox = False
		Me.Controls.Add(lnkMinimize)
		Me.Controls.Add(cmdPause)
		Me.Controls.Add(CancelButton_Renamed)
		Me.Controls.Add(lblCounts)
		Me.Controls.Add(Label2)
		Me.Controls.Add(Label3)
		Me.Controls.Add(lblFolder)
		Me.Controls.Add(Label1)
		Me.Controls.Add(lblFile)
		Me.Controls.Add(lblDoing)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Location = New System.Drawing.Point(184, 250)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmStatusDialog"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "Native File Restore Utility"
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
