' Runs a one-shot license dialog when the form loads and then closes the form. It finds the Access
' license database and reads the stored keys from the first row of tbllicenses. It passes those
' keys, with product data, to the licensing component's about/activation dialog. If activation or
' deactivation happened, it writes the new keys back, pushes the licensed counts into clsLicense
' and restarts the server service. TouchServer runs before the dialog and reaches the local server
' over TCP remoting, using a port read through GetConfigFileSetting.
Imports System.Data.OleDb
Imports ValneRio

Public Class frmLicense

   ''' <summary>
   ''' Every path ends in Close through the Finally block, so the form never stays open. Any
   ''' exception, such as a missing server.exe, database or service, is shown in a message box
   ''' instead of propagating.
   ''' </summary>
   Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
      Dim aLicense As ValneRio.Library.Application = New ValneRio.Library.Application
      Dim IsAbout As Boolean
      Dim WasActivated As Boolean
      Dim WasDeactivated As Boolean
      Dim Language As String
      Dim ConnectionString As String
      Dim ImageLocation As String
      Dim iConfig As clsLicense
      Dim sConfigFile As String
      Dim ProductCode As String

      ProductCode = "IP10ENT"
      ImageLocation = "" 'DON'T SHOW! $$$"
      Language = "EN"
      Try
         Dim myAsm As System.Reflection.Assembly
         myAsm = System.Reflection.Assembly.GetExecutingAssembly
         Dim sServerPath As String

         sServerPath = System.IO.Path.GetDirectoryName(myAsm.Location) & "\server.exe"
         Dim info As System.Diagnostics.FileVersionInfo
         ' The version handed to the licensing dialog comes from server.exe next to this assembly,
         ' not from this assembly itself; GetVersionInfo throws if that file is absent.
         info = System.Diagnostics.FileVersionInfo.GetVersionInfo(sServerPath)

         ' Builds the default path from common application data, then the company folder, then a
         ' program-name subfolder that is skipped when the name is empty, then database.mdb.
         sConfigFile = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\" & modProductInfo.ccProgramCompany
         If ccProgramName <> "" Then sConfigFile = sConfigFile & "\" & ccProgramName
         sConfigFile = sConfigFile & "\database.mdb"

         ' changed condition for searching database.mdb
         ' to use the same oem project for all clients using oem
         ' with same installation directory
         ValneRio.MileLio.ModServer._EnvironmentVariable_ExecutingAssemblyLocation = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)

         ' A local database replaces the default only when both site.xml and database.mdb sit
         ' beside the executable; site.xml alone leaves the shared path in place.
         Dim sSiteXMLFile As String = ValneRio.MileLio.ModServer._EnvironmentVariable_ExecutingAssemblyLocation & "\site.xml"
         If System.IO.File.Exists(sSiteXMLFile) Then
            Dim sDatabaseFile As String = ValneRio.MileLio.ModServer._EnvironmentVariable_ExecutingAssemblyLocation & "\database.mdb"
            If System.IO.File.Exists(sDatabaseFile) Then
               sConfigFile = sDatabaseFile
            End If
         End If

         ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & sConfigFile & ";"

         ' This runs before any database use, so a missing file aborts with its full path in the
         ' message.
         If Not System.IO.File.Exists(sConfigFile) Then
            Throw New Exception("Could not locate database " & sConfigFile)
         End If

         iConfig = New clsLicense(sConfigFile)

         ' TouchServer runs before the licenses are read; an exception there, such as a
         ' non-numeric port setting, ends the whole load.
         TouchServer()

         Dim MyConnection As OleDbConnection
         Dim MyCommand As OleDbCommand
         Dim MyAdapter As OleDbDataAdapter
         Dim MyCmdBuilder As OleDbCommandBuilder
         Dim MyData As DataTable

         MyConnection = New OleDbConnection(ConnectionString)
         MyCommand = New OleDbCommand
         MyAdapter = New OleDbDataAdapter
         MyCmdBuilder = New OleDbCommandBuilder
         MyData = New DataTable

         MyCommand.CommandText = "select * from tbllicenses"
         MyCommand.Connection = MyConnection

         ' The command builder bound to this adapter generates the UPDATE and INSERT that
         ' MyAdapter.Update runs later. Bracket quoting lets column names that clash with SQL
         ' keywords work.
         MyAdapter = New OleDbDataAdapter(MyCommand)
         MyCmdBuilder = New OleDbCommandBuilder(MyAdapter)
         MyCmdBuilder.QuotePrefix = "["
         MyCmdBuilder.QuoteSuffix = "]"
         MyData = New DataTable
         MyAdapter.Fill(MyData)

         Dim SchedulersKey As String
         Dim PlayerKey As String
         Dim DataPointKey As String

         Dim SchedulersValue As Double
         Dim PlayersValue As Double
         Dim DataPointValue As Double

         SchedulersKey = ""
         PlayerKey = ""
         DataPointKey = ""

         SchedulersValue = 0
         PlayersValue = 0
         DataPointValue = 0

         ' Only the first row is used. With an empty table all three keys stay empty. Appending an
         ' empty string turns a DBNull field into an empty string.
         If MyData.Rows.Count > 0 Then
            SchedulersKey = MyData.Rows(0).Item("SchedulerKey") & ""
            PlayerKey = MyData.Rows(0).Item("PlayerKey") & ""
            DataPointKey = MyData.Rows(0).Item("DataPointKey") & ""
         End If
         With aLicense.Licensing
            .password = "LICENSING_PASSWORD_PLACEHOLDER"
            .ProductCode = ProductCode
            .ProductName = ccProgramGroupName
            .ProductVersion = info.ProductVersion
            .Language = Language

            ' Keys are assigned only when non-empty, so a missing stored key never overwrites the
            ' component's property.
            If SchedulersKey.Length > 0 Then .MileLioSchedulersKey = SchedulersKey
            If PlayerKey.Length > 0 Then .MileLioPlayersKey = PlayerKey
            If DataPointKey.Length > 0 Then .MileLioDataPointKey = DataPointKey
            Dim sIconLocation As String
            sIconLocation = System.Reflection.Assembly.GetExecutingAssembly.Location
            sIconLocation = System.IO.Path.GetDirectoryName(sIconLocation) & "\icon.ico"
            If System.IO.File.Exists(sIconLocation) Then .SplashIcon = sIconLocation
         End With
         ' An about image is offered only when the program group name differs from its value in
         ' modProductInfo.
         If ccProgramGroupName <> "mileLio" Then
            ImageLocation = System.IO.Path.GetDirectoryName(myAsm.Location) & "\about.bmp"
         End If
         ' The dialog is positioned over this form; its outcome is read back from the component's
         ' WasiPointActivated and WasiPointDeactivated properties below.
         aLicense.Licensing.ShowAbout(Me.Left, Me.Top, Me.Width, Me.Height, Language, ccProgramName, ccProgramName, ImageLocation, IsAbout, WasActivated, WasDeactivated, False)


         ' Either change writes all three current keys back. The existing first row is
         ' overwritten, or a new row is added when the table was empty, and then Update persists
         ' it.
         If aLicense.Licensing.WasiPointActivated Or aLicense.Licensing.WasiPointDeactivated Then
            If MyData.Rows.Count > 0 Then
               MyData.Rows(0).Item("SchedulerKey") = aLicense.Licensing.MileLioSchedulersKey & ""
               MyData.Rows(0).Item("PlayerKey") = aLicense.Licensing.MileLioPlayersKey & ""
               MyData.Rows(0).Item("DataPointKey") = aLicense.Licensing.MileLioDataPointKey & ""
            Else
               Dim Datarow As DataRow
               Datarow = MyData.NewRow
               Datarow.Item("SchedulerKey") = aLicense.Licensing.MileLioSchedulersKey & ""
               Datarow.Item("PlayerKey") = aLicense.Licensing.MileLioPlayersKey & ""
               Datarow.Item("DataPointKey") = aLicense.Licensing.MileLioDataPointKey & ""
               MyData.Rows.Add(Datarow)
            End If
            MyAdapter.Update(MyData)
            ' Reloaded after the database write so clsLicense sees the keys just saved before its
            ' counts are set.
            iConfig = New clsLicense(sConfigFile) 'reload config

            Dim stz As Boolean
            stz = True
            ' stz stays True only when all three licensed counts are zero or below. For example,
            ' counts 0, 2, 0 make it False, so the first two Set arguments are always opposites.
            If aLicense.Licensing.MileLioSchedulers > 0 Or aLicense.Licensing.MileLioPlayers > 0 Or aLicense.Licensing.MileLioDataPoint > 0 Then stz = False
            ' The counts are stored with a far-future expiry date.
            iConfig.Set(stz, Not stz, #12/31/9999#, aLicense.Licensing.MileLioSchedulers, aLicense.Licensing.MileLioPlayers, aLicense.Licensing.MileLioDataPoint)

            Dim ServiceController1 As System.ServiceProcess.ServiceController
            ServiceController1 = New System.ServiceProcess.ServiceController(ccServiceName)
            ' if service is running stop and start it
            If ServiceController1.Status = ServiceProcess.ServiceControllerStatus.Running Then
               ServiceController1.Stop()
               ServiceController1.WaitForStatus(ServiceProcess.ServiceControllerStatus.Stopped, New TimeSpan(0, 0, 30))
            End If
            ServiceController1.Start()
            ServiceController1.WaitForStatus(ServiceProcess.ServiceControllerStatus.Running, New TimeSpan(0, 0, 30))


         End If
      Catch mye As Exception
         MsgBox("Error occured: " & mye.Message, MsgBoxStyle.Critical, ccProgramName)
      Finally
         Close()
      End Try

   End Sub
   ''' <summary>
   ''' Connects to the local server over TCP remoting. The port comes from ServerPortNumber in an
   ''' XML file named after the program, in the folder two levels above the all-users application
   ''' data folder. A missing key or a value of 0 falls back to 8000.
   ''' </summary>
   Private Sub TouchServer()
      Dim ch As System.Runtime.Remoting.Channels.Tcp.TcpChannel
      Dim sConnect As String
      Dim sConfigFile As String
      Dim iServer As ValneRio.MileLio.IServer
      Dim sMachine As String = "localhost"
      Dim sPortNumber As Integer = "8000"

      sConfigFile = System.IO.Path.GetDirectoryName(System.IO.Path.GetDirectoryName(My.Computer.FileSystem.SpecialDirectories.AllUsersApplicationData)) & "\" & ccProgramName & ".xml"
      ' A missing key returns Nothing, which converts to 0; a non-numeric value throws on
      ' conversion.
      sPortNumber = GetConfigFileSetting(sConfigFile, "ServerPortNumber")
      If sPortNumber = 0 Then
         sPortNumber = 8000
      End If

      ' A client channel is registered only when no channel exists yet, because registering the
      ' same channel twice throws.
      If System.Runtime.Remoting.Channels.ChannelServices.RegisteredChannels.Length = 0 Then
         ch = New System.Runtime.Remoting.Channels.Tcp.TcpChannel(0) ' 0=client
         Runtime.Remoting.Channels.ChannelServices.RegisterChannel(ch, False)
      End If

      sConnect = "tcp://" & sMachine & ":" & sPortNumber & "/Connect"
      iServer = Activator.GetObject(GetType(ValneRio.MileLio.Server), sConnect)
   End Sub


End Class
