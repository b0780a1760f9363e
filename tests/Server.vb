Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Runtime.Serialization.Formatters.Binary

' The tests share port 666 and the folders beside the assembly.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The one server that the tests share, started as the program starts it, with the folders
''' beside the assembly emptied first; and clients that talk to it as a trading client does.
''' </summary>
Module Server
    Public ReadOnly Folder As String = Path.GetDirectoryName(GetType(GDS.GDS.GDS).Assembly.Location)
    Public ReadOnly Log As New List(Of String)
    Public ReadOnly Instance As GDS.GDS.GDS = StartServer()

    Private Function StartServer() As GDS.GDS.GDS
        For Each Name As String In {"TextFiles", "PokemonFiles", "UserRequests", "CustomTextFiles", "UploadedFiles"}
            If Directory.Exists(Path.Combine(Folder, Name)) Then Directory.Delete(Path.Combine(Folder, Name), True)
            Directory.CreateDirectory(Path.Combine(Folder, Name))
        Next
        Dim GDS As New GDS.GDS.GDS
        AddHandler GDS.GeneralLog, Sub(line)
                                       SyncLock Log
                                           Log.Add(line)
                                       End SyncLock
                                   End Sub
        GDS.Start()
        Return GDS
    End Function

    Public Function LogHas(ByVal text As String) As Boolean
        SyncLock Log
            Return Log.Exists(Function(line) line.Contains(text))
        End SyncLock
    End Function

    Public Function WaitFor(ByVal condition As Func(Of Boolean)) As Boolean
        Dim Until As Date = Date.Now.AddSeconds(10)
        While Not condition() AndAlso Date.Now < Until
            Threading.Thread.Sleep(20)
        End While
        Return condition()
    End Function

    Public Function PkmFile(ByVal name As String) As Byte()
        Return File.ReadAllBytes(Path.Combine(Folder, "Data", name))
    End Function

    ''' <summary>
    ''' Connects from its own loopback address, which the server knows the client by.
    ''' </summary>
    Public Function Connect(ByVal IP As String) As TcpClient
        ' Reading Instance starts the shared server on first use.
        Dim Started As GDS.GDS.GDS = Instance
        Dim Client As New TcpClient(New IPEndPoint(IPAddress.Parse(IP), 0)) With {.ReceiveTimeout = 10000}
        Client.Connect(IPAddress.Loopback, 666)
        Return Client
    End Function

    Public Function Receive(ByVal client As TcpClient) As Object
        Return New BinaryFormatter().Deserialize(client.GetStream())
    End Function

    Public Sub Send(ByVal client As TcpClient, ByVal data As Object)
        Dim Formatter As New BinaryFormatter
        Formatter.Serialize(client.GetStream(), data)
    End Sub

    Public Function Ask(ByVal client As TcpClient, ByVal data As Object) As Object
        Send(client, data)
        Return Receive(client)
    End Function

    ''' <summary>
    ''' Uploads a test file under its own name and ID, and returns the reply code.
    ''' </summary>
    Public Function Upload(ByVal client As TcpClient, ByVal name As String) As String
        Dim Data As Byte() = PkmFile(name)
        Dim Reply As DLL.MessageStructure = Ask(client, New DLL.PokemonData With {.PokemonName = Path.GetFileNameWithoutExtension(name), .ID = IDOf(Data), .PokemonData = Data})
        Return Reply.Message
    End Function

    Public Function IDOf(ByVal data As Byte()) As String
        Return New GDS.Pokemon.PokemonHandler(New GDS.SearchEngine.SearchHandler).CalculateID(data)
    End Function
End Module
