' Decodes a Pokemon from a file or a byte array into a DLL.Information record. Both constructors
' load PokeHack's data files and then call PopulateInformation. That method parses the bytes once
' with PokeHack.Pokemon and copies name, trainer, experience, flags, moves and the IV, EV and stat
' groups into the record, which ReturnPokemonStructure hands out. A missing file path raises a
' GlobalDistributionException instead of reading.
Namespace GDS.Pokemon
	Public Class PokemonReader
		''' <summary>
		''' Raw Pokemon bytes, kept exactly as given; unlike PokemonHandler, nothing here decrypts
		''' them first.
		''' </summary>
		Private PokemonData As Byte()
		Private PokemonStructure As DLL.Information

		Public Sub New(ByVal filepath As String)
			PokeHack.Pokemon.LoadDataFiles()
			If IO.File.Exists(filepath) = True Then
				PokemonData = IO.File.ReadAllBytes(filepath)
				PopulateInformation()
			Else
				Dim exception As New GDSException.GlobalDistributionException(Environment.StackTrace)
				exception.Origin = String.Format("Pokemon.PokemonReader.New(). The file '{0}' doesn't exist", filepath)
				Throw exception
			End If
		End Sub

		''' <summary>
		''' Initalizes a new instance of PokemonReader
		''' </summary>
		''' <param name="data">The Pokemon file</param>
		Public Sub New(ByVal data As Byte())
			PokeHack.Pokemon.LoadDataFiles()
			PokemonData = data
			PopulateInformation()
		End Sub

		''' <summary>
		''' Can only be used after initialzing a new instance of this object
		''' </summary>
		Public Function ReturnPokemonStructure() As DLL.Information
			' Returns the record filled during construction; each reader parses its data only
			' once.
			Return PokemonStructure
		End Function


		Private Sub PopulateInformation()
			Dim _Pokemon As New PokeHack.Pokemon(PokemonData)
			Dim pkmIV As New DLL.Information.IV()
			Dim pkmEV As New DLL.Information.EV()
			Dim pkmStats As New DLL.Information.Stats()


			PokemonStructure.Name = _Pokemon.Name
			PokemonStructure.Gender = _Pokemon.Gender.ToString()
			PokemonStructure.Nature = _Pokemon.Nature.ToString()
			PokemonStructure.Origin = _Pokemon.Origin.ToString()
			PokemonStructure.OTName = _Pokemon.OTName

			' A Pokemon without a nickname gets an empty string rather than whatever Nickname
			' holds, so callers can test for String.Empty.
			PokemonStructure.NickName = If(_Pokemon.IsNicknamed = True, _Pokemon.Nickname, String.Empty)

			PokemonStructure.DexNumber = _Pokemon.Species
			PokemonStructure.OTID = _Pokemon.OriginalTrainer
			PokemonStructure.SID = _Pokemon.SecretID
			PokemonStructure.Exp = _Pokemon.Experience
			PokemonStructure.Level = _Pokemon.Level
			PokemonStructure.Shiny = _Pokemon.IsShiny
			PokemonStructure.FateFulEncounter = _Pokemon.IsFatefulEncounter
			PokemonStructure.IsEgg = _Pokemon.IsEgg


			PokemonStructure.Moves = _Pokemon.Moves

			' IV, EV and stat values are all stored as strings in three sub-records, which are
			' attached to PokemonStructure only after all six fields of each are set.
			pkmIV.Attack = _Pokemon.AttIV.ToString()
			pkmIV.Defense = _Pokemon.DefIV.ToString()
			pkmIV.HP = _Pokemon.HPIV.ToString()
			pkmIV.Sp_Atk = _Pokemon.SPAttIV.ToString()
			pkmIV.Sp_Def = _Pokemon.SPDefIV.ToString()
			pkmIV.Speed = _Pokemon.SpeIV.ToString()


			pkmEV.Attack = _Pokemon.AttEV.ToString()
			pkmEV.Defense = _Pokemon.DefEV.ToString()
			pkmEV.HP = _Pokemon.HPEV.ToString()
			pkmEV.Sp_Atk = _Pokemon.SPAttEV.ToString()
			pkmEV.Sp_Def = _Pokemon.SPDefEV.ToString()
			pkmEV.Speed = _Pokemon.SpeEV.ToString()

			pkmStats.Attack = _Pokemon.Attack.ToString()
			pkmStats.Defense = _Pokemon.Defense.ToString()
			pkmStats.HP = _Pokemon.HP.ToString()
			pkmStats.Sp_Atk = _Pokemon.SpecialAttack.ToString()
			pkmStats.Sp_Def = _Pokemon.SpecialDefense.ToString()
			pkmStats.Speed = _Pokemon.Speed.ToString()

			PokemonStructure.PkmIV = pkmIV
			PokemonStructure.PkmEV = pkmEV
			PokemonStructure.PkmStats = pkmStats

		End Sub
	End Class
End Namespace
