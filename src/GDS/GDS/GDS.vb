' Runs a TCP server on port 666 that accepts connections on a background thread and hands each one
' to ClientHandler, whose ClientMessage event drives ClientHandler_ClientMessage. That handler
' dispatches on the exact runtime type of the received object. Reservations go to
' ReservationHandler, which keeps one reservation per IP as a text file. Uploads go through
' PokemonHandler, searches and detail requests read from SearchHandler, and pings and chat are
' answered or passed on through ClientHandler. Replies go back to the sender's IP, mostly as a
' MessageStructure carrying a short code string, and every log line leaves through the GeneralLog
' event.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports GlobalDistributionServer.GDS.Client
Imports GlobalDistributionServer.GDS.Pokemon
Imports GlobalDistributionServer.GDS.SearchEngine
Imports DLL

Namespace GDS.GDS
Partial Public Class GDS
#Region "Variables"
    Private WithEvents ClientHandler As New ClientHandler
    Private WithEvents ReportHandler As New Reports.ReportHandler
    Private SearchHandler As New SearchHandler
    Private ReservationHandler As New ReservationHandler
    ''' <summary>
    ''' Marked as background so a thread blocked in AcceptTcpClient does not keep the process alive
    ''' after the main form closes.
    ''' </summary>
    Private AcceptingThread As Thread = New Thread(AddressOf ListeningThread) With {.IsBackground = True}
    Private IncomingClient As TcpClient
    ''' <summary>
    ''' Binds to every local interface on port 666; nothing listens until Start is called.
    ''' </summary>
    Private Listener As TcpListener = New TcpListener(IPAddress.Any, 666)
    ''' <summary>
    ''' RaiseEvent calls handlers synchronously on the raising thread, so messages logged from the
    ''' accepting thread reach subscribers on that background thread, not on the UI thread.
    ''' </summary>
    Public Event GeneralLog(ByVal message As String)
#End Region
#Region "GDS Methods"
    ''' <summary>
    ''' The listener is started before the thread because AcceptTcpClient throws on a listener that
    ''' has not been started. Start can succeed only once per instance, since a Thread object cannot
    ''' be started a second time.
    ''' </summary>
    Public Sub Start()
        'Starts the listener, begins the accepting thread, the method which accepts and creates the client handlers, etc.
        Listener.Start()
        AcceptingThread.Start()
    End Sub
    ''' <summary>
    ''' Stopping the listener makes a blocked AcceptTcpClient throw, so the accepting thread leaves
    ''' through the Catch in ListeningThread.
    ''' </summary>
    Public Sub [Stop]()
        'Stops the listener.
        Listener.Stop()
    End Sub
    Public Function ReturnClients() As List(Of String)
        'Returns a list of clients.
        Return ClientHandler.ReturnIPList
    End Function
    Public Sub ShowOptions()
        'Shows the option form.
        Dim ConfigForm As New Form_Options(Me)
        ConfigForm.Show()
    End Sub
    Public Sub CreateTextFiles()
        'This create text files.
        Log("Creating data files for the Pokemon in the \PokemonFiles\ Directory")
        Dim PokemonHandler As New PokemonHandler(SearchHandler)

        ' Deletes the whole text-file directory recursively before recreating it, so every text
        ' file is regenerated from the .pkm files and none from an earlier run survive.
        Directory.Delete(SearchHandler.TextFiles, True)
        Directory.CreateDirectory(SearchHandler.TextFiles)

        For Each File In Directory.GetFiles(SearchHandler.PokemonFiles, "*.pkm")
            Log(String.Format("Creating data for {0}.", Path.GetFileName(File)))
            Dim PD As New DLL.PokemonData
            ' The name comes from the file name alone; for example, "Pikachu.pkm" gives
            ' PokemonName "Pikachu".
            PD.PokemonName = Path.GetFileNameWithoutExtension(File)
            PD.IP = "127.0.0.1"
            PD.ID = PokemonHandler.CalculateID(File)
            PD.PokemonData = IO.File.ReadAllBytes(File)

            PokemonHandler.CreateNewTextFile(File, PD)
        Next

        ' Refreshes after all files are written, so searches see the regenerated set.
        SearchHandler.Refresh()
    End Sub
    Public Sub RefreshSearcher()
        'Force refresh method
        SearchHandler.Refresh()
        Log("The Search Engine was forcefully refreshed.")
    End Sub
    Public Sub GetSearchSize()
        'Prints out a line saying how big the search handler is right now.
        Log(String.Format("There are {0} Pokemon in the Search Engine.", SearchHandler.ReturnCount))
    End Sub
    Private Sub ListeningThread()
        'This listens and accepts new clients (members). It first halts, then accepts the client, halts, accepts, halts, ...
        Try
            ' Each loop pass blocks until one connection arrives and then hands it off.
            ' IncomingClient only holds the most recent connection between passes.
            While True
                Log("Waiting for connection.")
                IncomingClient = Listener.AcceptTcpClient()
                Log("Connection established, adding handlers.")
                ClientHandler.AcceptClient(IncomingClient)
            End While
        Catch
            Log("Error! Restart the GDS!")
            Me.Stop()
        End Try
    End Sub
    Private Sub Log(ByVal data As String)
        'This creates the raised event for the form to log.
        RaiseEvent GeneralLog(data)
    End Sub
