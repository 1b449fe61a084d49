Imports System

''' <summary>
''' Holds license state read from the tbllicenses table of a Jet database: the trial and licensed
''' flags, an end date, and scheduler and player limits. The constructor loads this state, Set
''' rewrites the stored code, and the getters return the fields as they stand.
''' </summary>
Public Class clsLicense

    Private _connstr As String
    Private _IsDemo As Boolean
    Private _IsLicensed As Boolean
    Private _StartDate As Date
    ''' <summary>
    ''' Starts as today, but LoadData resets it and recomputes it from the stored rows.
    ''' </summary>
    Private _EndDate As Date = Today()
    Private _MaxSchedulers As Double = 0
    Private _MaxPlayers As Double = 0
    ''' <summary>
    ''' Key shared by EncryptText and DecryptText; changing it leaves every stored Code undecodable
    ''' with the new key.
    ''' </summary>
    Private _strPwd As String = "aaweiWDF"

    Private dtlic As DataTable
#If Demo = 0 Then
    ''' <summary>
    ''' Compiled only when the Demo constant is 0; it binds the ANSI form of the Windows
    ''' volume-information call used by SerialNumber.
    ''' </summary>
    Public Declare Function GetVolumeInformation Lib "kernel32.dll" Alias "GetVolumeInformationA" ( _
        ByVal PathName As String, _
        ByVal VolumeNameBuffer As System.Text.StringBuilder, _
        ByVal VolumeNameSize As UInteger, _
        ByRef VolumeSerialNumber As UInteger, _
        ByRef MaximumComponentLength As UInteger, _
        ByRef FileSystemFlags As UInteger, _
        ByVal FileSystemNameBuffer As System.Text.StringBuilder, _
        ByVal FileSystemNameSize As UInteger) As Boolean
