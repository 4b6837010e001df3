''' <summary>
''' Copies each file matching a pattern from a source folder tree into an output tree, renaming
''' every copy with the extension the file inspector reports and, when that option is chosen,
''' stripping OLE headers from embedded files. Command1 hides the form and calls StartProcessing,
''' which resets the counters and calls RunFolder. RunFolder handles a folder's files, then recurses
''' into its subfolders if asked, reporting to a status dialog whose IsPaused and Canceled flags it
''' polls between files. The load handler gates the form behind a licensing client, which is
''' disposed when the form closes.
''' </summary>
Friend Class frmMain
	Inherits System.Windows.Forms.Form

	Private Shared m_vb6FormDefInstance As frmMain
	Private Shared m_InitializingDefInstance As Boolean

	Private objFileChecker As New FileInspector.FileInspector
	Private _Licensing As BelmeTecLicensing.LicensingClient

	Dim FileCount As Integer = 0
	Dim FolderCount As Integer = 0
	Dim OLERemovedCount As Integer = 0

	Public Shared Property DefInstance() As frmMain
		Get
			' The shared instance is rebuilt lazily whenever it is missing or has been disposed,
			' so a closed form is replaced by a fresh one on next access.
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				' The flag is true only while the constructor runs.
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmMain()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As frmMain)
			m_vb6FormDefInstance = Value
		End Set
	End Property

	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

		' The form stays hidden for the whole run. The completion message shows even after a
		' cancel or per-file failures.
		Me.Visible = False
		Call StartProcessing()
		Me.Visible = True

		MsgBox("Conversion is complete.", MsgBoxStyle.OkOnly, "Native File Restore Utility")


	End Sub

	Private Sub Drive1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Drive1.SelectedIndexChanged
		' Static, so it keeps the last drive that switched successfully across calls, letting the
		' error path put the selection back.
		Static OldDrive As String

		On Error GoTo Err_Routine

		Dir1.Path = Drive1.Drive
		Dir1.Refresh()
		OldDrive = Drive1.Drive

		Exit Sub

Err_Routine:
		MsgBox(Err.Description)
		If OldDrive <> "" Then
			Drive1.Drive = OldDrive
		End If

	End Sub

	Private Sub Drive2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Drive2.SelectedIndexChanged
		Static OldDrive As String

		On Error GoTo Err_Routine

		Dir2.Path = Drive2.Drive
		Dir2.Refresh()
		OldDrive = Drive2.Drive

		Exit Sub

Err_Routine:
		MsgBox(Err.Description)
		If OldDrive <> "" Then
			Drive2.Drive = OldDrive
		End If

	End Sub


	Private Sub StartProcessing()
		'all right, take all the files in the directory specified and convert them.

		Dim StatusForm As New frmStatusDialog

		StatusForm.Show()

		' Counters are form fields shared across the recursive RunFolder calls, so they must be
		' zeroed before each run.
		FileCount = 0
		FolderCount = 0
		OLERemovedCount = 0

		Try
			Call RunFolder(Dir1.Path, Dir2.Path, StatusForm)
		Catch ex As Exception
			MsgBox("Failed to process files. Description=" & ex.Message & vbNewLine & "Stack: " & ex.StackTrace)
		End Try

		StatusForm.Hide()
		StatusForm.Dispose()

	End Sub

	Private Sub RunFolder(ByVal strInFolder As String, ByVal strOutFolder As String, ByRef StatusForm As frmStatusDialog)

		' The trailing backslash lets file names and subfolder names be appended directly further
		' down.
		If Not strInFolder.EndsWith("\") Then strInFolder &= "\"
		If Not strOutFolder.EndsWith("\") Then strOutFolder &= "\"

		Dim strSubFolder As String
		Try
			strSubFolder = strInFolder.Substring(Dir1.Path.Length)
		Catch ex As Exception
			strSubFolder = "\"
		End Try

		' A 90-character path shows as "..." plus its last 50 characters. Paths of 80 characters
		' or fewer show in full.
		If strInFolder.Length > 80 Then
			StatusForm.lblFolder.Text = "..." & strInFolder.Substring(strInFolder.Length - 50)
		Else
			StatusForm.lblFolder.Text = strInFolder
		End If
		StatusForm.lblDoing.Text = "Restoring files to native format"

		FolderCount += 1

		Dim FileList() As String = System.IO.Directory.GetFiles(strInFolder, txtPattern.Text)

		'check each file
		For Each File As String In FileList
			Try
				If File.Length > 80 Then
					StatusForm.lblFile.Text = File.Substring(File.Length - 50)
				Else
					StatusForm.lblFile.Text = File
				End If
				System.Windows.Forms.Application.DoEvents()

				Dim NewName As String
				Dim OutType As String
				Dim SafeType As FileInspector.FileInspector.FileInfo
				Dim blnRemoveOLE As Boolean

				' IsEmbeddedFile and ProbableType are read from the checker after InspectFile has
				' run on this file, so these reads must follow the inspection.
				SafeType = objFileChecker.InspectFile(File, False)
				OutType = SafeType.Extension

				'OK, if we want to remove ole headers and this is if OLE type.. we need to delete after conversion.
				If optRemoveOleHeaders.Checked AndAlso objFileChecker.IsEmbeddedFile Then
					blnRemoveOLE = True
				Else
					blnRemoveOLE = False
				End If

				StatusForm.lblFile.Text = File & " --> " & OutType
				System.Windows.Forms.Application.DoEvents()
				'we have a valid type - go ahead and convert it.
				NewName = File.Substring(File.LastIndexOf("\") + 1)
				NewName = NewName.Substring(0, NewName.LastIndexOf("."))
				NewName = NewName & "." & objFileChecker.InspectFile(File, False).Extension

				NewName = strOutFolder & NewName

				' The output folder is created only when a file is about to be written, so source
				' folders with no matching files produce no output folder.
				If Not System.IO.Directory.Exists(strOutFolder) Then
					System.IO.Directory.CreateDirectory(strOutFolder)
				End If
				' If neither option is checked, File.Copy throws because the target exists, and
				' the per-file handler reports it.
				If System.IO.File.Exists(NewName) Then
					If optOverwriteFiles.Checked Then
						System.IO.File.Delete(NewName)
					ElseIf optSkipFiles.Checked Then
						GoTo skipcopy
					End If
				End If
				System.IO.File.Copy(File, NewName)
				' Pumps messages until the copied file is visible at the new path.
				While Not System.IO.File.Exists(NewName)
					System.Windows.Forms.Application.DoEvents()
				End While

				If blnRemoveOLE Then
					objFileChecker.RemoveOleHeader(NewName, objFileChecker.ProbableType)
					OLERemovedCount += 1
				End If
' Skipped files still reach the pause and cancel checks and are counted as processed.
skipcopy:
				'check for paused
				If StatusForm.IsPaused Then
					' Cancel also ends the pause wait, so a paused run can be stopped. The cancel
					' check below returns before this file is counted.
					While StatusForm.IsPaused And Not StatusForm.Canceled
						System.Windows.Forms.Application.DoEvents()
					End While
				End If
				'Check for canceled
				If StatusForm.Canceled Then Exit Sub

				FileCount += 1

				StatusForm.lblCounts.Text = "Processed " & Microsoft.VisualBasic.Compatibility.VB6.Format(FileCount, "#,##0") & " files in " & Microsoft.VisualBasic.Compatibility.VB6.Format(FolderCount, "#,##0") & " folders."
				System.Windows.Forms.Application.DoEvents()

			Catch f As Exception
				MsgBox("Failed to process file [" & File & "]. Description=" & f.Message)
			End Try
		Next

		'Check for Sub Folders - run this sub if found.
		If optProcessSubFolders.CheckState = CheckState.Checked Then
			StatusForm.lblDoing.Text = "Searching for sub folders"
			StatusForm.lblFile.Text = ""
			Dim SubFolderList() As String = System.IO.Directory.GetDirectories(strInFolder)
			For Each SubFolder As String In SubFolderList
				' The output path mirrors the source tree: subfolder "C:\In\B" under output
				' "D:\Out\" maps to "D:\Out\B".
				Call RunFolder(SubFolder, strOutFolder & SubFolder.Substring(SubFolder.LastIndexOf("\") + 1), StatusForm)
				' A cancel returns from the nested call, so each level checks again here to stop
				' the whole recursion.
				If StatusForm.Canceled Then Exit Sub
			Next
		End If


	End Sub

	Private Sub frmMain_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		If _Licensing IsNot Nothing Then _Licensing.Dispose()
	End Sub

	Private Sub frmMain_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
		Try
			_Licensing = New BelmeTecLicensing.LicensingClient("AxNativeFileRestorer", 30, False)
			With _Licensing
				' Evaluation with days left shows the register button, and a registered license
				' hides it. Otherwise the license dialog is shown once and the same checks run
				' again. If both still fail, the application exits.
				If .IsEvalLicense And .EvalDaysRemaining > 0 Then
					cmdRegister.Visible = True
					Me.Text = "Native File Restore Utility - EVALUATION VERSION -v" & My.Application.Info.Version.ToString
				Else
					If .IsRegistered = True Then
						cmdRegister.Visible = False
						Me.Text = "Native File Restore Utility -v" & My.Application.Info.Version.ToString
					Else
						Call .ShowLicenseDialog()
						If .IsEvalLicense And .EvalDaysRemaining > 0 Then
							cmdRegister.Visible = True
							Me.Text = "Native File Restore Utility - EVALUATION VERSION -v" & My.Application.Info.Version.ToString
						Else
							If .IsRegistered = True Then
								cmdRegister.Visible = False
								Me.Text = "Native File Restore Utility -v" & My.Application.Info.Version.ToString
							Else
								'Expired licensing - close the application.
								MsgBox("The licensing for this application has expired. This application will now exit.")
								Application.Exit()
								_Licensing.Dispose()
								Me.Dispose()
								Exit Sub
							End If
						End If
					End If
				End If
			End With
		Catch ex As Exception
			MsgBox("There was an issue with licensing. This application must exit. Please check for missing 'BelmeTecLicensing' file. Description=" & ex.Message)
			Application.Exit()
			_Licensing.Dispose()
			Me.Dispose()
			Exit Sub
		End Try
	End Sub

	Private Sub cmdRegister_Click(sender As System.Object, e As System.EventArgs) Handles cmdRegister.Click
		_Licensing.ShowLicenseDialog()
		If _Licensing.IsRegistered = True Then
			Me.Text = "Native File Restore Utility -v" & My.Application.Info.Version.ToString
			cmdRegister.Visible = False
		End If

	End Sub

	Private Sub optSkipFiles_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSkipFiles.CheckedChanged
		' Checking one of the two options disables the other. With neither checked, both stay
		' enabled.
		If optSkipFiles.Checked Then
			optOverwriteFiles.Enabled = False
		Else
			optOverwriteFiles.Enabled = True
		End If
	End Sub

	Private Sub optOverwriteFiles_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optOverwriteFiles.CheckedChanged
		If optOverwriteFiles.Checked Then
			optSkipFiles.Enabled = False
		Else
			optSkipFiles.Enabled = True
		End If
	End Sub

	Private Sub lnkNewFolder_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkNewFolder.LinkClicked

		On Error GoTo Err_Routine

CREATEFOLDER:

		Dim strNewFolder As String
		' On failure the user may retry, which jumps back here and prompts for a new name. On
		' success the new folder becomes the output path.
		strNewFolder = InputBox("What is the name of this new folder?")

		MkDir(Dir2.Path & "\" & strNewFolder)

		Dir2.Path = Dir2.Path & "\" & strNewFolder

		Exit Sub

Err_Routine:
		If MsgBox("Failed to create new folder. " & Err.Description, MsgBoxStyle.RetryCancel) = MsgBoxResult.Retry Then
			Resume CREATEFOLDER
		End If

	End Sub
End Class
