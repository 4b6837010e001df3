' Stand-in for the DirListBox of the VB6 compatibility library, which can't be had here: the
' folder Path with its parents above it and its subfolders below it. Double-clicking a listed
' folder opens it.
Namespace Microsoft.VisualBasic.Compatibility.VB6
	Public Class DirListBox
		Inherits ListBox

		Private m_Path As String
		' The full path of each listed folder, by its index in the list.
		Private m_Folders As New List(Of String)

		Public Sub New()
			Path = System.IO.Directory.GetCurrentDirectory()
		End Sub

		Public Property Path() As String
			Get
				Return m_Path
			End Get
			Set(ByVal Value As String)
				Dim Folder As New System.IO.DirectoryInfo(Value.Replace("\"c, System.IO.Path.DirectorySeparatorChar))
				If Not Folder.Exists Then Throw New System.IO.DirectoryNotFoundException("Path not found: " & Value)
				m_Path = Folder.FullName
				Refresh()
			End Set
		End Property

		Public Overrides Sub Refresh()
			m_Folders.Clear()
			Dim Parent As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(m_Path)
			Do While Parent IsNot Nothing
				m_Folders.Insert(0, Parent.FullName)
				Parent = Parent.Parent
			Loop
			Dim Depth As Integer = m_Folders.Count
			Dim SubFolders() As String = System.IO.Directory.GetDirectories(m_Path)
			Array.Sort(SubFolders)
			m_Folders.AddRange(SubFolders)

			BeginUpdate()
			Items.Clear()
			For Index As Integer = 0 To m_Folders.Count - 1
				Dim Name As String = System.IO.Path.GetFileName(m_Folders(Index).TrimEnd(System.IO.Path.DirectorySeparatorChar))
				If Name = "" Then Name = m_Folders(Index)
				Items.Add(New String(" "c, 2 * Math.Min(Index, Depth)) & Name)
			Next
			SelectedIndex = Depth - 1
			EndUpdate()
			MyBase.Refresh()
		End Sub

		Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
			MyBase.OnDoubleClick(e)
			If SelectedIndex >= 0 Then Path = m_Folders(SelectedIndex)
		End Sub
	End Class
End Namespace
