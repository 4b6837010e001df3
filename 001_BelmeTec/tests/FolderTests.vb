' The folder jobs of frmMain, driven through its own handlers.
Public Class FolderTests
	Inherits FormTest

	''' <summary>
	''' Selects the item whose name, with the list's indent spaces trimmed, equals Name, then runs
	''' the protected OnDoubleClick by reflection, as a user's double-click would. With the stub
	''' list, that opens the folder at that index. If nothing matches, FindIndex gives -1, no item
	''' is selected and the double-click opens nothing.
	''' </summary>
	Private Shared Sub DoubleClickFolder(ByVal List As Microsoft.VisualBasic.Compatibility.VB6.DirListBox, ByVal Name As String)
		List.SelectedIndex = List.Items.Cast(Of String).ToList().FindIndex(Function(Item) Item.Trim() = Name)
		List.GetType().GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(List, New Object() {EventArgs.Empty})
	End Sub

	<Fact>
	Public Sub ChoosesTheSourceAndTheDestinationByDriveAndFolder()
		IO.Directory.CreateDirectory(IO.Path.Combine(Folder.Path, "In"))
		IO.Directory.CreateDirectory(IO.Path.Combine(Folder.Path, "Out"))
		' Each folder is listed as a drive first, because the stub's Drive setter throws
		' DriveNotFoundException for any value not in Items.
		Form.Drive1.Items.Add(Folder.Path)
		Form.Drive2.Items.Add(Folder.Path)

		Form.Drive1.Drive = Folder.Path
		' "In" can only be found here if setting Drive1 left Dir1 listing Folder.Path's
		' subfolders.
		DoubleClickFolder(Form.Dir1, "In")
		Form.Drive2.Drive = Folder.Path
		DoubleClickFolder(Form.Dir2, "Out")

		Assert.Equal(IO.Path.Combine(Folder.Path, "In"), Form.Dir1.Path)
		Assert.Equal(IO.Path.Combine(Folder.Path, "Out"), Form.Dir2.Path)
		' Choosing existing drives and folders must open no box.
		Assert.Equal(0, Answerer.Boxes)
	End Sub

	<Fact>
	Public Sub GoesBackToTheLastDriveThatOpened()
		' Missing is listed as a drive but never created. Choosing it is expected to open one box
		' and put both lists back on Folder.Path.
		Dim Missing As String = IO.Path.Combine(Folder.Path, "Missing")
		Form.Drive1.Items.Add(Folder.Path)
		Form.Drive1.Items.Add(Missing)
		Form.Drive1.Drive = Folder.Path

		Form.Drive1.Drive = Missing

		Assert.Equal(1, Answerer.Boxes)
		Assert.Equal(Folder.Path, Form.Drive1.Drive)
		Assert.Equal(Folder.Path, Form.Dir1.Path)
	End Sub

	<Fact>
	Public Sub NewFolderOffersRetryAndOpensTheFolderItMakes()
		IO.Directory.CreateDirectory(IO.Path.Combine(Folder.Path, "Taken"))
		Form.Dir2.Path = Folder.Path
		' The answerer uses one queued answer per box, in order: "Taken" then Retry, "Taken" then
		' Retry, and finally "Restored". That makes the five boxes asserted below, and any box
		' beyond these gets a plain OK.
		Answerer.Answer(DialogResult.OK, "Taken")
		Answerer.Answer(DialogResult.Retry)
		Answerer.Answer(DialogResult.OK, "Taken")
		Answerer.Answer(DialogResult.Retry)
		Answerer.Answer(DialogResult.OK, "Restored")

		' The handler is private, so it is invoked by reflection, with the link as sender and no
		' event arguments.
		GetType(frmMain).GetMethod("lnkNewFolder_LinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Form, New Object() {Form.lnkNewFolder, Nothing})

		Assert.Equal(5, Answerer.Boxes)
		Assert.True(IO.Directory.Exists(IO.Path.Combine(Folder.Path, "Restored")))
		Assert.Equal(IO.Path.Combine(Folder.Path, "Restored"), Form.Dir2.Path)
	End Sub

	<Fact>
	Public Sub OverwriteAndSkipExcludeEachOther()
		' Checking either option disables the other, and unchecking it enables the other again.
		Form.optSkipFiles.Checked = True
		Assert.False(Form.optOverwriteFiles.Enabled)
		Form.optSkipFiles.Checked = False
		Assert.True(Form.optOverwriteFiles.Enabled)

		Form.optOverwriteFiles.Checked = True
		Assert.False(Form.optSkipFiles.Enabled)
		Form.optOverwriteFiles.Checked = False
		Assert.True(Form.optSkipFiles.Enabled)
	End Sub
End Class
