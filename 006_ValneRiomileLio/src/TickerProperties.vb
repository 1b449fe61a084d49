' Exposes a ticker's settings to a Windows Forms property grid. The constructor copies each value
' from a Ticker into private fields, the attributed properties let the grid group, show and edit
' those copies, and each setter that stores a value raises Changed. Nested helper classes supply
' the grid's behaviour: UITypeEditors open a modal long-text form or the OLE DB Data Link dialog,
' and StringConverters fill drop-down lists with installed fonts, database tables and views, and
' the columns of the chosen object. The database lists depend on order. DataObject's list is read
' through the Database connection string, and DataField's list needs both Database and DataObject
' set first, because those converters read the edited instance's public _database and _dataobject
' fields late-bound.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports ValneRio.mileLio.Server
Imports System.Data.OleDb
Imports System.Drawing.Text
Imports Microsoft.Win32
Imports ADODB
Imports MSDASC
Imports System.Windows.Forms.Design

''' <summary>
''' Setters only assign private fields, so edits made through the grid stay in this object and the
''' Ticker passed to New keeps its own values.
''' </summary>
Public Class TickerProperties
    'states
    Public Event Changed As ChangedEventHandler
    Public Event RedrawPreview As RedrawPreviewEventHandler

    Public _ticker As Ticker


    ''' <summary>
    ''' The ticker passed in must not be Nothing, since its members are read without a check. Its
    ''' text is wrapped in a new MultiLineString so the grid can edit it with the long-text editor.
    ''' </summary>
    Public Sub New(ByVal value As Ticker)

        Dim fonts As New fontlist
        _font = fonts.DefaultValue
        _ticker = value
        _name = value.Name
        _description = value.Description
        Me._mode = value.Mode
        Me._text = New MultiLineString(value.Text)
        Me._BackColor = value.BackColor
        Me._FontColor = value.FontColor
        Me._font = value.Font
        Me._Location = value.Location  'enum
        Me._size = value.Size
        Me._speed = value.Speed
        Me._direction = value.Direction 'enum
        Me._database = value.Database
        Me._dataobject = value.DataObject
        Me._datafield = value.DataField
        Me._recordseparator = value.RecordSeparator
        Me._refreshrate = value.RefreshRate

    End Sub

    Private _name As String
    <Browsable(True), Category("Identification"), Bindable(False), DesignOnly(False), Description("Enter the name of the ticker"), DefaultValue(""), [ReadOnly](False)> _
    Public Property Name() As String
        Get
            Return Me._name
        End Get
        Set(ByVal value As String)
            Me._name = value
            RaiseEvent Changed() 'Here we define when the property window will update
        End Set
    End Property

    Private _description As String
    <Browsable(True), Category("Identification"), Bindable(False), DesignOnly(False), Description("Enter the description of the ticker"), DefaultValue(""), [ReadOnly](False)> _
    Public Property Description() As String
        Get
            Return Me._description
        End Get
        Set(ByVal value As String)
            Me._description = value
            RaiseEvent Changed() 'Here we define when the property window will update
        End Set
    End Property

    Private _mode As TickerDisplayMode = TickerDisplayMode.Fixed
    <Browsable(True), Category("Content"), Bindable(False), DesignOnly(False), Description("Choose to display fixed text or realtime database text"), DefaultValue(""), [ReadOnly](False)> _
    Public Property Mode() As TickerDisplayMode
        Get
            Return Me._mode
        End Get
        Set(ByVal value As TickerDisplayMode)
            Me._mode = value
            RaiseEvent Changed() 'Here we define when the property window will update
        End Set
    End Property

    Private _text As New MultiLineString("Enter your text here")
    ''' <summary>
    ''' The Editor attribute gives the grid cell a button that opens MultiLineStringEditor, because
    ''' a single-line cell cannot hold multi-line text; the cell itself shows the placeholder from
    ''' MultiLineString.ToString.
    ''' </summary>
    <Browsable(True), Category("Content"), Bindable(False), DesignOnly(False), Description("Fixed text to display"), DefaultValue(""), [ReadOnly](False), _
    Editor(GetType(MultiLineStringEditor), GetType(Drawing.Design.UITypeEditor))> _
         Public Property Text() As MultiLineString
        Get
            Return Me._text
        End Get
        Set(ByVal Value As MultiLineString)
            Me._text = Value
            RaiseEvent Changed() 'Here we define when the property window will update
        End Set
    End Property


    ''' <summary>
    ''' Public, unlike most backing fields, because DataObjectList and DataFieldList read it
    ''' late-bound through context.Instance. databaseEditor fills it with an OLE DB connection
    ''' string.
    ''' </summary>
    Public _database As String = ""
    <Browsable(True), Category("Database"), Bindable(False), DesignOnly(False), Description("Connect to this database to get information from"), DefaultValue(""), [ReadOnly](False), _
    Editor(GetType(databaseEditor), GetType(Drawing.Design.UITypeEditor))> Public Property Database() As String
        Get
            Return Me._database
        End Get
        Set(ByVal value As String)
            Me._database = value
            RaiseEvent Changed() 'Here we define when the property window will update
        End Set
    End Property


    ''' <summary>
    ''' Public for the same late-bound access. DataFieldList uses it as the name of the object to
    ''' read and returns no list while it is empty.
    ''' </summary>
    Public _dataobject As String = ""
    Private _dataobjects As New DataObjectList
    <Browsable(True), Category("Database"), Bindable(False), DesignOnly(False), Description("Name of the table, view or query to get the information from"), DefaultValue(""), [ReadOnly](False), _
    TypeConverter(GetType(DataObjectList)), DisplayName("Database object")> _
    Public Property DataObject() As String
        Get
            Return Me._dataobject
        End Get
        Set(ByVal value As String)
            Me._dataobject = value
            RaiseEvent Changed()

        End Set
    End Property


    Private _datafield As String
    <Browsable(True), Category("Database"), Bindable(False), DesignOnly(False), Description("Name of the field or column you want to use in the text"), DefaultValue(""), [ReadOnly](False), _
    TypeConverter(GetType(DataFieldList)), DisplayName("Database column")> _
    Public Property DataField() As String
        Get
            Return Me._datafield
        End Get
        Set(ByVal value As String)
            Me._datafield = value
            RaiseEvent Changed() 'Here we define when the property window will update
        End Set
    End Property

    Private _recordseparator As String = " * " '<B> and </B> also possible
    <Browsable(True), Category("Database"), Bindable(False), DesignOnly(False), Description("A character or character series that is used to seperate records from a database"), DefaultValue(""), [ReadOnly](False), DisplayName("Row separator")> _
    Public Property RecordSeparator() As String
        Get
            Return Me._recordseparator
        End Get
        Set(ByVal value As String)
            Me._recordseparator = value
            RaiseEvent Changed() 'Here we define when the property window will update
        End Set
    End Property

    Private _refreshrate As Double = 10
    ''' <summary>
    ''' The interval is in seconds. Any Double is stored without a range check, unlike Speed.
    ''' </summary>
    <Browsable(True), Category("Database"), Bindable(False), DesignOnly(False), Description("Set the database refresh rate or requery interval to find new information (in seconds)"), DefaultValue(""), [ReadOnly](False), DisplayName("Refresh rate")> _
    Public Property RefreshRate() As Double
        Get
            Return Me._refreshrate
        End Get
        Set(ByVal value As Double)
            Me._refreshrate = value
            RaiseEvent Changed() 'Here we define when the property window will update
        End Set
    End Property

    Private _font As String

    <Browsable(True), Category("Layout"), Bindable(False), DesignOnly(False), Description("The font used to display the text in the ticker"), DefaultValue(""), [ReadOnly](False), _
    TypeConverter(GetType(FontList))> _
        Public Property Font() As String
        Get
            Return Me._font
        End Get
        Set(ByVal value As String)
            Me._font = value
            RaiseEvent Changed() 'Here we define when the property window will update
        End Set
    End Property


    Private _FontColor As Drawing.Color
    <Browsable(True), Category("Layout"), Bindable(False), DesignOnly(False), Description("The foreground color of this ticker which is used to display the text"), DefaultValue(""), [ReadOnly](False), DisplayName("Font color")> _
    Public Property FontColor() As Drawing.Color
        Get
            Return _FontColor
        End Get
        Set(ByVal value As Drawing.Color)
            _FontColor = value
            RaiseEvent Changed() 'Here we define when the property window will update
        End Set
    End Property

    Private _BackColor As Drawing.Color

    <Browsable(True), Category("Layout"), Bindable(False), DesignOnly(False), Description("The background color of this ticker which is used at the background of the text"), DefaultValue(""), [ReadOnly](False), DisplayName("Back color")> _
    Public Property BackColor() As Drawing.Color
        Get
            Return _BackColor
        End Get
        Set(ByVal value As Drawing.Color)
            _BackColor = value
            RaiseEvent Changed() 'Here we define when the property window will update
        End Set
    End Property



    Private _Location As TickerLocation = TickerLocation.Bottom
    <Browsable(True), Category("Layout"), Bindable(False), DesignOnly(False), Description("Choose to display the ticker at the top or the bottom of your presentation"), DefaultValue(""), [ReadOnly](False)> _
    Public Property Location() As TickerLocation
        Get
            Return Me._Location
        End Get
        Set(ByVal Value As TickerLocation)
            Me._Location = Value
            RaiseEvent Changed() 'Here we define when the property window will update
        End Set
    End Property

    Private _size As Integer = 20
    <Browsable(True), Category("Layout"), Bindable(False), DesignOnly(False), Description("The size of the font used to display the text"), DefaultValue(""), [ReadOnly](False)> _
    Public Property Size() As Integer
        Get
            Return Me._size
        End Get
        Set(ByVal value As Integer)
            Me._size = value
            RaiseEvent Changed() 'Here we define when the property window will update
        End Set
    End Property

    Private _speed As Integer = 30
    <Browsable(True), Category("Layout"), Bindable(False), DesignOnly(False), Description("Set the speed at which the text will move from right to left. A value between 1 and 100 is expected."), DefaultValue(""), [ReadOnly](False)> _
    Public Property Speed() As Integer
        Get
            Return Me._speed
        End Get
        Set(ByVal value As Integer)
            ' Accepts 1 through 100 inclusive: 1 and 100 are stored, while 0 or 101 show a
            ' warning, keep the old speed and raise no Changed.
            If 1 <= value And value <= 100 Then
                Me._speed = value
                RaiseEvent Changed() 'Here we define when the property window will update

            Else
                MsgBox("Incorrect value. Please enter a value between 1 and 100.", vbExclamation, ccProgramName)
            End If
        End Set
    End Property

    Private _direction As TickerDirection = TickerDirection.RightToLeft
    <Browsable(True), Category("Layout"), Bindable(False), DesignOnly(False), Description("Controls how the ticker is moving"), DefaultValue(""), [ReadOnly](False)> _
    Public Property Direction() As TickerDirection
        Get
            Return Me._direction
        End Get
        Set(ByVal value As TickerDirection)
            Me._direction = value
            RaiseEvent Changed() 'Here we define when the property window will update
        End Set
    End Property

    ''' <summary>
    ''' Wraps a string so the grid treats the text as an object with its own editor rather than an
    ''' inline text cell; Value holds the full text.
    ''' </summary>
    Public Class MultiLineString
        Private mString As String

        Sub New()

        End Sub

        Sub New(ByVal s As String)
            mString = s
        End Sub

        Public Property Value() As String
            Get
                Return mString
            End Get
            Set(ByVal value As String)
                mString = value
            End Set
        End Property

        Public Overloads Overrides Function ToString() As String
            ' The cell shows "<...>" for any non-empty text and is blank otherwise. In Visual
            ' Basic a Nothing string compares equal to "", so an unset value also gives a blank
            ' cell. IIf returns Object, hence the ToString.
            Return IIf(mString = "", "", "<...>").ToString()
        End Function

        Private mS As String

    End Class

    ''' <summary>
    ''' Turns a plain string into a MultiLineString and back. Converting to String yields the
    ''' ToString placeholder, not the stored text.
    ''' </summary>
    Public Class MultiLineStringConverter
        Inherits TypeConverter

        Public Overloads Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
            Return MyBase.CanConvertFrom(context, sourceType)
        End Function


        Public Overloads Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destinationType As Type) As Boolean
            If destinationType Is GetType(String) Then
                Return True
            End If
            Return MyBase.CanConvertTo(context, destinationType)

        End Function

        Public Overloads Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
            ' A string input is wrapped as it is; any other source type goes to the base
            ' converter.
            If TypeOf value Is String Then
                Try
                    Return New MultiLineString(value.ToString)
                Catch
                    Throw New System.InvalidCastException(value.ToString)
                End Try
            End If
            Return MyBase.ConvertFrom(context, culture, value)

        End Function


        Public Overloads Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
            If destinationType.Equals(GetType(String)) Then
                Return value.ToString()
            End If
            Return MyBase.ConvertTo(context, culture, value, destinationType)

        End Function
    End Class

    ''' <summary>
    ''' Shows frmEditorLongString modally for the property being edited and returns whatever that
    ''' form hands back as the new value.
    ''' </summary>
    Public Class MultiLineStringEditor
        Inherits Drawing.Design.UITypeEditor
        Private service As IWindowsFormsEditorService

        Public Overloads Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
            ' Context, its instance and provider must all be present; otherwise the value comes
            ' back unchanged.
            If Not context Is Nothing And Not context.Instance Is Nothing And Not provider Is Nothing Then
                ' The editor service is only checked for presence. The form is shown directly, not
                ' through the service.
                Me.service = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
                If Not Me.service Is Nothing Then
                    ' An empty wrapper stands in for Nothing so the form always receives an
                    ' object. The dialog title uses the property name, for example "Edit Text".
                    If value Is Nothing Then value = New MultiLineString("")
                    value = frmEditorLongString.Edit(CType(value, MultiLineString), "Edit " & context.PropertyDescriptor.Name)
                End If
            End If
            Return value
        End Function


        ''' <summary>
        ''' Modal style makes the grid draw an ellipsis button that calls EditValue.
        ''' </summary>
        Public Overloads Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As Drawing.Design.UITypeEditorEditStyle
            If Not context Is Nothing And Not context.Instance Is Nothing Then
                Return Drawing.Design.UITypeEditorEditStyle.Modal
            End If
            Return MyBase.GetEditStyle(context)

        End Function
    End Class


    ''' <summary>
    ''' Wraps a connection string with the same display rule as MultiLineString: blank when empty,
    ''' "&lt;...&gt;" otherwise.
    ''' </summary>
    Public Class databasebuilder
        Private mdatabase As String

        Sub New()

        End Sub

        Sub New(ByVal s As String)
            mdatabase = s
        End Sub

        Public Property Value() As String
            Get
                Return mdatabase
            End Get
            Set(ByVal value As String)
                mdatabase = value
            End Set
        End Property

        Public Overloads Overrides Function ToString() As String
            Return IIf(mdatabase = "", "", "<...>").ToString()
        End Function

        Private mS As String

    End Class
    ''' <summary>
    ''' Passes strings through unchanged; conversion to String goes through the value's ToString.
    ''' </summary>
    Public Class databaseConverter
        Inherits TypeConverter
        Public Overloads Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
            Return MyBase.CanConvertFrom(context, sourceType)
        End Function

        Public Overloads Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destinationType As Type) As Boolean
            If destinationType Is GetType(String) Then
                Return True
            End If
            Return MyBase.CanConvertFrom(context, destinationType)

        End Function


        Public Overloads Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
            If TypeOf value Is String Then
                Try
                    Return value.ToString
                Catch
                    Throw New System.InvalidCastException(value.ToString)
                End Try
            End If
            Return MyBase.ConvertFrom(context, culture, value)

        End Function


        Public Overloads Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
            If destinationType.Equals(GetType(String)) Then
                Return value.ToString()
            End If
            Return MyBase.ConvertTo(context, culture, value, destinationType)

        End Function
    End Class

    Public Class databaseEditor
        Inherits Drawing.Design.UITypeEditor
        Private service As IWindowsFormsEditorService

        ''' <summary>
        ''' Shows the OLE DB Data Link Properties dialog, seeded with the current connection string,
        ''' and returns the string the user built there.
        ''' </summary>
        Public Overloads Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
            ' The incoming value is kept so the Catch block can hand it back and leave the
            ' property as it was.
            Dim original As Object = value
            Try
                If Not context Is Nothing And Not context.Instance Is Nothing And Not provider Is Nothing Then
                    Me.service = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
                    If Not Me.service Is Nothing Then
                        If value Is Nothing Then value = New databasebuilder("")

                        ' PromptEdit edits the ADODB connection's ConnectionString in place and
                        ' returns True only when the user confirms. On cancel, value stays as it
                        ' came in.
                        Dim dl As New MSDASC.DataLinks
                        Dim c As New ADODB.Connection
                        c.ConnectionString = CStr(value)

                        If dl.PromptEdit(c) Then

                            value = c.ConnectionString

                        End If

                    End If
                End If
                Return value
            Catch ex As Exception
                MsgBox("Error: " & ex.Message, MsgBoxStyle.Exclamation, ccProgramName)
                Return original

            End Try
        End Function


        Public Overloads Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As Drawing.Design.UITypeEditorEditStyle
            If Not context Is Nothing And Not context.Instance Is Nothing Then
                Return Drawing.Design.UITypeEditorEditStyle.Modal
            End If
            Return MyBase.GetEditStyle(context)

        End Function
    End Class

    ''' <summary>
    ''' Parameterless, so listeners learn only that something changed, not what.
    ''' </summary>
    Public Delegate Sub ChangedEventHandler()

    Public Delegate Sub RedrawPreviewEventHandler()

    ''' <summary>
    ''' Offers the names of installed font families as a fixed drop-down list for the Font property.
    ''' </summary>
    Public Class FontList
        Inherits StringConverter

        ''' <summary>
        ''' Filled once in New and reused for every drop-down request made to this converter
        ''' instance.
        ''' </summary>
        Private _fonts() As String

        ' this is a helper function that prevents a known bug in several
        ' versions of visual studio from causing a crash when selecting
        ' default values from the property window.
        Public Function DefaultValue() As String

            ' Errors while enumerating fonts are suppressed, so the method still returns the name
            ' found so far, or Nothing.
            On Error Resume Next

            Dim returnvalue As String = Nothing
            Dim fontfamilies() As FontFamily

            Dim fonts As New InstalledFontCollection
            fontfamilies = fonts.Families

            ' Picks Arial when it is installed, compared case-insensitively, and otherwise the
            ' first family in the collection. Families Agency FB, Arial and Calibri give "Arial";
            ' Calibri and Consolas give "Calibri"; an empty collection gives Nothing.
            For Each family As FontFamily In fontfamilies
                If returnvalue Is Nothing Then
                    returnvalue = family.Name
                End If
                If family.Name.ToUpper = "ARIAL" Then returnvalue = family.Name
            Next

            Return returnvalue

        End Function

        ' Standard values are the values the user can select from the combobox
        ' in the designer. Note that it is Overrides since the base class exposes
        ' the property as a function.

        Public Overloads Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
            ' Returns the list built in New, in the order the installed font collection reported
            ' the families.
            Return New StandardValuesCollection(_fonts)
        End Function

        ' This tells the designer that the only values that the user can select
        ' from the list of Standard Values are the ones Standard values list.
        ' Any value that is not in the list is not allowed. It is just like a 
        ' select/combo box.

        Public Overloads Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function

        Public Overloads Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function

        Public Sub New()

            ' Errors are suppressed, so a failure while reading fonts leaves _fonts unset rather
            ' than throwing from the constructor.
            On Error Resume Next

            Dim fontfamilies() As FontFamily
            Dim index As Integer

            Dim fonts As New InstalledFontCollection
            fontfamilies = fonts.Families

            ' The bound 0 To Length - 1 gives exactly one slot per family, and an empty collection
            ' gives an empty array.
            ReDim _fonts(0 To fontfamilies.Length - 1)

            index = 0
            For Each family As FontFamily In fontfamilies
                _fonts(index) = family.Name
                index += 1
            Next
        End Sub

    End Class


    ''' <summary>
    ''' Lists the tables and views reachable through the edited object's connection string, as the
    ''' drop-down for DataObject.
    ''' </summary>
    Public Class DataObjectList
        Inherits StringConverter

        Private _dataobjects() As String

        Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection

            ' Errors are suppressed so that a bad or unreachable connection string does not throw
            ' into the property grid.
            On Error Resume Next

            Static previousDatabase As String = ""
            ' _database is read late-bound, so context.Instance must be an object that exposes a
            ' public field of that name, such as TickerProperties.
            If Not IsNothing(context.Instance._database) Then 'to avoid error when the database is not yet set.
                Dim myOleConnection As New System.Data.OleDb.OleDbConnection(context.Instance._database)
                myOleConnection.Open()
                Dim myTable As DataTable = myOleConnection.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, Nothing)

                ' Keying the SortedList by name gives alphabetical order. The Contains check skips
                ' a name that the schema returns more than once.
                Dim myDataObjects As New SortedList ' alphabetically sort the dataobjects.

                Dim row As DataRow
                For Each row In myTable.Rows

                    ' Only rows whose Table_Type is TABLE, VIEW or PASS-THROUGH are kept; any
                    ' other type is left out of the list.
                    If row("Table_Type").ToString = "TABLE" Or row("Table_Type").ToString = "VIEW" Or row("Table_Type").ToString = "PASS-THROUGH" Then 'There can be alias as well

                        If Not myDataObjects.Contains(row("TABLE_NAME")) Then
                            myDataObjects.Add(row("TABLE_NAME"), row("TABLE_NAME"))
                        End If

                    End If

                Next
                ' The connection is closed before the array is built, since only the sorted names
                ' are needed afterwards.
                myOleConnection.Close()

                Dim i As Integer
                ' Rebuilt on every call, so the list reflects the current Database value. With no
                ' matching objects, the range 0 To -1 gives an empty array.
                ReDim _dataobjects(0 To myDataObjects.Count - 1)
                For Each dataobject As String In myDataObjects.Values
                    _dataobjects(i) = dataobject
                    i += 1
                Next

                previousDatabase = context.Instance._database
            End If


            Return New StandardValuesCollection(_dataobjects)
        End Function

        Public Overloads Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function

        Public Overloads Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function

    End Class


    ''' <summary>
    ''' Lists the column captions of the chosen table, view or query for the DataField drop-down.
    ''' </summary>
    Public Class DataFieldList
        Inherits StringConverter
        Private _datafields() As String

        Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection

            On Error Resume Next

            ' With no data object chosen, the function ends here and returns Nothing instead of a
            ' list.
            If context.Instance._dataobject = "" Then
                Exit Function
            End If

            Static previousDatabase As String = ""
            Static previousDataobject As String = ""

            Dim myOleConnection As New System.Data.OleDb.OleDbConnection(context.Instance._database)
            myOleConnection.Open()
            Dim myOleDbDataAdapter As OleDbDataAdapter
            Dim cmd As New OleDbCommand
            Dim dt As New DataTable

            ' TableDirect asks the provider for the object by name alone, so CommandText is the
            ' bare table, view or query name, not SQL.
            cmd.CommandType = CommandType.TableDirect
            cmd.CommandText = context.Instance._dataobject
            cmd.Connection = myOleConnection

            myOleDbDataAdapter = New OleDbDataAdapter(cmd)
            ' Fill reads the rows as well as the column schema, but only the columns are used
            ' below.
            myOleDbDataAdapter.Fill(dt)

            dt.TableName = context.Instance._dataobject 'data would not get displayed as designtime when tablename was blank (e.g. in case of query with parameters)
            myOleConnection.Close()

            previousDatabase = context.Instance._database
            previousDataobject = context.Instance._dataobject


            Dim i As Integer
            ' One slot per column, in the table's column order. Caption equals ColumnName unless a
            ' caption has been set, and Fill does not set one.
            ReDim _datafields(0 To dt.Columns.Count - 1)

            For Each column As DataColumn In dt.Columns
                _datafields(i) = column.Caption
                i += 1
            Next

            Return New StandardValuesCollection(_datafields)

        End Function

        Public Overloads Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function

        Public Overloads Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function

    End Class

End Class
