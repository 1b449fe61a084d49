''' <summary>
''' Shared server connection settings; the port defaults to 8000, and the connection starts marked
''' active.
''' </summary>
Friend Module modVariables
    Public _configfile As String
    Public Const ccDefaultServerPortNumber As Integer = 8000

    Public ServerComputerName As String = ""
    Public ServerPortNumber As Integer = modVariables.ccDefaultServerPortNumber
    Public ServerPublicMachineName As String = ""
    Public ServerAuthenticationString As String = ""

    Public ServerActiveConnection As Boolean = True

End Module