#End Region
#Region "Client Handler Methods"
    Private Sub ClientHandler_ClientError(ByVal IP As String, ByVal ErrorData As Exception) Handles ClientHandler.ClientError
        'Handles client errors.
        RaiseEvent GeneralLog(String.Format("IP {0} has errored out: {1}{2}", IP, Environment.NewLine, ErrorData.ToString))
    End Sub
    Private Sub ClientHandler_ClientMessage(ByVal IP As String, ByVal data As Object) Handles ClientHandler.ClientMessage
        Dim ValidRequest As Boolean = True

        ' Each type check is a separate If comparing exact runtime types, so an object matches at
        ' most one branch and a subclass of these types matches none.
        If data.GetType Is GetType(ReservePokemon) Then
            'Handles the reservation of Pokemon
            Log(String.Format("{0} is trying to Reserve a Pokemon", IP))
            Dim PokemonReservation As ReservePokemon = data

            If ReservationHandler.CheckForReservation(IP) AndAlso PokemonReservation.Overwrite = False Then
                Log(String.Format("{0} has an existing reservation, rejected.", IP))
                ClientHandler.SendSpecificMessage(IP, New MessageStructure With {.Message = "1"})
            Else
                Log(String.Format("{0} has no existing reservation, creating.", IP))
                ReservationHandler.RemoveReservation(IP)

                If ReservationHandler.CreateReservation(IP, PokemonReservation.ID) Then
                    ClientHandler.SendSpecificMessage(IP, New MessageStructure With {.Message = "0"})
                Else
                    ClientHandler.SendSpecificMessage(IP, New MessageStructure With {.Message = "1"})
                End If
            End If
        End If
        If data.GetType Is GetType(DLL.PokemonData) Then
            'Handles custom Pokemon being placed.
            Log(String.Format("{0} is uploading a custom Pokemon.", IP))
            Dim PD As DLL.PokemonData = data
            ' Replaces whatever IP the client sent with the address of the connection it came
            ' from.
            PD.IP = IP

            Dim PH As New PokemonHandler(SearchHandler)
            If PH.CheckForExistingPokemon(PD.ID) = False Then
                ' "3" is sent both for an ID that already exists and for an upload PokemonHandler
                ' refuses; "2" is sent only on acceptance.
                Dim Code = PH.CreateNewPokemon(PD)

                If Code = False Then
                    Log(String.Format("{0}'s Pokemon ({1}) has been rejected! ID: {2}", IP, PD.PokemonName, PD.ID))
                    ClientHandler.SendSpecificMessage(IP, New MessageStructure With {.Message = "3"})
                ElseIf Code = True Then
                    Log(String.Format("{0}'s Pokemon ({1}) has been accepted as unique! ID: {2}", IP, PD.PokemonName, PD.ID))
                    ClientHandler.SendSpecificMessage(IP, New MessageStructure With {.Message = "2"})
                    ' The search engine is refreshed only after an accepted upload, so the new
                    ' Pokemon is searchable as soon as the reply is sent.
                    SearchHandler.Refresh()
                End If
            Else
                Log(String.Format("{0}'s Pokemon ({1}) has been rejected! ID: {2}", IP, PD.PokemonName, PD.ID))
                ClientHandler.SendSpecificMessage(IP, New MessageStructure With {.Message = "3"})
            End If
        End If
        If data.GetType Is GetType(RequestData) Then
            'Handles search requests.
            Log(String.Format("{0} is requesting a search.", IP))
            Dim RequestData As RequestData = data
            Dim SearchResults As New SearchResults

            If RequestData.Search = False Then
                'If the client just wants a list of Pokemon.
                SearchResults.Search = False
                Log(String.Format("{0} has requested an entire list.", IP))
                SearchResults.Results = SearchHandler.ReturnUnfilteredList
            ElseIf RequestData.Search = True Then
                'If the client wants a filtered list.
                Log(String.Format("{0} has searched for Pokemon containing '{1}'.", IP, RequestData.Name))
                SearchResults.Search = True
                ' The search term is lowercased before filtering. SearchResults.Search echoes
                ' which mode was used, so the client can tell a full list from a filtered one.
                SearchResults.Results = SearchHandler.ReturnFilteredList(RequestData.Name.ToLower)
            End If
            ClientHandler.SendSpecificMessage(IP, SearchResults)
        End If
        If data.GetType Is GetType(MessageStructure) Then
            'Handles simple message requests.
            Dim MS As MessageStructure = data

            ' Only Message "0" gets the "5" reply; other strings are logged as pings but receive
            ' no answer.
            If MS.Message = "0" Then
                'Ping messages.
                ClientHandler.SendSpecificMessage(IP, New MessageStructure With {.Message = "5"})
            End If
            Log(String.Format("Ping check from {0}", IP))
        End If
        If data.GetType Is GetType(RequestPokemonInformation) Then
            'Handles the sending of Pokemon information (the structure itself).
            Dim RD As RequestPokemonInformation = data
            Log(String.Format("{0} is requesting more information on {1}", IP, RD.ID))

            ' The requested ID is resolved to a file path through SearchHandler; the text reader's
            ' Path then feeds the PokemonReader that builds the structure.
            Dim TR As New PokemonTextReader(SearchHandler.ReturnFilePath(RD.ID))
            Dim PR As New PokemonReader(TR.Path)
            Dim PI As DLL.Information = PR.ReturnPokemonStructure 'We load the entire structure.
            ' Copies the requested ID into the reply so the client can match the returned
            ' information to its request.
            PI.InternalID = RD.ID

            'And finally, we send.
            ClientHandler.SendSpecificMessage(IP, PI)
        End If
        If data.GetType Is GetType(ChatMessage) Then
            'Handles global and private/whisper chat.
            Log(String.Format("Chat Message from {0}", IP))

            ' The chat object is passed on unchanged; ClientHandler decides who receives it.
            ClientHandler.SendChatMessage(data)
        End If
    End Sub
    Private Sub ClientHandler_Logging(ByVal logMessage As String) Handles ClientHandler.Logging
        'Handles logging.
        RaiseEvent GeneralLog(logMessage)
    End Sub
