' Stand-in for the DriveListBox of the VB6 compatibility library, which can't be had here: a
' drop-down list of this machine's drives. Drive is the chosen drive's root.
Namespace Microsoft.VisualBasic.Compatibility.VB6
	Public Class DriveListBox
		Inherits ComboBox

		Public Sub New()
			DropDownStyle = ComboBoxStyle.DropDownList
			Dim CurrentFolder As String = System.IO.Directory.GetCurrentDirectory()
			Dim CurrentDrive As String = ""
			For Each Info As System.IO.DriveInfo In System.IO.DriveInfo.GetDrives()
				Items.Add(Info.Name)
				' The drive of the current folder is the longest root that the folder starts with.
				If CurrentFolder.StartsWith(Info.Name) AndAlso Info.Name.Length > CurrentDrive.Length Then CurrentDrive = Info.Name
			Next
			If CurrentDrive <> "" Then Drive = CurrentDrive
		End Sub

		Public Property Drive() As String
			Get
				Return CStr(SelectedItem)
			End Get
			Set(ByVal Value As String)
				If Not Items.Contains(Value) Then Throw New System.IO.DriveNotFoundException("Drive " & Value & " is not available.")
				SelectedItem = Value
			End Set
		End Property
	End Class
End Namespace
