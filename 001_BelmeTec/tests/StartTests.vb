' The program's start, run in this process as My.Application runs it.
Public Class StartTests
	<Fact>
	Public Sub SaysThatItsLicensingHasExpiredAndExits()
		Using Answerer As New BoxAnswerer
			Global.BelmeTec.My.MyProject.Application.Run(New String() {})

			Assert.Equal(1, Answerer.Boxes)
		End Using
		Assert.All(Application.OpenForms.OfType(Of frmMain)(), Sub(Form) Assert.True(Form.IsDisposed))
		' Takes the quit message that Application.Exit leaves behind, so the next test's boxes stay open.
		Application.DoEvents()
	End Sub
End Class
