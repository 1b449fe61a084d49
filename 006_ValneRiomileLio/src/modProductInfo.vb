''' <summary>
''' Supplies the product code, group, program and company names used in paths.
''' </summary>
Friend Module modProductInfo
    Public Const ccProductCode As String = "IP10ENT"
    Public ccProgramGroupName As String = "mileLio"
    Public ccProgramName As String = "mileLio Scheduler"
    Public ccProgramCompany As String = "ValneRio"
End Module
