''' <summary>
''' Holds shared name strings for the program, group, service, event log and company.
''' </summary>
Module modProductInfo
    Public ccProgramGroupName As String = "mileLio"
    Public ccProgramName As String = "mileLio Server"
    Public ccServiceName As String = "mileLio Server Service"
    Public ccEventLogName As String = "server"
    Public ccProgramCompany As String = "ValneRio"
End Module
