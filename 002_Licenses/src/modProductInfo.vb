''' <summary>
''' Holds the names used across the modules for folder paths, captions and restarting the service.
''' </summary>
Module modProductInfo
   Public ccProgramGroupName As String = "mileLio"
   Public ccProgramName As String = "mileLio Enterprise edition"
   Public ccProgramCompany As String = "ValneRio"
   Public ccEventLogName As String = "server"
   Public ccServiceName As String = "MileLio Server Service"
End Module
