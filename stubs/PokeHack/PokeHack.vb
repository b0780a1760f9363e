' Stand-in for the outside library PokeHack, which no registry serves (see Pokemon.vb).
Public Class PokeHack
    ''' <summary>
    ''' Whether the bytes that the Pokemon was made from were stored encrypted.
    ''' </summary>
    Public Shared Function IsEncrypted(ByVal pokemon As Pokemon) As Boolean
        Return pokemon.WasEncrypted
    End Function

    ''' <summary>
    ''' A Pokemon whose GetRawData is the decrypted form of data.
    ''' </summary>
    Public Shared Function Decrypt(ByVal data As Byte()) As Pokemon
        Return New Pokemon(data)
    End Function
End Class
