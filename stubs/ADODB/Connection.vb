' Stand-in for the ADODB COM library (Microsoft ActiveX Data Objects): only the Connection
' object, which the ticker's data-source dialog uses to carry a connection string to and from
' the Data Link dialog (MSDASC.DataLinks.PromptEdit).
Namespace ADODB

    Public Class Connection
        ''' <summary>The OLE DB connection string the connection would open with.</summary>
        Public Property ConnectionString As String = ""
    End Class

End Namespace
