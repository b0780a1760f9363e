Imports System.Text

Namespace GDS.Pokemon
	Public Class RandomStringMaker
		Private ListChars As New List(Of String)(New String() {"a", "b", "c", "d", "e", "f", "g", "h", "i", "j", "k", "l", _
		"m", "n", "o", "p", "q", "r", "s", "t", "u", "v", "w", "x", _
		"y", "z", "A", "B", "C", "D", "E", "F", "G", "H", "I", "J", _
		"K", "L", "M", "N", "O", "P", "Q", "R", "S", "T", "U", "V", _
		"W", "X", "Y", "Z", "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"})

		Private History As New List(Of String)

		Public Sub New()

		End Sub
		''' <summary>
		''' A length of zero or less returns an empty string and adds nothing to History.
		''' </summary>
		Public Function GenerateString(ByVal length As Integer) As String
			Dim Rnd As New Random()
			Dim sb As New StringBuilder()
			If length > 0 Then
				sb.Append(ListChars(Rnd.Next(0, ListChars.Count)))

				' Each pass draws a new string of exactly length characters. The loop repeats
				' only while the result matches one this instance has already returned.
				While History.Contains(sb.ToString()) OrElse sb.Length < length
					sb.Clear()
					For i As Integer = 1 To length
						sb.Append(ListChars(Rnd.Next(0, ListChars.Count)))
					Next
				End While

				History.Add(sb.ToString())
				Return sb.ToString()
			End If

			Return String.Empty
		End Function

	End Class
End Namespace
