' Start Processing, run through frmMain's own processing on folders that the tests make, with the
' status dialog that the run opens.
Public Class ProcessingTests
	Inherits FormTest

	''' <summary>
	''' Each constant is written byte for byte by TestFolder.Write. The tests expect the copy to be
	''' named by its detected kind (PNG, GIF or PDF), whatever the source's extension.
	''' </summary>
	Private Const Png As String = ChrW(137) & "PNG" & vbCr & vbLf & ChrW(26) & vbLf & ChrW(0) & ChrW(0) & ChrW(0) & vbCr & "IHDR"
	Private Const Gif As String = "GIF89a" & ChrW(1) & ChrW(0) & ChrW(1) & ChrW(0)
	Private Const Pdf As String = "%PDF-1.4" & vbLf & "1 0 obj << /Type /Catalog >>"

	''' <summary>
	''' Every test starts with In as the source, Out as the destination and the pattern *.*.
	''' </summary>
	Public Sub New()
		IO.Directory.CreateDirectory(IO.Path.Combine(Folder.Path, "In"))
		IO.Directory.CreateDirectory(IO.Path.Combine(Folder.Path, "Out"))
		Form.Dir1.Path = IO.Path.Combine(Folder.Path, "In")
		Form.Dir2.Path = IO.Path.Combine(Folder.Path, "Out")
		Form.txtPattern.Text = "*.*"
	End Sub

	Private Sub StartProcessing()
		' Queued before the run so that the status dialog the run opens is recorded even if the
		' run ends before the clock ticks.
		Answerer.LookAtTheNextMessage()
		GetType(frmMain).GetMethod("StartProcessing", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Form, Nothing)
	End Sub

	Private Function Restored() As String()
		' Cutting Folder.Path's length plus 5 drops the separator, "Out" and the next separator,
		' so "…/Out/Sub/a.GIF" becomes "Sub/a.GIF". The ordinal sort gives the expected arrays a
		' fixed order.
		Return IO.Directory.GetFiles(IO.Path.Combine(Folder.Path, "Out"), "*", IO.SearchOption.AllDirectories).Select(Function(File) File.Substring(Folder.Path.Length + 5)).OrderBy(Function(Name) Name, StringComparer.Ordinal).ToArray()
	End Function

	<Fact>
	Public Sub CopiesEachFileUnderItsDetectedExtension()
		Folder.Write("In/picture.bin", Png)
		Folder.Write("In/animation.dat", Gif)
		Folder.Write("In/report.old", Pdf)

		StartProcessing()

		Assert.Equal({"animation.GIF", "picture.PNG", "report.PDF"}, Restored())
		Assert.Equal(Png, Folder.Read("Out/picture.PNG"))
		' The source file stays as it was.
		Assert.Equal(Png, Folder.Read("In/picture.bin"))
		Assert.Equal("Processed 3 files in 1 folders.", Answerer.StatusDialog.lblCounts.Text)
		Assert.Equal(0, Answerer.Boxes)
	End Sub

	<Theory>
	<InlineData(True, False, Png, 0)>
	<InlineData(False, True, "old", 0)>
	<InlineData(False, False, "old", 1)>
	Public Sub AnExistingTargetIsReplacedOnlyWithOverwrite(ByVal Overwrite As Boolean, ByVal Skip As Boolean, ByVal Expected As String, ByVal Boxes As Integer)
		Folder.Write("In/picture.bin", Png)
		Folder.Write("Out/picture.PNG", "old")
		Form.optOverwriteFiles.Checked = Overwrite
		Form.optSkipFiles.Checked = Skip

		StartProcessing()

		Assert.Equal(Expected, Folder.Read("Out/picture.PNG"))
		Assert.Equal(Boxes, Answerer.Boxes)
		Assert.Equal(If(Boxes = 0, "Processed 1 files in 1 folders.", ""), Answerer.StatusDialog.lblCounts.Text)
	End Sub

	<Theory>
	<InlineData(True, New String() {"Sub/animation.GIF", "picture.PNG"})>
	<InlineData(False, New String() {"picture.PNG"})>
	Public Sub ProcessSubFoldersMirrorsThem(ByVal SubFolders As Boolean, ByVal Expected As String())
		Folder.Write("In/picture.bin", Png)
		Folder.Write("In/Sub/animation.dat", Gif)
		Form.optProcessSubFolders.Checked = SubFolders

		StartProcessing()

		Assert.Equal(Expected, Restored())
	End Sub

	<Fact>
	Public Sub RemoveOleHeadersStripsTheCopyOnly()
		' The Png bytes follow a header that ends in ChrW(26). The option is expected to strip
		' that header from the copy and leave the source whole.
		Dim Embedded As String = "FFL some header" & ChrW(26) & Png
		Folder.Write("In/picture.bin", Embedded)
		Form.optRemoveOleHeaders.Checked = True

		StartProcessing()

		Assert.Equal(Png, Folder.Read("Out/picture.PNG"))
		Assert.Equal(Embedded, Folder.Read("In/picture.bin"))
	End Sub

	<Fact>
	Public Sub AFileNameWithoutADotIsReportedAndNotCopied()
		Folder.Write("In/picture", Png)

		StartProcessing()

		Assert.Equal(1, Answerer.Boxes)
		Assert.Empty(Restored())
	End Sub

	''' <summary>
	''' Kept between calls of PauseAndCancel. PausedTitle stays Nothing until the first call.
	''' </summary>
	Private PausedTitle As String
	Private WasPaused As Boolean

	' The first time the dialog is seen, Pause is clicked; the next time the pause is read, and
	' Resume and Cancel are clicked.
	Private Sub PauseAndCancel(ByVal Dialog As frmStatusDialog)
		If PausedTitle Is Nothing Then
			BoxAnswerer.Click(Dialog.cmdPause)
			PausedTitle = Dialog.Text
			WasPaused = Dialog.IsPaused
		ElseIf Not Dialog.Canceled Then
			BoxAnswerer.Click(Dialog.cmdPause)
			BoxAnswerer.Click(Dialog.CancelButton_Renamed)
		End If
	End Sub

	<Fact>
	Public Sub PauseHoldsTheRunAndCancelEndsItAfterTheCurrentFile()
		For Each Name As String In {"a", "b", "c", "d"}
			Folder.Write("In/" & Name & ".bin", Png)
		Next
		AddHandler Answerer.StatusDialogSeen, AddressOf PauseAndCancel

		StartProcessing()

		' Only one of the four files is copied, so the cancel stopped the run after the current
		' file. The second Pause click is expected to resume, bringing the title back to
		' "Processing...".
		Assert.Equal("Processing Paused.", PausedTitle)
		Assert.True(WasPaused)
		Assert.Equal("Processing...", Answerer.StatusDialog.Text)
		Assert.Equal(Color.Red, Answerer.StatusDialog.CancelButton_Renamed.ForeColor)
		Assert.True(Answerer.StatusDialog.CancelButton_Renamed.Font.Bold)
		Assert.Single(Restored())
	End Sub
End Class
