' Stores uploaded Pokemon records on disk and computes content IDs for them. CreateNewPokemon asks
' the shared SearchHandler whether the ID is already known. It decrypts the payload if PokeHack
' reports it encrypted, writes a five-line text record and the raw .pkm file into the handler's
' custom folders, then refreshes the handler's list so later lookups see the upload. Every path
' built here passes through CombineWithinFolder, and the CalculateID overloads turn an MD5 hash
' into the lowercase hex string used as an ID.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports GlobalDistributionServer.GDS.SearchEngine

Namespace GDS.Pokemon
	Public Class PokemonHandler
		Private Searcher As SearchHandler

		Public Sub New(ByRef SearchEngine As SearchHandler)
			Searcher = SearchEngine
		End Sub

		Public Function CreateNewPokemon(ByVal information As DLL.PokemonData) As Boolean
			If CheckForExistingPokemon(information.ID) = False Then
				' The file name is a random five-character prefix plus the supplied Pokemon name,
				' e.g. "aB3x9_Pikachu.pkm"; because the name comes from the request,
				' CombineWithinFolder throws if the result resolves outside UploadedFiles.
				Dim Location As String = CombineWithinFolder(Searcher.CustomPokemonFiles, String.Format("{0}_{1}.pkm", New RandomStringMaker().GenerateString(5), information.PokemonName))
				Dim TextLocation As String = CombineWithinFolder(Searcher.CustomTextFiles, String.Format("{0}.txt", information.ID))
				' Decrypting before the text record is written means the internal name on its last
				' line is read from plain data, and the .pkm file on disk holds the decrypted
				' bytes.
				information.PokemonData = CheckForEncryption(information.PokemonData)

				Using st As New StreamWriter(TextLocation)
					st.WriteLine(information.PokemonName.ToLower())
					st.WriteLine(information.ID)
					st.WriteLine(Location)
					st.WriteLine(information.IP)
					st.WriteLine(New PokeHack.Pokemon(information.PokemonData).Name)
				End Using
				
				File.WriteAllBytes(Location, information.PokemonData)
				' Without this refresh the new text file would not be in the search list, so
				' CheckForExistingPokemon would still report the ID as free.
				Searcher.Refresh()
				Return True
			Else
				Return False
			End If
		End Function

		Public Sub CreateNewTextFile(ByVal location As String, ByVal information As DLL.PokemonData)
			' Writes the same five-line layout as CreateNewPokemon, but into the stock TextFiles
			' folder and with the caller's .pkm path; it does no existence check and no refresh.
			Using st As New StreamWriter(CombineWithinFolder(Searcher.TextFiles, String.Format("{0}.txt", information.ID)))
				st.WriteLine(information.PokemonName.ToLower())
				st.WriteLine(information.ID)
				st.WriteLine(location)
				st.WriteLine(information.IP)
				st.WriteLine(New PokeHack.Pokemon(information.PokemonData).Name)
			End Using
		End Sub

		Public Function CheckForExistingPokemon(ByVal ID As String) As Boolean
			Return Searcher.CheckForExistingPokemon(ID)
		End Function

		Private Function CombineWithinFolder(ByVal baseFolder As String, ByVal fileName As String) As String
			Dim combined As String = Path.Combine(baseFolder, fileName)
			Dim fullBase As String = Path.GetFullPath(baseFolder)
			If Not fullBase.EndsWith(Path.DirectorySeparatorChar.ToString()) Then fullBase &= Path.DirectorySeparatorChar
			' Comparing the fully resolved path with the resolved base plus a trailing separator
			' makes names such as "..\x" fail, and so does a sibling folder like "UploadedFilesX";
			' the comparison ignores case.
			If Not Path.GetFullPath(combined).StartsWith(fullBase, StringComparison.OrdinalIgnoreCase) Then
				Dim exception As New GDSException.GlobalDistributionException(Environment.StackTrace)
				exception.Origin = String.Format("Pokemon.PokemonHandler. The file name '{0}' is not within '{1}'", fileName, baseFolder)
				Throw exception
			End If
			Return combined
		End Function

		Private Function CheckForEncryption(ByVal data As Byte()) As Byte()

			If PokeHack.PokeHack.IsEncrypted(New PokeHack.Pokemon(data)) = True Then
				Return PokeHack.PokeHack.Decrypt(data).GetRawData()
			End If
			Return data
		End Function

		Public Function CalculateID(ByVal filepath As String) As String
			Using stream As New FileStream(filepath, FileMode.Open, FileAccess.Read)
				Using md5 As New MD5CryptoServiceProvider()
					Dim hash As Byte() = md5.ComputeHash(stream)
					Return ByteArrayToString(hash)
				End Using
			End Using
		End Function

		''' <summary>
		''' Hashes from the stream's current position to its end and leaves the stream open for the
		''' caller.
		''' </summary>
		Public Function CalculateID(ByVal stream As Stream) As String
			Using md5 As New MD5CryptoServiceProvider()
				Dim hash As Byte() = md5.ComputeHash(stream)
				Return ByteArrayToString(hash)
			End Using
		End Function

		Public Function CalculateID(ByVal bytes() As Byte) As String
			Using md5 As New MD5CryptoServiceProvider()
				Dim hash As Byte() = md5.ComputeHash(bytes)
				Return ByteArrayToString(hash)
			End Using
		End Function


		''' <summary>
		''' Each byte becomes two hex digits, so a 16-byte MD5 hash yields 32 characters; e.g. byte
		''' 10 becomes "0A", then "0a" after ToLower.
		''' </summary>
		Private Function ByteArrayToString(ByVal arrInput As Byte()) As String
			Dim sb As New StringBuilder(arrInput.Length * 2)

			For i As Integer = 0 To arrInput.Length - 1
				sb.Append(arrInput(i).ToString("X2"))
			Next i

			Return sb.ToString().ToLower()
		End Function
	End Class
End Namespace