#End If

    Public Sub New(ByVal db As String)
        Dim dr As DataRow
        Try
            ' db is the database file path for the Jet 4.0 provider; LoadData needs this
            ' connection string before it runs.
            _connstr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & db & ";"
            Me.LoadData()
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the volume serial of drive C as a Long; a Demo build, or a call that throws, returns
    ''' a fixed number instead. Every stored code ends with this value in ten digits, and LoadData
    ''' counts a row only when the two match.
    ''' </summary>
    Public Function SerialNumber() As Long
        '1.4.4.0
#If Demo = 0 Then
        Dim VolNameSB As System.Text.StringBuilder
        Dim FileSystemSB As System.Text.StringBuilder
        Dim FileSystemFlags As UInteger
        Dim CompLength As UInteger
        Dim RtnCode As Boolean
        Dim SerialNum As UInteger
        Dim rootPath As String
        Try

            rootPath = "C:\"    'Specifying C drive
            VolNameSB = New System.Text.StringBuilder(256)  'Initialize String
            FileSystemSB = New System.Text.StringBuilder(256)

            ' SerialNum is passed ByRef and receives the serial; the buffer capacities of 256 are
            ' passed as the buffer sizes.
            RtnCode = GetVolumeInformation(rootPath, VolNameSB, Convert.ToUInt32(VolNameSB.Capacity), SerialNum, CompLength, FileSystemFlags, FileSystemSB, Convert.ToUInt32(FileSystemSB.Capacity))  'Invoking API function

            Return SerialNum.ToString
        Catch ex As Exception
            Return "6995176251"
        End Try
#Else
        Return "6995176251"
#End If

    End Function

    ''' <summary>
    ''' Reads every license row, seeding a trial row when the table is empty, then decodes each Code
    ''' and adds up the limits from rows that pass the serial and date checks.
    ''' </summary>
    Private Sub LoadData()
        Dim dr As DataRow
        Dim d As Date
        Dim ed As Date
        Dim maxs As Double
        Dim maxp As Double
        Dim strcode As String
        Dim sd As Date
        Dim strserial As String
        Dim serial1 As Long
        Dim serial2 As Long
        Dim v As Double
        Dim ex As Exception
        Try
            LogDebug("Load license data from " & _connstr)
            dtlic = GetDataText(_connstr, "tbllicenses", "select * from tbllicenses")
            LogDebug("rows found " & dtlic.Rows.Count)
            ' An empty table means first use: a trial row with 1 scheduler and 3 players, ending
            ' 15 days from today, is encoded and saved. The table is then read again, so the loop
            ' below treats that row like any other.
            If dtlic.Rows.Count = 0 Then
                LogDebug("Starting trial period")
                dr = dtlic.NewRow
                _StartDate = Today()
                _EndDate = Today().AddDays(15)
                _MaxSchedulers = 1
                _MaxPlayers = 3
                'encrypt data 
                strcode = "1 " & Format(_StartDate.Year, "0000") & Format(_StartDate.Month, "00") & Format(_StartDate.Day, "00") & " " & Format(_EndDate.Year, "0000") & Format(_EndDate.Month, "00") & Format(_EndDate.Day, "00") & " " & Format(_MaxSchedulers, "000000") & " " & Format(_MaxPlayers, "000000") & " " & Format(SerialNumber(), "0000000000")
                ' The plain text is fixed width: a type digit, the start as yyyyMMdd, the end as
                ' yyyyMMdd, six digits of schedulers, six of players and ten of serial, separated
                ' by single spaces, giving 44 characters.
                strcode = EncryptText(strcode)
                dr("Code") = strcode
                dtlic.Rows.Add(dr)
                LogDebug("Writing trial information")
                WriteData(dtlic)
                dtlic = GetDataText(_connstr, "tbllicenses", "select * from tbllicenses")
            End If
            ' Totals restart from today and zero, so only rows that pass the checks below
            ' contribute to them.
            _EndDate = Today()
            _MaxSchedulers = 0
            _MaxPlayers = 0
            LogDebug("Calculating license information")
            For Each dr In dtlic.Rows
                If Not IsDBNull(dr("Code")) Then
                    If Trim(dr("Code")) & "" <> "" Then
                        strcode = dr("code")
                        strcode = DecryptText(strcode)
                        ' The first character selects the kind: 1 sets the demo flag, 2 sets the
                        ' licensed flag, and any other value sets neither. The flag is set before
                        ' the serial and date checks run.
                        v = strcode.Substring(0, 1)
                        Select Case v
                            Case 1
                                LogDebug("Calculating license information is demo")
                                _IsDemo = True
                            Case 2
                                LogDebug("Calculating license information is licensed")
                                _IsLicensed = True
                        End Select
                        ' Offsets follow the layout that Set and the trial branch write: year at
                        ' 2, month at 6, day at 8, with the end date at 11, 15 and 17.
                        sd = CDate("#1/1/" & strcode.Substring(2, 4) & "#")
                        d = sd.AddMonths(strcode.Substring(6, 2) - 1)
                        d = sd.AddDays(strcode.Substring(8, 2) - 1)
                        ' Each date starts as January 1 of its year and is advanced by month minus
                        ' 1 months and day minus 1 days; for example, month 03 and day 05 move it
                        ' forward 2 months and 4 days.
                        ed = CDate("#1/1/" & strcode.Substring(11, 4) & "#")
                        ed = ed.AddMonths(strcode.Substring(15, 2) - 1)
                        ed = ed.AddDays(strcode.Substring(17, 2) - 1)
                        ' Characters 20 to 25 hold schedulers and 27 to 32 hold players; the digit
                        ' strings convert implicitly to Double.
                        maxs = strcode.Substring(20, 6)
                        LogDebug("Calculating license information maxs: " & maxs)
                        maxp = strcode.Substring(27, 6)
                        LogDebug("Calculating license information maxp: " & maxp)
                        ' Characters 34 to 43 hold the serial that was current when the code was
                        ' written.
                        strserial = strcode.Substring(34, 10)
                        serial1 = CLng(strserial)
                        serial2 = SerialNumber()
                        LogDebug("Serial 1: " & serial1.ToString & "   Serial 2: " & serial2.ToString)
                        LogDebug("sd: " & sd.ToString)
                        LogDebug("ed: " & ed.ToString)
                        ' A row counts only when its serial matches this machine and now lies
                        ' between its start and end dates. The latest end date wins and the limits
                        ' add up, so two valid rows of 5 and 3 players give 8.
                        If serial2 = serial1 Then
                            'within date range
                            If sd <= Now() And Now() <= ed Then
                                If ed > _EndDate Then _EndDate = ed
                                _MaxSchedulers = _MaxSchedulers + maxs
                                _MaxPlayers = _MaxPlayers + maxp
                                LogDebug("Calculating license information _maxschedulers: " & _MaxSchedulers)
                                LogDebug("Calculating license information _maxplayers: " & _MaxPlayers)
                            End If
                        Else
                            LogDebug("Serial is not correct. " & strserial & " " & serial2)
                        End If
                    End If
                End If
            Next
            LogDebug("Calculating license information done.")
            ' Inside the window, a licensed row clears the demo flag; outside it, both flags are
            ' cleared while the computed limits stay as they are.
            If _StartDate <= Now() And Now() <= _EndDate Then
                If _IsLicensed Then _IsDemo = False
                LogDebug("Licensed")
            Else
                _IsDemo = False
                _IsLicensed = False
                LogDebug("Trial license expired ")
            End If
        Catch ex
            LogDebug("LoadData error: " & ex.Message)
            Throw New Exception(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Saves dtlic, which every caller also passes as dt, back to tbllicenses. The command builder
    ''' derives the insert and update commands from the TableDirect select, and Update opens and
    ''' closes the new connection by itself.
    ''' </summary>
    Private Sub WriteData(ByVal dt As DataTable)
        Dim ad As OleDb.OleDbDataAdapter
        Dim cmd As OleDb.OleDbCommand
        Dim cb As OleDb.OleDbCommandBuilder
        Dim ex As Exception
        Try
            cmd = New OleDb.OleDbCommand
            cmd.CommandType = CommandType.TableDirect
            cmd.CommandText = "tbllicenses"
            cmd.Connection = New OleDb.OleDbConnection(_connstr)
            ad = New OleDb.OleDbDataAdapter(cmd)
            cb = New OleDb.OleDbCommandBuilder(ad)
            ad.Update(dtlic)
        Catch ex
            Throw New Exception(ex.Message)
        Finally
            Try
                If Not cmd Is Nothing Then cmd.Dispose()
            Catch ex
            End Try
            Try
                If Not ad Is Nothing Then ad.Dispose()
            Catch ex
            End Try
            Try
                If Not cb Is Nothing Then cb.Dispose()
            Catch ex
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Builds a new code from the arguments with a start date of today: type 2 if IsLicensed,
    ''' otherwise 1. The first row is updated if one exists, otherwise a row is added, and the table
    ''' is then saved.
    ''' </summary>
    Public Sub [Set](ByVal IsDemo As Boolean, ByVal IsLicensed As Boolean, ByVal EndDate As Date, ByVal Schedulers As Double, ByVal Players As Double, ByVal DataPoints As Double)
        Dim dr As DataRow
        Dim strcode As String
        _StartDate = Today()
        _IsDemo = IsDemo
        _IsLicensed = IsLicensed
        _EndDate = EndDate
        _MaxSchedulers = Schedulers
        _MaxPlayers = Players

        ' Only the first row is rewritten; any other rows stay in the table and are still read by
        ' LoadData.
        If dtlic.Rows.Count = 0 Then
            dr = dtlic.NewRow
        Else
            dr = dtlic.Rows(0)
        End If


        strcode = "1"
        If _IsLicensed Then strcode = "2"

        strcode = strcode & " " & Format(_StartDate.Year, "0000") & Format(_StartDate.Month, "00") & Format(_StartDate.Day, "00") & " " & Format(_EndDate.Year, "0000") & Format(_EndDate.Month, "00") & Format(_EndDate.Day, "00") & " " & Format(_MaxSchedulers, "000000") & " " & Format(_MaxPlayers, "000000") & " " & Format(SerialNumber(), "0000000000")
        'encrypt data 
        strcode = EncryptText(strcode)
        dr("Code") = strcode
        If dtlic.Rows.Count = 0 Then dtlic.Rows.Add(dr)
        WriteData(dtlic)
    End Sub
    Public Function IsDemo() As Boolean
        Return _IsDemo
    End Function
    Public Function EndDate() As Date
        Return _EndDate
    End Function
    Public Function IsLicensed() As Boolean
        Return _IsLicensed
    End Function
    Public Function MaxPlayers() As Double
        Return _MaxPlayers
    End Function
    Public Function MaxSchedulers() As Double
        Return _MaxSchedulers
    End Function
    ''' <summary>
    ''' Each character's code is added to a key character's code plus 437 and written as three
    ''' digits, so the output is three times the input length. The key position is i Mod keylength +
    ''' 1, so with 8 key characters i=1 uses key character 2, i=7 uses 8 and i=8 uses 1.
    ''' </summary>
    Public Function EncryptText(ByVal strText As String)
        Dim i As Integer
        Dim strEncrypt As String = ""
        Dim b As Char
        Dim enc As Integer
        If Len(_strPwd) Then
            For i = 1 To Len(strText)
                enc = Asc(Mid(strText, i, 1))
                enc = enc + Asc(Mid(_strPwd, i Mod Len(_strPwd) + 1, 1))
                ' Two character codes from 0 to 255, plus 437, always give a value from 437 to
                ' 947, so three digits always suffice.
                strEncrypt = strEncrypt + Format(enc + 437, "000")
            Next i
        Else
            strEncrypt = strText
        End If
        EncryptText = strEncrypt
    End Function
    Public Function DecryptText(ByVal strText As String)
        Dim i As Integer
        Dim strEncrypt As String = ""
        Dim b As Char
        Dim enc As Integer
        Dim x As Integer
        If Len(_strPwd) Then
            ' Reads the text in three-digit groups; x counts the groups from 1, so each group uses
            ' the same key character that EncryptText used at that position.
            For i = 1 To Len(strText) Step 3
                x = x + 1
                enc = Mid(strText, i, 3)
                enc = enc - Asc(Mid(_strPwd, x Mod Len(_strPwd) + 1, 1))
                ' Subtracting 437 restores the original character code, and And 255 keeps the
                ' result within the range Chr accepts.
                strEncrypt = strEncrypt + Chr((enc - 437) And 255)
            Next i
        Else
            strEncrypt = strText
        End If
        DecryptText = strEncrypt
    End Function

End Class
