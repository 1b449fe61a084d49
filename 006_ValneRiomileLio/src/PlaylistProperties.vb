' Wraps a server playlist and its items in editable objects for a property grid. Each constructor
' copies values from the server object into private fields without raising events, and each
' property setter raises Changed so an owner can mark the playlist as modified. Two modal type
' editors pick an item's file or folder. The file editor reads the playlist Type through the
' item's PlaylistProperties reference, so that reference must be assigned before editing. The
' Selection setter reads the list box count through PlaylistDetails, so PlaylistDetails must be
' set first, and an accepted change raises ClearItemList before Changed.
Imports System.ComponentModel

Public Class PlaylistItemProperties
        'define variables to set the playlist item properties
        Public PlaylistProperties As PlaylistProperties
        ''' <summary>
        ''' Database id copied from the server item. It is a plain public field, so changing it
        ''' raises no Changed event.
        ''' </summary>
        Public dbid As Double
        Private _sequence As Double
        Private _folder As String
        Private _filename As String
        Private _description As String
        Private _expiration As Date
        ''' <summary>
        ''' Raised with no arguments after every property set, so a listener must read the new state
        ''' itself.
        ''' </summary>
        Public Event Changed()

        ''' <summary>
        ''' Fields are assigned directly instead of through the properties, so loading an item never
        ''' fires Changed.
        ''' </summary>
        Sub New(ByVal value As ValneRio.MileLio.Server.PlaylistItem)
            dbid = value.DBID
            _sequence = value.Sequence
            _folder = value.Folder
            _filename = value.FileName
            _description = value.Description
            _expiration = value.Expiration
        End Sub

        <Category("Item"), Bindable(False), DesignOnly(False), DefaultValue(""), Description("Enter a description"), [ReadOnly](False), Browsable(True)> _
        Public Property Description() As String
            Get
                Return _description
            End Get
            Set(ByVal value As String)
                _description = value
                RaiseEvent Changed()
            End Set
        End Property

        <Category("Expiration"), Bindable(False), DesignOnly(False), DefaultValue(""), DisplayName("Date"), _
            Description("Set an expiration date to automatically remove the file from the playlist at a given timestamp."), _
        [ReadOnly](False), Browsable(True)> _
        Public Property Expiration() As DateTime
            Get
                Return _expiration
            End Get
            Set(ByVal value As DateTime)
                _expiration = value
                RaiseEvent Changed()
            End Set
        End Property

        <Category("Item"), Bindable(False), DesignOnly(False), DefaultValue(""), Editor(GetType(FilteredFileNameEditor), GetType(System.Drawing.Design.UITypeEditor)), Description("Enter the filename"), [ReadOnly](False), Browsable(True)> _
        Public Property FileName() As String
            Get
                Return _filename
            End Get
            Set(ByVal value As String)
                _filename = value
                ' FileName and Folder are mutually exclusive. Setting FileName to "a.jpg" leaves
                ' Folder as "", but setting it to Nothing leaves Folder untouched.
                If _filename IsNot Nothing Then _folder = ""
                RaiseEvent Changed()
            End Set
        End Property

        <Category("Item"), Bindable(False), DesignOnly(False), DefaultValue(""), Editor(GetType(FilteredFolderEditor), GetType(System.Drawing.Design.UITypeEditor)), Description("Enter the folder"), [ReadOnly](False), Browsable(True)> _
        Public Property Folder() As String
            Get
                Return _folder
            End Get
            Set(ByVal value As String)
                _folder = value
                ' Mirror of the FileName rule: a non-Nothing folder blanks the filename.
                If _folder IsNot Nothing Then _filename = ""
                RaiseEvent Changed()
            End Set
        End Property

    End Class
