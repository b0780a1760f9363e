' Reads one five-line Pokemon text record in the order PokemonHandler writes it: lowercased name,
' ID, .pkm path, uploader IP and internal species name. The constructor reads every line at once
' and closes the file. The values are then exposed through read-only properties or copied into a
' PokemonInformation structure.
Imports GlobalDistributionServer.GDS.GDSException
Imports System.IO
Namespace GDS.Pokemon
	Public Class PokemonTextReader
		Public ReadOnly Property Name() As String
			Get
				Return _Name
			End Get
		End Property
		Private _Name As String

		Public ReadOnly Property ID() As String
			Get
				Return _ID
			End Get
		End Property
		Private _ID As String

		Public ReadOnly Property Path() As String
			Get
				Return _Path
			End Get
		End Property

		Private _Path As String

		Public ReadOnly Property UploaderIP() As String
			Get
				Return _IP
			End Get
		End Property
		Private _IP As String

		Public ReadOnly Property InternalName() As String
			Get
				Return _IName
			End Get
		End Property
		Private _IName As String

		''' <summary>
		''' A file with fewer than five lines leaves the remaining fields as Nothing, since ReadLine
		''' returns Nothing at end of stream; a missing file throws GlobalDistributionException
		''' without naming the path.
		''' </summary>
		Public Sub New(ByVal file As String)
			If IO.File.Exists(file) Then
				Using SR As New StreamReader(file)
					_Name = SR.ReadLine()
					_ID = SR.ReadLine()
					_Path = SR.ReadLine()
					_IP = SR.ReadLine()
					_IName = SR.ReadLine()
				End Using
			Else
				Dim exception As New GlobalDistributionException(Environment.StackTrace)
				exception.Origin = "Pokemon.PokemonTextReader.New()"
				Throw exception
			End If
		End Sub

		''' <summary>
		''' Builds a fresh structure on each call, so changes made to it do not affect this reader.
		''' </summary>
		Public Function ReturnPokemonData() As PokemonInformation
			Dim pkmInfo As New PokemonInformation()
			pkmInfo.Name = Name
			pkmInfo.ID = ID
			pkmInfo.Path = Path
			pkmInfo.IP = UploaderIP
			pkmInfo.IName = InternalName
			Return pkmInfo
		End Function

		''' <summary>
		''' Settable counterpart of the reader's fields, with the uploader IP and internal name
		''' exposed as IP and IName.
		''' </summary>
		Public Structure PokemonInformation
			Public Property Name() As String
				Get
					Return _Name
				End Get
				Set(ByVal value As String)
					_Name = value
				End Set
			End Property
			Private _Name As String
			Public Property ID() As String
				Get
					Return _ID
				End Get
				Set(ByVal value As String)
					_ID = value
				End Set
			End Property
			Private _ID As String
			Public Property Path() As String
				Get
					Return _Path
				End Get
				Set(ByVal value As String)
					_Path = value
				End Set
			End Property
			Private _Path As String
			Public Property IP() As String
				Get
					Return _IP
				End Get
				Set(ByVal value As String)
					_IP = value
				End Set
			End Property
			Private _IP As String
			Public Property IName() As String
				Get
					Return _IName
				End Get
				Set(ByVal value As String)
					_IName = value
				End Set
			End Property
			Private _IName As String

		End Structure

	End Class
End Namespace