#End Region
End Class
Public Class ReservationHandler
#Region "Variables"
    ''' <summary>
    ''' The folder of the running assembly, so reservation files sit beside the program no matter
    ''' what the working directory is.
    ''' </summary>
    Public ReadOnly Property AssemblyPath() As String
        Get
            Return Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
        End Get
    End Property
    Public ReadOnly Property RequestFilePath() As String
        Get
            Return Path.Combine(AssemblyPath, "UserRequests")
        End Get
    End Property
#End Region
#Region "Methods"
    ''' <summary>
    ''' A reservation exists when UserRequests holds a .txt file whose name without extension equals
    ''' the IP, for example "10.0.0.5.txt".
    ''' </summary>
    Public Function CheckForReservation(ByVal IP As String) As Boolean
        'This will take the current IP/username in question and search directory for a current reservation. How did we make a reservation request? By creating a file for it.
        For Each File As String In Directory.GetFiles(RequestFilePath, "*.txt")
            If Path.GetFileNameWithoutExtension(File) = IP Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Returns the full path of the IP's reservation file, or String.Empty when there is none.
    ''' </summary>
    Public Function ReturnReservationFile(ByVal IP As String) As String
        'Allows the returning of the file directly.
        For Each File As String In Directory.GetFiles(RequestFilePath, "*.txt")
            If Path.GetFileNameWithoutExtension(File) = IP Then
                Return File
            End If
        Next
        Return String.Empty
    End Function
    ''' <summary>
    ''' Writes the ID as the file's only line. It returns False without touching the file when a
    ''' reservation already exists, so callers that need to replace one must call RemoveReservation
    ''' first.
    ''' </summary>
    Public Function CreateReservation(ByVal IP As String, ByVal ID As String) As Boolean
        'This creates a new reservation (a text file).
        If CheckForReservation(IP) = False Then
            Using S As New StreamWriter(Path.Combine(RequestFilePath, String.Format("{0}.txt", IP)))
                S.WriteLine(ID)
            End Using

            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Returns True only when a file was actually deleted, and False when no reservation was found.
    ''' </summary>
    Public Function RemoveReservation(ByVal IP As String) As Boolean
        'This removes a reservation, also by deleting a text file.
        If CheckForReservation(IP) = True Then
            Dim FilePath As String = Path.Combine(RequestFilePath, String.Format("{0}.txt", IP))
            If File.Exists(FilePath) Then
                File.Delete(FilePath)
            Else
                Return False
            End If
            Return True
        Else
            Return False
        End If
    End Function
#End Region
End Class
End Namespace

Namespace GDS.Reports
Public Class ReportHandler

End Class
End Namespace
