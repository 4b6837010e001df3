' Stand-in for the Format and FontChangeBold functions of the VB6 compatibility library, which
' can't be had here.
Namespace Microsoft.VisualBasic.Compatibility.VB6
	Public Module Functions
		Public Function Format(ByVal Expression As Object, Optional ByVal Style As String = "") As String
			Return Strings.Format(Expression, Style)
		End Function

		Public Function FontChangeBold(ByVal CurrentFont As Font, ByVal Bold As Boolean) As Font
			Dim Style As FontStyle = CurrentFont.Style And Not FontStyle.Bold
			If Bold Then Style = Style Or FontStyle.Bold
			Return New Font(CurrentFont, Style)
		End Function
	End Module
End Namespace
