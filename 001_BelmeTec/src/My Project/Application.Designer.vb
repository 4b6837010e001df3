Namespace My
	Partial Friend Class MyApplication
		Protected Overrides Sub OnCreateMainForm()
			Me.MainForm = Global.BelmeTec.frmMain.DefInstance
		End Sub
	End Class
End Namespace
