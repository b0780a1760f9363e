' Links client IPs to reserved Pokemon data and stores uploaded Pokemon. The constructor derives
' three folders from one root. One holds request files named by IP, and two hold Pokemon info
' files. ReturnPokemonFile reads the requested ID from an IP's request file and searches both info
' folders for a matching ID. CheckIP and DeleteReservation test for and remove that request file.
' Uploads are stored through PokemonHandler only when their ID is new.
Imports System.IO

Namespace GDS.HyperInteract
    Public Class HyperInteract
        ''' <summary>
        ''' Reads a four-line info file in fixed order: name, ID, path, IP; a shorter file leaves
        ''' the later properties as Nothing.
        ''' </summary>
        Private Structure PokemonInformation
            Property Name As String
            Property ID As String
            Property Path As String
            Property IP As String

            Public Sub New(ByVal file As String)
                Using SR As New StreamReader(file)
                    Me.Name = SR.ReadLine
                    Me.ID = SR.ReadLine
                    Me.Path = SR.ReadLine
                    Me.IP = SR.ReadLine
                End Using
            End Sub
        End Structure

        Property RequestPath As String
        Property DataText As String
        Property CustomText As String

        Public Sub New(ByVal InitialPath As String)
            Me.RequestPath = Path.Combine(InitialPath, "UserRequests")
            Me.DataText = Path.Combine(InitialPath, "TextFiles")
            Me.CustomText = Path.Combine(InitialPath, "CustomTextFiles")
        End Sub

        Public Function CheckIP(IP As String) As Boolean

            For Each CheckFile As String In Directory.GetFiles(RequestPath, "*.txt")
                ' The file name minus ".txt" must equal the IP exactly.
                If Path.GetFileNameWithoutExtension(CheckFile) = IP Then
                    Return True
                End If
            Next

            Return False

        End Function


        Public Function ReturnPokemonFile(IP As String) As String

            Dim PokemonID As String = String.Empty

            Dim ReadPath As String = Path.Combine(RequestPath, String.Format("{0}.txt", IP))

            ' Only the first line is read, as the Pokemon ID; a missing request file throws here,
            ' so check with CheckIP first.
            Using SR As New StreamReader(ReadPath)
                PokemonID = SR.ReadLine
            End Using


            Dim CheckFiles As New List(Of String)

            ' Every file in both folders is parsed, and DataText comes first, so on a duplicate ID
            ' its entry wins.
            CheckFiles.AddRange(Directory.GetFiles(Me.DataText))
            CheckFiles.AddRange(Directory.GetFiles(Me.CustomText))

            For Each File As String In CheckFiles
                Dim CheckPokemon As New PokemonInformation(File)
                If CheckPokemon.ID = PokemonID Then
                    Return CheckPokemon.Path
                End If
            Next

            ' Empty string when no info file matches the ID.
            Return String.Empty

        End Function

        Public Sub CreatePokemonDataFromUploaded(ByVal data As Byte(), ByVal IP As String)

            Dim SearchHandler As New SearchEngine.SearchHandler
            Dim PHandler As New Pokemon.PokemonHandler(SearchHandler)

            Dim NewPokemon As DLL.PokemonData

            NewPokemon.ID = PHandler.CalculateID(data)
            NewPokemon.IP = IP
            NewPokemon.PokemonData = data

            With New PokeHack.Pokemon(data)
                ' A nicknamed Pokemon is stored as species and nickname joined by an underscore,
                ' e.g. "Pikachu_Sparky".
                NewPokemon.PokemonName = If(.IsNicknamed, String.Format("{0}_{1}", .Name, .Nickname), .Name)
            End With

            ' An upload whose ID already exists is skipped without error.
            If PHandler.CheckForExistingPokemon(NewPokemon.ID) = False Then
                PHandler.CreateNewPokemon(NewPokemon)
            End If

        End Sub

        Public Sub DeleteReservation(ByVal IP As String)
            Dim PathToReservedFile As String = Path.Combine(RequestPath, String.Format("{0}.txt", IP))
            If File.Exists(PathToReservedFile) = True Then
                File.Delete(PathToReservedFile)
            Else
                ' A missing reservation raises an exception whose origin records the IP.
                Dim Err As New GDSException.GlobalDistributionException(Environment.StackTrace)
                Err.Origin = "HyperInteract.HyperInteract.DeleteReservation(" & IP & ")"
                Throw Err
            End If
        End Sub

    End Class
End Namespace
