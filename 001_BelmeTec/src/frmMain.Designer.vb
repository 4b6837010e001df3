Partial Class frmMain
#Region "Windows Form Designer generated code "
	Public Sub New()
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
	Public WithEvents optProcessSubFolders As System.Windows.Forms.CheckBox
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents Drive2 As Microsoft.VisualBasic.Compatibility.VB6.DriveListBox
	Public WithEvents Dir2 As Microsoft.VisualBasic.Compatibility.VB6.DirListBox
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents Dir1 As Microsoft.VisualBasic.Compatibility.VB6.DirListBox
	Public WithEvents Drive1 As Microsoft.VisualBasic.Compatibility.VB6.DriveListBox
	Public WithEvents cmdRegister As System.Windows.Forms.Button
	Public WithEvents optRemoveOleHeaders As System.Windows.Forms.CheckBox
	Public WithEvents optSkipFiles As System.Windows.Forms.CheckBox
	Public WithEvents optOverwriteFiles As System.Windows.Forms.CheckBox
	Friend WithEvents lnkNewFolder As System.Windows.Forms.LinkLabel
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents txtPattern As System.Windows.Forms.ComboBox
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.optProcessSubFolders = New System.Windows.Forms.CheckBox
        Me.Command1 = New System.Windows.Forms.Button
        Me.Frame2 = New System.Windows.Forms.GroupBox
        Me.lnkNewFolder = New System.Windows.Forms.LinkLabel
        Me.Drive2 = New Microsoft.VisualBasic.Compatibility.VB6.DriveListBox
        Me.Dir2 = New Microsoft.VisualBasic.Compatibility.VB6.DirListBox
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.Dir1 = New Microsoft.VisualBasic.Compatibility.VB6.DirListBox
        Me.Drive1 = New Microsoft.VisualBasic.Compatibility.VB6.DriveListBox
        Me.cmdRegister = New System.Windows.Forms.Button
        Me.optRemoveOleHeaders = New System.Windows.Forms.CheckBox
        Me.optSkipFiles = New System.Windows.Forms.CheckBox
        Me.optOverwriteFiles = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtPattern = New System.Windows.Forms.ComboBox
        Me.Frame2.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'optProcessSubFolders
        '
        Me.optProcessSubFolders.BackColor = System.Drawing.SystemColors.Control
        Me.optProcessSubFolders.Cursor = System.Windows.Forms.Cursors.Default
        Me.optProcessSubFolders.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optProcessSubFolders.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optProcessSubFolders.Location = New System.Drawing.Point(8, 327)
        Me.optProcessSubFolders.Name = "optProcessSubFolders"
        Me.optProcessSubFolders.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optProcessSubFolders.Size = New System.Drawing.Size(143, 17)
        Me.optProcessSubFolders.TabIndex = 8
        Me.optProcessSubFolders.Text = "Process Sub Folders"
        Me.optProcessSubFolders.UseVisualStyleBackColor = False
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Location = New System.Drawing.Point(464, 327)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(141, 29)
        Me.Command1.TabIndex = 6
        Me.Command1.Text = "Start Processing"
        Me.Command1.UseVisualStyleBackColor = False
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.lnkNewFolder)
        Me.Frame2.Controls.Add(Me.Drive2)
        Me.Frame2.Controls.Add(Me.Dir2)
        Me.Frame2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(308, 4)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(297, 320)
        Me.Frame2.TabIndex = 3
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Destination Directory:"
        '
        'lnkNewFolder
        '
        Me.lnkNewFolder.AutoSize = True
        Me.lnkNewFolder.Location = New System.Drawing.Point(6, 299)
        Me.lnkNewFolder.Name = "lnkNewFolder"
        Me.lnkNewFolder.Size = New System.Drawing.Size(63, 14)
        Me.lnkNewFolder.TabIndex = 6
        Me.lnkNewFolder.TabStop = True
        Me.lnkNewFolder.Text = "New Folder"
        '
        'Drive2
        '
        Me.Drive2.BackColor = System.Drawing.SystemColors.Window
        Me.Drive2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Drive2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Drive2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Drive2.FormattingEnabled = True
        Me.Drive2.Location = New System.Drawing.Point(4, 271)
        Me.Drive2.Name = "Drive2"
        Me.Drive2.Size = New System.Drawing.Size(289, 21)
        Me.Drive2.TabIndex = 5
        '
        'Dir2
        '
        Me.Dir2.BackColor = System.Drawing.SystemColors.Window
        Me.Dir2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Dir2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Dir2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Dir2.FormattingEnabled = True
        Me.Dir2.IntegralHeight = False
        Me.Dir2.Location = New System.Drawing.Point(4, 16)
        Me.Dir2.Name = "Dir2"
        Me.Dir2.Size = New System.Drawing.Size(289, 253)
        Me.Dir2.TabIndex = 4
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.txtPattern)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.Controls.Add(Me.Dir1)
        Me.Frame1.Controls.Add(Me.Drive1)
        Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(4, 4)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(297, 320)
        Me.Frame1.TabIndex = 0
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Source Directory:"
        '
        'Dir1
        '
        Me.Dir1.BackColor = System.Drawing.SystemColors.Window
        Me.Dir1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Dir1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Dir1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Dir1.FormattingEnabled = True
        Me.Dir1.IntegralHeight = False
        Me.Dir1.Location = New System.Drawing.Point(4, 16)
        Me.Dir1.Name = "Dir1"
        Me.Dir1.Size = New System.Drawing.Size(289, 253)
        Me.Dir1.TabIndex = 2
        '
        'Drive1
        '
        Me.Drive1.BackColor = System.Drawing.SystemColors.Window
        Me.Drive1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Drive1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Drive1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Drive1.FormattingEnabled = True
        Me.Drive1.Location = New System.Drawing.Point(4, 271)
        Me.Drive1.Name = "Drive1"
        Me.Drive1.Size = New System.Drawing.Size(289, 21)
        Me.Drive1.TabIndex = 1
        '
        'cmdRegister
        '
        Me.cmdRegister.BackColor = System.Drawing.SystemColors.Control
        Me.cmdRegister.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdRegister.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRegister.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRegister.Location = New System.Drawing.Point(268, 327)
        Me.cmdRegister.Name = "cmdRegister"
        Me.cmdRegister.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdRegister.Size = New System.Drawing.Size(190, 29)
        Me.cmdRegister.TabIndex = 9
        Me.cmdRegister.Text = "EVAL Version - Click to Register"
        Me.cmdRegister.UseVisualStyleBackColor = False
        '
        'optRemoveOleHeaders
        '
        Me.optRemoveOleHeaders.BackColor = System.Drawing.SystemColors.Control
        Me.optRemoveOleHeaders.Cursor = System.Windows.Forms.Cursors.Default
        Me.optRemoveOleHeaders.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optRemoveOleHeaders.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optRemoveOleHeaders.Location = New System.Drawing.Point(8, 344)
        Me.optRemoveOleHeaders.Name = "optRemoveOleHeaders"
        Me.optRemoveOleHeaders.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optRemoveOleHeaders.Size = New System.Drawing.Size(143, 17)
        Me.optRemoveOleHeaders.TabIndex = 10
        Me.optRemoveOleHeaders.Text = "Remove OLE Headers"
        Me.optRemoveOleHeaders.UseVisualStyleBackColor = False
        '
        'optSkipFiles
        '
        Me.optSkipFiles.BackColor = System.Drawing.SystemColors.Control
        Me.optSkipFiles.Cursor = System.Windows.Forms.Cursors.Default
        Me.optSkipFiles.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optSkipFiles.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optSkipFiles.Location = New System.Drawing.Point(154, 344)
        Me.optSkipFiles.Name = "optSkipFiles"
        Me.optSkipFiles.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optSkipFiles.Size = New System.Drawing.Size(114, 17)
        Me.optSkipFiles.TabIndex = 12
        Me.optSkipFiles.Text = "Skip Existing Files"
        Me.optSkipFiles.UseVisualStyleBackColor = False
        '
        'optOverwriteFiles
        '
        Me.optOverwriteFiles.BackColor = System.Drawing.SystemColors.Control
        Me.optOverwriteFiles.Cursor = System.Windows.Forms.Cursors.Default
        Me.optOverwriteFiles.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optOverwriteFiles.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optOverwriteFiles.Location = New System.Drawing.Point(154, 327)
        Me.optOverwriteFiles.Name = "optOverwriteFiles"
        Me.optOverwriteFiles.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optOverwriteFiles.Size = New System.Drawing.Size(114, 17)
        Me.optOverwriteFiles.TabIndex = 11
        Me.optOverwriteFiles.Text = "Overwrite Files"
        Me.optOverwriteFiles.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 299)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(63, 14)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "File Pattern:"
        '
        'txtPattern
        '
        Me.txtPattern.FormattingEnabled = True
        Me.txtPattern.Items.AddRange(New Object() {"*.*", "*.BIN"})
        Me.txtPattern.Location = New System.Drawing.Point(75, 295)
        Me.txtPattern.Name = "txtPattern"
        Me.txtPattern.Size = New System.Drawing.Size(121, 22)
        Me.txtPattern.TabIndex = 4
        Me.txtPattern.Text = "*.*"
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(612, 366)
        Me.Controls.Add(Me.optSkipFiles)
        Me.Controls.Add(Me.optOverwriteFiles)
        Me.Controls.Add(Me.optRemoveOleHeaders)
        Me.Controls.Add(Me.cmdRegister)
        Me.Controls.Add(Me.optProcessSubFolders)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Frame1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "Native File Restore Utility"
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