''' <summary>
''' Grid editor for PlaylistItemProperties.FileName that opens a filtered file dialog.
''' </summary>
Friend Class FilteredFileNameEditor
        Inherits System.Drawing.Design.UITypeEditor

        Private ofd As New OpenFileDialog()

        ''' <summary>
        ''' Modal style makes the property grid show an ellipsis button that calls EditValue.
        ''' </summary>
        Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
            Return System.Drawing.Design.UITypeEditorEditStyle.Modal
        End Function

        Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
            ' A new dialog is created for each edit and disposed when the Using block ends.
            Using iofd As New OpenFileDialog()

                ' Preselects the current value so the dialog opens on the existing file.
                If value IsNot Nothing Then
                    iofd.FileName = value.ToString()
                End If

                ' The grid passes the edited object as context.Instance. The cast throws if this
                ' editor is attached to another type, and itm.PlaylistProperties must be
                ' non-Nothing.
                Dim itm As PlaylistItemProperties = DirectCast(context.Instance, PlaylistItemProperties)
                ' The filter follows the playlist type. For any type other than Video or Music, no
                ' filter is set and the dialog keeps its default.
                If itm.PlaylistProperties.Type = ValneRio.MileLio.Server.PlaylistType.Video Then
                    iofd.Filter = "Multimedia files|*.bmp;*.jpg;*.gif;*.png;*.ppt;*.pps;*.pptx;*.pptm;*.avi;*.wmv;*.mpeg;*.asf;*.wmd;*.mpg;*.divx;*.vob;*asx;*.wax;*.m3u;*.wvx;*.wmx;*.mid;*.m1v;*.mpa;*.mpe;*.ifo;*.asf;*.wm;*.swf|Images|*.bmp;*.jpg;*.gif;*.png|Microsoft PowerPoint presentations|*.ppt;*.pps;*.pptx;*.pptm|Video files|*.avi;*.wmv;*.mpeg;*.asf;*.wmd;*.mpg;*.divx;*.vob;*asx;*.wax;*.m3u;*.wvx;*.wmx;*.mid;*.m1v;*.mpa;*.mpe;*.ifo;*.asf;*.wm|Flash files|*.swf|All Files|*.*"
                ElseIf itm.PlaylistProperties.Type = ValneRio.MileLio.Server.PlaylistType.Music Then
                    iofd.Filter = "Music files|*.mp2;*.mp3;*.wav;*.wma|All Files|*.*"
                End If

                ' On OK the chosen path becomes the new property value.
                If iofd.ShowDialog() = DialogResult.OK Then
                    Return iofd.FileName
                End If

                ' On cancel the base UITypeEditor returns the incoming value unchanged, so the
                ' property keeps its old value.
                Return MyBase.EditValue(context, provider, value)
            End Using

        End Function
    End Class
