' Holds connection and license details for one server so a property grid can display them, and
' every property is marked read-only for the grid. The constructor sets the name and port, while
' callers set Connected and ConnectedSince through their setters. LicenseInfo fills the license
' fields, which are exposed only through read-only properties.
Imports System.ComponentModel

Public Class ServerProperties

    Private _ServerName As String
    Private _PortNumber As String
    Private _Connected As Boolean
    Private _ConnectedSince As Date
    Private _LicenseType As String
    Private _LicenseEndDate As Date
    ''' <summary>
    ''' Both maxima stay 0 until LicenseInfo receives a recognised license type.
    ''' </summary>
    Private _MaximumSchedulers As Double = 0
    Private _MaximumPlayers As Double = 0

    Public Shared Event Changed()

    Sub New(ByVal servername As String, ByVal portnumber As String)
        _ServerName = servername
        _PortNumber = portnumber


    End Sub


    ''' <summary>
    ''' Maps the numeric license type to a label and stores the scheduler and player limits. Any
    ''' type other than 1 or 2 leaves the label and limits untouched, but the end date is stored in
    ''' every case.
    ''' </summary>
    Sub LicenseInfo(ByVal LicenseType As Byte, ByVal LicenseEndDate As Date, ByVal MaxSchedulers As Double, ByVal MaxPlayers As Double)
        Select Case LicenseType
            Case 1
                _LicenseType = "Trial"
                _MaximumSchedulers = MaxSchedulers
                _MaximumPlayers = MaxPlayers
            Case 2
                _LicenseType = "Full license"
                _MaximumSchedulers = MaxSchedulers
                _MaximumPlayers = MaxPlayers
        End Select

        ' Date.MaxValue carries a time of day just before midnight, and this replaces it with
        ' midnight of the same last calendar day. For example, a time of 23:59:59.9999999 becomes
        ' 00:00:00, so only the date part remains.
        If LicenseEndDate = Date.MaxValue Then
            _LicenseEndDate = New Date(9999, 12, 31)
        Else
            _LicenseEndDate = LicenseEndDate
        End If
    End Sub

    ''' <summary>
    ''' ReadOnly(True) only stops editing in the property grid. The public setter still lets code
    ''' change the value.
    ''' </summary>
    <Browsable(True), DesignOnly(False), DisplayName("Server name"), Category("Connection"), Description("Name of the server."), _
     [ReadOnly](True), DefaultValue(""), Bindable(False)> _
    Public Property ServerName() As String
        Get
            Return _ServerName
        End Get
        Set(ByVal Value As String)
            _ServerName = Value
        End Set
    End Property
    <Browsable(True), DesignOnly(True), DisplayName("Port number"), Category("Connection"), Description("TCPIP port number to connect to server."), _
     [ReadOnly](True), DefaultValue(""), Bindable(False)> _
    Public Property PortNumber() As String
        Get
            Return _PortNumber
        End Get
        Set(ByVal Value As String)
            _PortNumber = Value
        End Set
    End Property
    <Browsable(True), DesignOnly(True), Category("Connection"), Description("Currently connected to the server."), _
  [ReadOnly](True), DefaultValue(""), Bindable(False)> _
    Public Property Connected() As Boolean
        Get
            Return _Connected
        End Get
        Set(ByVal Value As Boolean)
            _Connected = Value
        End Set
    End Property
    <Browsable(True), DesignOnly(True), DisplayName("Connected since"), Category("Connection"), Description("Timestamp of last connection to the server."), _
       [ReadOnly](True), DefaultValue(""), Bindable(False)> _
    Public Property ConnectedSince() As Date
        Get
            Return _ConnectedSince
        End Get
        Set(ByVal Value As Date)
            _ConnectedSince = Value
        End Set
    End Property

    ''' <summary>
    ''' The license properties have no setters, so LicenseInfo is the only place their backing
    ''' fields change.
    ''' </summary>
    <Browsable(True), DesignOnly(False), Category("License"), Description("Type of license."), _
              [ReadOnly](True), DefaultValue(""), Bindable(False)> _
    Public ReadOnly Property Type() As String
        Get
            Return _LicenseType
        End Get
    End Property
    <Browsable(True), DesignOnly(False), DisplayName("End date"), Category("License"), Description("License termination date."), _
              [ReadOnly](True), DefaultValue(""), Bindable(False)> _
    Public ReadOnly Property EndDate() As Date
        Get
            Return _LicenseEndDate
        End Get
    End Property
    <Browsable(True), DesignOnly(False), DisplayName("Scheduler licenses"), Category("License"), Description("Maximum number of schedulers able to connect to server."), _
              [ReadOnly](True), DefaultValue(""), Bindable(False)> _
    Public ReadOnly Property MaximumSchedulers() As Double
        Get
            Return _MaximumSchedulers
        End Get
    End Property
    <Browsable(True), DesignOnly(False), DisplayName("Player licenses"), Category("License"), Description("Maximum number of players able to connect to server."), _
             [ReadOnly](True), DefaultValue(""), Bindable(False)> _
    Public ReadOnly Property MaximumPlayers() As Double
        Get
            Return _MaximumPlayers
        End Get
    End Property


End Class
