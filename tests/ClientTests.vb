Imports System.IO
Imports Xunit

''' <summary>
''' The jobs that trading clients do on port 666.
''' </summary>
Public Class ClientTests
    <Fact>
    Public Sub Ping_IsAnsweredFive()
        ' Each test connects from its own loopback address, because the server keys its clients by
        ' IP alone.
        Using Client = Connect("127.0.0.2")
            Dim Reply As DLL.MessageStructure = Ask(Client, New DLL.MessageStructure With {.Message = "0"})
            Assert.Equal("5", Reply.Message)
        End Using
        ' The shared log keeps every GeneralLog line since the server started, so this passes
        ' whichever test runs first.
        Assert.True(LogHas("Waiting for connection."))
    End Sub

    <Fact>
    Public Sub Upload_StoresOnceAndDecrypts()
        Using Client = Connect("127.0.0.3")
            ' Reply "2" means a new upload was stored. The same bytes again give "3", since the ID
            ' comes from the data.
            Assert.Equal("2", Upload(Client, "pikachu.pkm"))
            Assert.Equal("3", Upload(Client, "pikachu.pkm"))
            ' The encrypted file's bytes differ from the plain file's bytes, so its ID differs and
            ' it counts as new.
            Assert.Equal("2", Upload(Client, "pikachu_encrypted.pkm"))
        End Using
        ' The record is named after the encrypted bytes' ID. The file it points to holds the
        ' decrypted form, equal to the plain pikachu.pkm.
        Dim Record As New GDS.Pokemon.PokemonTextReader(Path.Combine(Folder, "CustomTextFiles", IDOf(PkmFile("pikachu_encrypted.pkm")) & ".txt"))
        Assert.Equal("127.0.0.3", Record.UploaderIP)
        Assert.Equal(PkmFile("pikachu.pkm"), File.ReadAllBytes(Record.Path))
        ' A prefix drawn twice is drawn again at the same length.
        Dim Prefixes As New GDS.Pokemon.RandomStringMaker()
        ' Each of the 300 draws must keep length 2, including any draw made again after a repeat.
        For i As Integer = 1 To 300
            Assert.Equal(2, Prefixes.GenerateString(2).Length)
        Next
    End Sub

    <Fact>
    Public Sub Search_ListsAndFiltersByName()
        ' A list entry starts with the lowercase upload name and the ID, each followed by "|", and
        ' ends with the species name.
        Dim Entry As String = String.Format("mewtwo|{0}|", IDOf(PkmFile("mewtwo.pkm")))
        Using Client = Connect("127.0.0.4")
            Upload(Client, "mewtwo.pkm")
            Dim All As DLL.SearchResults = Ask(Client, New DLL.RequestData With {.Search = False})
            Assert.Contains(All.Results, Function(r) r.StartsWith(Entry) AndAlso r.EndsWith("|Mewtwo"))
            ' The name search ignores case: "EWT" finds mewtwo.
            Dim Found As DLL.SearchResults = Ask(Client, New DLL.RequestData With {.Search = True, .Name = "EWT"})
            Assert.True(Found.Search)
            Assert.Contains(Found.Results, Function(r) r.StartsWith(Entry))
            ' A name that matches nothing gives an empty Results list.
            Dim None As DLL.SearchResults = Ask(Client, New DLL.RequestData With {.Search = True, .Name = "nothing"})
            Assert.Empty(None.Results)
        End Using
    End Sub

    <Fact>
    Public Sub Reservation_IsRefusedUnlessOverwritten()
        Using Client = Connect("127.0.0.5")
            ' Reply "0" grants a reservation. A second one from the same IP is refused with "1"
            ' unless Overwrite is set.
            Dim Reply As DLL.MessageStructure = Ask(Client, New DLL.ReservePokemon With {.ID = "first"})
            Assert.Equal("0", Reply.Message)
            Reply = Ask(Client, New DLL.ReservePokemon With {.ID = "second"})
            Assert.Equal("1", Reply.Message)
            Reply = Ask(Client, New DLL.ReservePokemon With {.ID = "third", .Overwrite = True})
            Assert.Equal("0", Reply.Message)
        End Using
        ' Reservations are kept as one file per IP under UserRequests, holding the reserved ID.
        ' After an overwrite, only the last ID remains.
        Assert.Equal("third", File.ReadAllText(Path.Combine(Folder, "UserRequests", "127.0.0.5.txt")).Trim())
    End Sub

    <Fact>
    Public Sub Information_DescribesTheStoredFile()
        ' The ID is computed from the file before upload, so it matches the one the server stores
        ' it under.
        Dim ID As String = IDOf(PkmFile("mewtwo.pkm"))
        Using Client = Connect("127.0.0.6")
            Upload(Client, "mewtwo.pkm")
            Dim Info As DLL.Information = Ask(Client, New DLL.RequestPokemonInformation With {.ID = ID})
            Assert.Equal("Mewtwo", Info.Name)
            Assert.Equal("Clone", Info.NickName)
            ' Pokemon reads Level only from the party part, so mewtwo.pkm must be the longer party
            ' form; a box file would read 0.
            Assert.Equal(70, Info.Level)
            Assert.Equal({"31", "31", "31"}, {Info.PkmIV.HP, Info.PkmIV.Speed, Info.PkmIV.Sp_Def})
            Assert.Equal(ID, Info.InternalID)
        End Using
    End Sub

    <Fact>
    Public Sub Chat_GoesToAllOrToTheWhisperedClient()
        Using A = Connect("127.0.0.7"), B = Connect("127.0.0.8")
            ' A broadcast reaches only the IPs already in the client list, so the test waits until
            ' B is registered.
            Assert.True(WaitFor(Function() Instance.ReturnClients().Contains("127.0.0.8")))
            ' A broadcast goes to the sender as well, so A reads its own message back.
            Dim ToAll As DLL.ChatMessage = Ask(A, New DLL.ChatMessage With {.Name = "A", .Message = "hello", .Recipient = ""})
            Assert.Equal("hello", ToAll.Message)
            Assert.Equal("hello", CType(Receive(B), DLL.ChatMessage).Message)

            Send(A, New DLL.ChatMessage With {.Name = "A", .Message = "psst", .Recipient = "127.0.0.8"})
            Assert.Equal("psst", CType(Receive(B), DLL.ChatMessage).Message)
            ' The whisper did not come back to its sender: the next thing A reads is its ping's answer.
            Assert.IsType(Of DLL.MessageStructure)(Ask(A, New DLL.MessageStructure With {.Message = "0"}))
        End Using
    End Sub

    <Fact>
    Public Sub Clients_AreListedWhileConnected()
        Using C = Connect("127.0.0.9")
            Using D = Connect("127.0.0.10")
                Assert.True(WaitFor(Function() Instance.ReturnClients().Contains("127.0.0.9") AndAlso Instance.ReturnClients().Contains("127.0.0.10")))
            End Using
            ' Closing D leaves a readable socket with nothing to read, so ReadClient drops D and
            ' logs the disconnect while C stays listed.
            Assert.True(WaitFor(Function() Not Instance.ReturnClients().Contains("127.0.0.10")))
            Assert.Contains("127.0.0.9", Instance.ReturnClients())
        End Using
        Assert.True(LogHas("127.0.0.10 has disconnected."))
    End Sub

    <Fact>
    Public Sub ErringClient_IsLoggedAndDropped()
        Using Client = Connect("127.0.0.11")
            ' An upload whose name would leave UploadedFiles.
            Send(Client, New DLL.PokemonData With {.PokemonName = "/../../escaped", .ID = "escaped", .PokemonData = PkmFile("pikachu.pkm")})
            ' A read of 0 bytes means the server closed the connection: a throwing handler makes
            ' ReadClient raise ClientError and close the client.
            Assert.Equal(0, Client.GetStream().Read(New Byte(0) {}, 0, 1))
        End Using
        ' The log line carries the client's IP and the exception's own text.
        Assert.True(LogHas("IP 127.0.0.11 has errored out"))
        Assert.True(LogHas("is not within"))
        Assert.False(Instance.ReturnClients().Contains("127.0.0.11"))
        Assert.False(File.Exists(Path.Combine(Folder, "CustomTextFiles", "escaped.txt")))

        Using Client = Connect("127.0.0.11")
            ' An information request for an unknown ID also drops the client, and the same IP can
            ' connect again after being dropped.
            Send(Client, New DLL.RequestPokemonInformation With {.ID = "no such ID"})
            Assert.Equal(0, Client.GetStream().Read(New Byte(0) {}, 0, 1))
        End Using
        ' The server goes on.
        Using Client = Connect("127.0.0.12")
            Dim Reply As DLL.MessageStructure = Ask(Client, New DLL.MessageStructure With {.Message = "0"})
            Assert.Equal("5", Reply.Message)
        End Using
    End Sub
End Class
