' Stand-in for the outside library PokeHack, which no registry serves: reads Generation IV .pkm
' files (136 bytes in a box, 236 in a party), decrypting them where they are stored encrypted.
Imports System.IO
Imports System.Text

Public Enum Genders
    Male
    Female
    Genderless
End Enum

Public Enum Natures
    Hardy
    Lonely
    Brave
    Adamant
    Naughty
    Bold
    Docile
    Relaxed
    Impish
    Lax
    Timid
    Hasty
    Serious
    Jolly
    Naive
    Modest
    Mild
    Quiet
    Bashful
    Rash
    Calm
    Gentle
    Sassy
    Careful
    Quirky
End Enum

Public Enum Games
    Sapphire = 1
    Ruby = 2
    Emerald = 3
    FireRed = 4
    LeafGreen = 5
    HeartGold = 7
    SoulSilver = 8
    Diamond = 10
    Pearl = 11
    Platinum = 12
    ColosseumXD = 15
End Enum

''' <summary>
''' One Pokemon, read from the plain form of its bytes. Level and stats are only in the party
''' part, so a 136-byte box file reads 0 for them.
''' </summary>
Public Class Pokemon
    ''' <summary>
    ''' The n-th stored block is the letter at place n of the order that the PID picks.
    ''' </summary>
    Private Shared ReadOnly BlockOrders As String() = {"ABCD", "ABDC", "ACBD", "ACDB", "ADBC", "ADCB", "BACD", "BADC", "BCAD", "BCDA", "BDAC", "BDCA",
        "CABD", "CADB", "CBAD", "CBDA", "CDAB", "CDBA", "DABC", "DACB", "DBAC", "DBCA", "DCAB", "DCBA"}
    Private Shared SpeciesNames As String()
    Private Data As Byte()
    Friend ReadOnly WasEncrypted As Boolean

    Public ReadOnly Species, OriginalTrainer, SecretID, Experience, Level As Integer
    Public ReadOnly HPIV, AttIV, DefIV, SpeIV, SPAttIV, SPDefIV As Integer
    Public ReadOnly HPEV, AttEV, DefEV, SpeEV, SPAttEV, SPDefEV As Integer
    Public ReadOnly HP, Attack, Defense, Speed, SpecialAttack, SpecialDefense As Integer
    Public ReadOnly IsNicknamed, IsShiny, IsFatefulEncounter, IsEgg As Boolean
    Public ReadOnly Nickname, OTName As String
    Public ReadOnly Moves As Integer()
    Public ReadOnly Gender As Genders
    Public ReadOnly Nature As Natures
    Public ReadOnly Origin As Games

    Public Sub New(ByVal data As Byte())
        Me.Data = CType(data.Clone(), Byte())
        Dim PID As UInteger = BitConverter.ToUInt32(data, 0)
        WasEncrypted = Word(6) <> Checksum()
        If WasEncrypted Then Decrypt(PID)

        Species = Word(8)
        OriginalTrainer = Word(&HC)
        SecretID = Word(&HE)
        Experience = BitConverter.ToInt32(Me.Data, &H10)
        HPEV = Me.Data(&H18)
        AttEV = Me.Data(&H19)
        DefEV = Me.Data(&H1A)
        SpeEV = Me.Data(&H1B)
        SPAttEV = Me.Data(&H1C)
        SPDefEV = Me.Data(&H1D)
        Moves = New Integer() {Word(&H28), Word(&H2A), Word(&H2C), Word(&H2E)}

        Dim IVs As UInteger = BitConverter.ToUInt32(Me.Data, &H38)
        HPIV = CInt(IVs And 31UI)
        AttIV = CInt((IVs >> 5) And 31UI)
        DefIV = CInt((IVs >> 10) And 31UI)
        SpeIV = CInt((IVs >> 15) And 31UI)
        SPAttIV = CInt((IVs >> 20) And 31UI)
        SPDefIV = CInt((IVs >> 25) And 31UI)
        IsEgg = ((IVs >> 30) And 1UI) = 1UI
        IsNicknamed = (IVs >> 31) = 1UI

        IsFatefulEncounter = (Me.Data(&H40) And 1) <> 0
        Gender = If((Me.Data(&H40) And 4) <> 0, Genders.Genderless, If((Me.Data(&H40) And 2) <> 0, Genders.Female, Genders.Male))
        Nature = CType(PID Mod 25UI, Natures)
        Origin = CType(Me.Data(&H5F), Games)
        IsShiny = (OriginalTrainer Xor SecretID Xor CInt(PID >> 16) Xor CInt(PID And &HFFFFUI)) < 8
        Nickname = ReadText(&H48, 11)
        OTName = ReadText(&H68, 8)

        If Me.Data.Length > &H9B Then
            Level = Me.Data(&H8C)
            HP = Word(&H90)
            Attack = Word(&H92)
            Defense = Word(&H94)
            Speed = Word(&H96)
            SpecialAttack = Word(&H98)
            SpecialDefense = Word(&H9A)
        End If
    End Sub

    ''' <summary>
    ''' Reads the species names, one a line in National Dex order, from species.txt beside this
    ''' assembly.
    ''' </summary>
    Public Shared Sub LoadDataFiles()
        SpeciesNames = File.ReadAllLines(Path.Combine(Path.GetDirectoryName(GetType(Pokemon).Assembly.Location), "species.txt"))
    End Sub

    ''' <summary>
    ''' The species name; empty for a species number outside the list.
    ''' </summary>
    Public ReadOnly Property Name() As String
        Get
            If SpeciesNames Is Nothing Then LoadDataFiles()
            Return If(Species >= 1 AndAlso Species <= SpeciesNames.Length, SpeciesNames(Species - 1), String.Empty)
        End Get
    End Property

    ''' <summary>
    ''' The plain (decrypted, unshuffled) bytes.
    ''' </summary>
    Public Function GetRawData() As Byte()
        Return CType(Data.Clone(), Byte())
    End Function

    Private Function Word(ByVal offset As Integer) As Integer
        Return BitConverter.ToUInt16(Data, offset)
    End Function

    Private Function Checksum() As Integer
        Dim Sum As Integer = 0
        For i As Integer = 8 To &H86 Step 2
            Sum = (Sum + Word(i)) And &HFFFF
        Next
        Return Sum
    End Function

    Private Sub Decrypt(ByVal PID As UInteger)
        Unmask(8, &H88, CUInt(Word(6)))
        Unmask(&H88, Data.Length, PID)
        Dim Stored As Byte() = CType(Data.Clone(), Byte())
        Dim Order As String = BlockOrders(CInt(((PID >> 13) And 31UI) Mod 24UI))
        For Block As Integer = 0 To 3
            Array.Copy(Stored, 8 + 32 * Order.IndexOf("ABCD"(Block)), Data, 8 + 32 * Block, 32)
        Next
    End Sub

    ''' <summary>
    ''' XORs the words from first up to last with the high halves of X = X * 0x41C64E6D + 0x6073.
    ''' </summary>
    Private Sub Unmask(ByVal first As Integer, ByVal last As Integer, ByVal seed As UInteger)
        Dim X As UInteger = seed
        For i As Integer = first To last - 2 Step 2
            X = CUInt((X * &H41C64E6DUL + &H6073UL) And &HFFFFFFFFUL)
            Data(i) = Data(i) Xor CByte((X >> 16) And &HFFUI)
            Data(i + 1) = Data(i + 1) Xor CByte(X >> 24)
        Next
    End Sub

    ''' <summary>
    ''' Reads up to length characters of the game's own encoding, ended by 0xFFFF.
    ''' </summary>
    Private Function ReadText(ByVal offset As Integer, ByVal length As Integer) As String
        Dim Text As New StringBuilder
        For i As Integer = offset To offset + 2 * length - 2 Step 2
            Dim C As Integer = Word(i)
            Select Case C
                Case &HFFFF
                    Exit For
                Case &H121 To &H12A
                    Text.Append(ChrW(AscW("0"c) + C - &H121))
                Case &H12B To &H144
                    Text.Append(ChrW(AscW("A"c) + C - &H12B))
                Case &H145 To &H15E
                    Text.Append(ChrW(AscW("a"c) + C - &H145))
                Case &H1DE
                    Text.Append(" "c)
            End Select
        Next
        Return Text.ToString()
    End Function
End Class
