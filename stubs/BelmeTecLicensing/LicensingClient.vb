' Stand-in for the maker's BelmeTecLicensing library, which can't be had here. It always refuses:
' there are no evaluation days, the application is never registered, and the license dialog
' registers nothing, so the program says that its licensing has expired and exits.
Namespace BelmeTecLicensing
	Public Class LicensingClient

		Public Sub New(ByVal appName As String, ByVal evalDays As Integer, ByVal flag As Boolean)
		End Sub

		Public ReadOnly Property IsEvalLicense() As Boolean
			Get
				Return False
			End Get
		End Property

		Public ReadOnly Property EvalDaysRemaining() As Integer
			Get
				Return 0
			End Get
		End Property

		Public ReadOnly Property IsRegistered() As Boolean
			Get
				Return False
			End Get
		End Property

		Public Sub ShowLicenseDialog()
		End Sub

		Public Sub Dispose()
		End Sub
	End Class
End Namespace
