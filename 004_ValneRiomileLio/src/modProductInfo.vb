''' <summary>
''' The product names of the player. They are the launcher's (005) values, so the Upgrade folder
''' that Hoster.PutFile writes is the one the launcher reads on its next start.
''' </summary>
Module modProductInfo

    Public ccProgramGroupName As String = "mileLio"
    Public ccProgramFullGroupName As String = "mileLio Enterprise Edition"
    Public ccProgramName As String = "mileLio Player"
    Public ccProgramCompany As String = "ValneRio"
    Public ccEventLogName As String = "player"

End Module
