' What each test of frmMain's jobs stands on: a folder of its own, a frmMain that is made and never
' shown, so its licence check doesn't run, and an answerer for the boxes that the jobs open.
Public MustInherit Class FormTest
	Implements IDisposable

	Friend ReadOnly Folder As New TestFolder
	Friend ReadOnly Form As New frmMain
	Friend ReadOnly Answerer As New BoxAnswerer

	Public Sub Dispose() Implements IDisposable.Dispose
		Answerer.Dispose()
		Form.Dispose()
		Folder.Dispose()
	End Sub
End Class
