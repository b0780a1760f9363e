''' <summary>
''' The details of one stored Pokemon, sent in answer to a RequestPokemonInformation.
''' </summary>
<Serializable()> Public Structure Information
    ''' <summary>
    ''' InternalID is the stored file's ID, the same one a client sends in RequestPokemonInformation
    ''' to get this answer.
    ''' </summary>
    Public Name, Gender, Nature, Origin, OTName, NickName, InternalID As String
    Public DexNumber, OTID, SID, Exp, Level As Integer
    Public Shiny, FateFulEncounter, IsEgg As Boolean
    Public Moves As Integer()
    ''' <summary>
    ''' IV, EV and stat values travel as strings, so an IV of 31 arrives as "31".
    ''' </summary>
    Public PkmIV As IV
    Public PkmEV As EV
    Public PkmStats As Stats

    <Serializable()> Public Structure IV
        Public Attack, Defense, HP, Sp_Atk, Sp_Def, Speed As String
    End Structure

    <Serializable()> Public Structure EV
        Public Attack, Defense, HP, Sp_Atk, Sp_Def, Speed As String
    End Structure

    <Serializable()> Public Structure Stats
        Public Attack, Defense, HP, Sp_Atk, Sp_Def, Speed As String
    End Structure
End Structure
