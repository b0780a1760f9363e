' Keeps an in-memory list of Pokemon text-record files and answers lookups against it. The four
' folders are derived from the executing assembly's directory. The constructor creates the two
' custom upload folders if needed, requires the two stock folders to exist, then fills the list
' with custom records first. Every list operation except ReturnCount locks the list, so Refresh,
' which PokemonHandler calls after each upload, cannot clear it during a scan.
Imports GDSException = GlobalDistributionServer.GDS.GDSException
Imports PokemonTextReader = GlobalDistributionServer.GDS.Pokemon.PokemonTextReader
Imports System.IO
Namespace GDS.SearchEngine
	Public Class SearchHandler
		Public ReadOnly Property AssemblyPath() As String
			Get
				Return IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
			End Get
		End Property

		Public ReadOnly Property CustomTextFiles() As String
			Get
				Return Path.Combine(AssemblyPath, "CustomTextFiles")
			End Get

		End Property
		Public ReadOnly Property CustomPokemonFiles() As String
			Get
				Return Path.Combine(AssemblyPath, "UploadedFiles")
			End Get
		End Property
		Public ReadOnly Property TextFiles() As String
			Get
				Return Path.Combine(AssemblyPath, "TextFiles")
			End Get
		End Property
		Public ReadOnly Property PokemonFiles() As String
			Get
				Return Path.Combine(AssemblyPath, "PokemonFiles")
			End Get
		End Property

		Private BookList As New List(Of String)

		Public Sub New()
			If Directory.Exists(CustomPokemonFiles) = False Then Directory.CreateDirectory(CustomPokemonFiles)
			If Directory.Exists(CustomTextFiles) = False Then Directory.CreateDirectory(CustomTextFiles)


			' PokemonFiles is checked here although only the text folders are scanned, so a
			' missing stock folder of either kind stops construction.
			If Directory.Exists(TextFiles) = False OrElse Directory.Exists(PokemonFiles) = False Then
				Dim exception As New GDSException.GlobalDistributionException(Environment.StackTrace)
				exception.Origin = "SearchEngine.SearchHandler.New()"
				Throw exception
			End If

			BookList.AddRange(IO.Directory.GetFiles(CustomTextFiles, "*.txt"))
			BookList.AddRange(IO.Directory.GetFiles(TextFiles, "*.txt"))
		End Sub


		Public Function ReturnFilteredList(ByVal FilterName As String) As List(Of String)
			Dim Temp As New List(Of String)

			SyncLock BookList
				For Each F As String In BookList
					Dim T As New PokemonTextReader(F)
					' The match is a case-sensitive substring test against the stored name with
					' the filter trimmed. Names written lowercase by PokemonHandler match "pika"
					' but not "Pika", and an empty filter matches every record.
					If T.Name.Contains(FilterName.Trim()) = True Then
						' Each entry is pipe-separated as name|ID|IP|internal name; the .pkm path
						' is left out.
						Temp.Add(String.Format("{0}|{1}|{2}|{3}", T.Name, T.ID, T.UploaderIP, T.InternalName))
					End If
				Next
			End SyncLock
			Return Temp
		End Function

		Public Function ReturnUnfilteredList() As List(Of String)
			Dim Temp As New List(Of String)

			SyncLock BookList
				For Each F As String In BookList
					Dim T As New PokemonTextReader(F)
					Temp.Add(String.Format("{0}|{1}|{2}|{3}", T.Name, T.ID, T.UploaderIP, T.InternalName))
				Next
			End SyncLock
			Return Temp
		End Function

		''' <summary>
		''' Checks for an existing Pokemon within the database
		''' </summary>
		''' <param name="ID">The Pokemon's ID</param>
		''' <returns>Returns with True/False depending if a Pokemon ID already exists</returns>
		Public Function CheckForExistingPokemon(ByVal ID As String) As Boolean
			SyncLock BookList
				For Each Pkm As String In BookList
					' Compares the text file's name rather than its ID line, so it relies on
					' records being named after their ID, e.g. "abc123.txt" for ID "abc123".
					If Path.GetFileNameWithoutExtension(Pkm) = ID Then Return True
				Next
			End SyncLock
			Return False
		End Function

		''' <summary>
		''' Returns the path of the file
		''' </summary>
		''' <param name="ID">The Pokemon's ID</param>
		''' <returns>The Pokemon's Path if exists, else it'll return with String.Empty</returns>
		Public Function ReturnFilePath(ByVal ID As String) As String
			SyncLock BookList
				For Each Pkm As String In BookList
					' Opens each record in turn until its ID line matches, and returns the text
					' file's path, not the .pkm path stored inside it.
					If New PokemonTextReader(Pkm).ID = ID Then Return Pkm
				Next
			End SyncLock
			Return String.Empty
		End Function


		''' <summary>
		''' Refreshes the list of Pokemon
		''' </summary>
		Public Sub Refresh()
			SyncLock BookList
				BookList.Clear()
				BookList.AddRange(IO.Directory.GetFiles(CustomTextFiles, "*.txt"))
				BookList.AddRange(IO.Directory.GetFiles(TextFiles, "*.txt"))
			End SyncLock
		End Sub

		Public Function ReturnCount() As Integer
			Return BookList.Count
		End Function

	End Class
End Namespace