''' <summary>
''' Grid editor for PlaylistItemProperties.Folder that opens a folder browser.
''' </summary>
Friend Class FilteredFolderEditor
        Inherits System.Drawing.Design.UITypeEditor

        Private ofd As New FolderBrowserDialog()

        Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
            Return System.Drawing.Design.UITypeEditorEditStyle.Modal
        End Function

        Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
            Using iofd As New FolderBrowserDialog()

                ' Starts the browser at the current folder when one is set.
                If value IsNot Nothing Then
                    iofd.SelectedPath = value.ToString()
                End If

                iofd.Description = "Select a folder you want to use."

                If iofd.ShowDialog() = DialogResult.OK Then
                    ' Only an OK result replaces the value. Otherwise the base editor hands back
                    ' the original.
                    Return iofd.SelectedPath
                End If

                Return MyBase.EditValue(context, provider, value)
            End Using

        End Function
    End Class
''' <summary>
''' Playlist-level settings shown in the property grid and linked to the details control through
''' PlaylistDetails.
''' </summary>
Public Class PlaylistProperties
    Public PlaylistDetails As PlaylistDetails
    Private _name As String
    Private _description As String
    ''' <summary>
    ''' These initial values are overwritten by the only constructor. Animation and animation speed
    ''' are stored but no property here exposes them.
    ''' </summary>
    Private _type As ValneRio.MileLio.Server.PlaylistType = ValneRio.MileLio.Server.PlaylistType.Video
    Private _selection As ValneRio.MileLio.Server.PlaylistSelection = ValneRio.MileLio.Server.PlaylistSelection.File
    Private _folderfiles As ValneRio.MileLio.Server.PlaylistFolderFiles = ValneRio.MileLio.Server.PlaylistFolderFiles.All
    Private _copylocal As Boolean = True
    Private _randomize As Boolean = False
    Private _advancetime As Double = 10
    Private _animation As ValneRio.MileLio.Server.PlaylistImageAnimation = ValneRio.MileLio.Server.PlaylistImageAnimation.Fade
    Private _animationspeed As ValneRio.MileLio.Server.PlaylistImageAnimationSpeed = ValneRio.MileLio.Server.PlaylistImageAnimationSpeed.Normal

    Public Event Changed()
    ''' <summary>
    ''' Raised when Selection changes, so the owner empties the item list, which no longer fits the
    ''' new selection mode.
    ''' </summary>
    Public Event ClearItemList()

    Sub New(ByVal value As ValneRio.MileLio.Server.Playlist)
        _name = value.Name
        _description = value.Description
        _type = value.Type
        ' The server values are converted to the enum types with CType before being stored.
        _selection = CType(value.Selection, ValneRio.MileLio.Server.PlaylistSelection)
        _folderfiles = CType(value.FolderFiles, ValneRio.MileLio.Server.PlaylistFolderFiles)
        _copylocal = value.CopyLocal
        _randomize = value.Randomize
        _advancetime = value.AdvanceTime
        _animation = value.Animation
        _animationspeed = value.AnimationSpeed
    End Sub

    <Category("Identification"), Bindable(False), DesignOnly(False), DefaultValue(""), Description("Enter the name of the playlist"), _
        [ReadOnly](False), Browsable(True)> _
    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
            RaiseEvent Changed()
        End Set
    End Property

    <Category("Identification"), Bindable(False), DesignOnly(False), DefaultValue(""), Description("Enter the description of the playlist"), _
        [ReadOnly](False), Browsable(True)> _
    Public Property Description() As String
        Get
            Return _description
        End Get
        Set(ByVal value As String)
            _description = value
            RaiseEvent Changed()
        End Set
    End Property

    ''' <summary>
    ''' Browsable(False) hides Type from the grid, so only code can change it.
    ''' </summary>
    <Category("Play"), Description("Enter the type of the playlist."), _
        [ReadOnly](False), DefaultValue(3), Bindable(False), DesignOnly(False), Browsable(False)> _
    Public Property Type() As ValneRio.MileLio.Server.PlaylistType
        Get
            Return _type
        End Get
        Set(ByVal value As ValneRio.MileLio.Server.PlaylistType)
            _type = value
            RaiseEvent Changed()
        End Set
    End Property

    <Category("Play"), Description("Choose Files to play individual files or select Folder to play all files of the selected folder."), _
        [ReadOnly](False), DefaultValue(3), Bindable(False), DesignOnly(False), Browsable(True)> _
    Public Property Selection() As ValneRio.MileLio.Server.PlaylistSelection
        Get
            Return _selection
        End Get
        Set(ByVal value As ValneRio.MileLio.Server.PlaylistSelection)
            ' Assigning the same value does nothing: there is no prompt and no events.
            If _selection <> value Then
                Dim i As Boolean = False
                ' Counts items in the details list box, so PlaylistDetails must already be linked.
                Dim s As Integer = PlaylistDetails.ListBoxItems.Items.Count
                ' With an empty list the change is applied without asking, for example a count of
                ' 0 sets i to True directly.
                If s > 0 Then
                    Dim l As MsgBoxResult = MsgBox("This update will clear the list of selected items in your playlist. Do you want to continue?", _
                                            MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, ccProgramName)
                    ' The change is applied only when the result is Yes. Any other answer keeps
                    ' the old selection and raises nothing.
                    If l = MsgBoxResult.Yes Then
                        i = True
                    End If
                Else
                    i = True
                End If

                If i Then
                    _selection = value
                    ' ClearItemList fires before Changed, so the list is emptied before the owner
                    ' marks the tab modified.
                    RaiseEvent ClearItemList()
                    RaiseEvent Changed()
                End If

            End If
        End Set
    End Property

    <Category("Play"), Description("Select which file(s) to play from a folder. Only applicable if Selection is set to Folders."), _
        [ReadOnly](False), DefaultValue(3), Bindable(False), DesignOnly(False), Browsable(True), DisplayName("Folder files")> _
    Public Property FolderFiles() As ValneRio.MileLio.Server.PlaylistFolderFiles
        Get
            Return _folderfiles
        End Get
        Set(ByVal value As ValneRio.MileLio.Server.PlaylistFolderFiles)
            ' No check against Selection is made here. The value is stored whatever the current
            ' selection mode.
            _folderfiles = value
            RaiseEvent Changed()
        End Set
    End Property

    <Category("Play"), Description("False to play the items of a playlist from a networked environment. True to play a local copy of the network items."), _
        [ReadOnly](False), DefaultValue(3), Bindable(False), DesignOnly(False), Browsable(True), DisplayName("Copy local")> _
    Public Property CopyLocal() As Boolean
        Get
            Return _copylocal
        End Get
        Set(ByVal value As Boolean)
            _copylocal = value
            RaiseEvent Changed()
        End Set
    End Property

    <Category("Play"), Description("Play the playlist files in random order."), _
        [ReadOnly](False), DefaultValue(3), Bindable(False), DesignOnly(False), Browsable(True)> _
    Public Property Randomize() As Boolean
        Get
            Return _randomize
        End Get
        Set(ByVal value As Boolean)
            _randomize = value
            RaiseEvent Changed()
        End Set
    End Property

    <Category("Images"), Description("How long (in seconds) should an image be displayed before going to the next file."), _
        [ReadOnly](False), DefaultValue(3), Bindable(False), DesignOnly(False), Browsable(True), DisplayName("Advance time")> _
    Public Property AdvanceTime() As Double
        Get
            Return _advancetime
        End Get
        Set(ByVal value As Double)
            ' Seconds per image. No range check is made, so zero or negative values are stored as
            ' given.
            _advancetime = value
            RaiseEvent Changed()
        End Set
    End Property
End Class
