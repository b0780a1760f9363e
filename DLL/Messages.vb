''' <summary>
''' The objects that a trading client and the server exchange, serialized with BinaryFormatter.
''' </summary>
<Serializable()> Public Structure PokemonData
    Public PokemonName, IP, ID As String
    Public PokemonData As Byte()
End Structure

''' <summary>
''' Asks to reserve the Pokemon with this ID; Overwrite replaces an existing reservation.
''' </summary>
<Serializable()> Public Structure ReservePokemon
    Public Overwrite As Boolean
    Public ID As String
End Structure

''' <summary>
''' A reply or ping code, such as "0" for a ping and "5" for its answer.
''' </summary>
<Serializable()> Public Structure MessageStructure
    Public Message As String
End Structure

''' <summary>
''' Asks for the whole list when Search is False, else for the Pokemon whose name contains Name.
''' </summary>
<Serializable()> Public Structure RequestData
    Public Search As Boolean
    Public Name As String
End Structure

<Serializable()> Public Structure SearchResults
    Public Search As Boolean
    Public Results As List(Of String)
End Structure

<Serializable()> Public Structure RequestPokemonInformation
    Public ID As String
End Structure

''' <summary>
''' A chat line: to every client when Recipient is empty, else whispered to the client with the
''' IP Recipient.
''' </summary>
<Serializable()> Public Structure ChatMessage
    Public Name, Message, Recipient As String
End Structure
