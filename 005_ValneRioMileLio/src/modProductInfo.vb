''' <summary>
''' Holds the product names used to tag event log entries and to build the per-user upgrade folder
''' path.
''' </summary>
Module modProductInfo

    Public ccProgramGroupName As String = "mileLio"
    Public ccProgramFullGroupName As String = "mileLio Enterprise Edition"
    Public ccProgramName As String = "mileLio Player"
    Public ccProgramCompany As String = "ValneRio"
    Public ccEventLogName As String = "player"

End Module
