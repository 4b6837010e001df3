' Answers the boxes that a job opens, as a user would: a timer on the test's thread finds each
' modal box, types the next answer's text into its text box, if it has one, and closes it with the
' answer's result (OK once no answer is left). It also hands on the status dialog of a run.
Friend Class BoxAnswerer
	Implements IDisposable

	Private ReadOnly Clock As New Timer With {.Interval = 1}
	Private ReadOnly Poster As New Control
	Private ReadOnly Answers As New Queue(Of KeyValuePair(Of DialogResult, String))
	Public Boxes As Integer
	Public StatusDialog As frmStatusDialog
	Public Event StatusDialogSeen(ByVal Dialog As frmStatusDialog)

	Public Sub New()
		AddHandler Clock.Tick, AddressOf Clock_Tick
		Clock.Start()
	End Sub

	' Looks at the open forms at the next message that the test's thread takes, tick or not, so a
	' form that a job shows before it first takes messages is seen even when the job ends before
	' the clock's next tick.
	Public Sub LookAtTheNextMessage()
		Poster.CreateControl()
		Poster.BeginInvoke(New EventHandler(AddressOf Clock_Tick), Poster, EventArgs.Empty)
	End Sub

	Public Sub Answer(ByVal Result As DialogResult, Optional ByVal Text As String = Nothing)
		Answers.Enqueue(New KeyValuePair(Of DialogResult, String)(Result, Text))
	End Sub

	Private Sub Clock_Tick(ByVal sender As Object, ByVal e As EventArgs)
		For Each Box As Form In Application.OpenForms.Cast(Of Form).ToArray()
			If TypeOf Box Is frmStatusDialog Then
				StatusDialog = Box
				RaiseEvent StatusDialogSeen(StatusDialog)
			ElseIf Box.Modal Then
				Dim Reply As New KeyValuePair(Of DialogResult, String)(DialogResult.OK, Nothing)
				If Answers.Count > 0 Then Reply = Answers.Dequeue()
				For Each Field As TextBox In Box.Controls.OfType(Of TextBox)()
					Field.Text = Reply.Value
				Next
				Boxes += 1
				Box.DialogResult = Reply.Key
			End If
		Next
	End Sub

	' Clicks a link or button of a form as a user would.
	Public Shared Sub Click(ByVal Target As Control)
		Target.GetType().GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Target, New Object() {EventArgs.Empty})
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		Clock.Dispose()
		Poster.Dispose()
	End Sub
End Class
