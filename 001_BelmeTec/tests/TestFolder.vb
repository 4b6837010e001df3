' A folder of the test's own under the temporary folder, deleted with everything in it afterwards.
Friend Class TestFolder
	Implements IDisposable

	Public ReadOnly Path As String = IO.Path.Combine(IO.Path.GetTempPath(), "BelmeTec.Tests." & Guid.NewGuid().ToString("N"))

	Public Sub New()
		IO.Directory.CreateDirectory(Path)
	End Sub

	' Writes each character of Content as one byte, creating the folders on the way.
	Public Function Write(ByVal Name As String, ByVal Content As String) As String
		Dim File As String = IO.Path.Combine(Path, Name)
		IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(File))
		IO.File.WriteAllBytes(File, Content.Select(Function(C) CByte(AscW(C))).ToArray())
		Return File
	End Function

	Public Function Read(ByVal Name As String) As String
		Return New String(IO.File.ReadAllBytes(IO.Path.Combine(Path, Name)).Select(Function(B) ChrW(B)).ToArray())
	End Function

	Public Sub Dispose() Implements IDisposable.Dispose
		IO.Directory.Delete(Path, True)
	End Sub
End Class
