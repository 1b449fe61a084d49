''' <summary>
''' Keeps fixed user-facing texts and sizes as module constants: server status messages, save and
''' delete confirmation prompts, the tab marker for unsaved changes, file dialog filters and
''' thumbnail dimensions.
''' </summary>
Friend Module modConst
    Public Const ServerStatusDisconnected As String = "Disconnected from server"
    Public Const ServerStatusConnected As String = "Connected to server"
    Public Const ccSaveChanges As String = "Do you want to save the changes?"
    Public Const ccDeleteItem1 As String = "Are you sure to delete %1?"
    Public Const ccDeleteItem2 As String = "Are you sure to delete %1 %2?"
    Public Const ccDeleteItem3 As String = "Are you sure to delete all assignments?"
    Public Const ccModifiedTabIndicator As String = " *"
    Public Const ccFolderBrowseTitle As String = "Select a folder you want to use."

    ''' <summary>
    ''' Dialog filter text alternates description and pattern list separated by bars, so this gives
    ''' six choices; the first, "Multimedia files", joins the image, presentation, video and Flash
    ''' patterns that follow.
    ''' </summary>
    Public Const ccOpenFileDialogueVideo As String = "Multimedia files|*.bmp;*.jpg;*.gif;*.png;*.ppt;*.pps;*.pptx;*.pptm;*.avi;*.wmv;*.mpeg;*.asf;*.wmd;*.mpg;*.divx;*.vob;*asx;*.wax;*.m3u;*.wvx;*.wmx;*.mid;*.m1v;*.mpa;*.mpe;*.ifo;*.asf;*.wm;*.swf|Images|*.bmp;*.jpg;*.gif;*.png|Microsoft PowerPoint presentations|*.ppt;*.pps;*.pptx;*.pptm|Video files|*.avi;*.wmv;*.mpeg;*.asf;*.wmd;*.mpg;*.divx;*.vob;*asx;*.wax;*.m3u;*.wvx;*.wmx;*.mid;*.m1v;*.mpa;*.mpe;*.ifo;*.asf;*.wm|Flash files|*.swf|All Files|*.*"
    Public Const ccOpenFileDialogueAudio As String = "Music files|*.mp2;*.mp3;*.wav;*.wma|All Files|*.*"


    Public Const ccPlayerThumbnailCurrentPlaylist As String = "Retrieving current playlist"
    Public Const ccPlayerThumbnailNextPlaylist As String = "Retrieving next playlist"
    Public Const ccPlayerThumbnailFilename As String = ""
    Public Const ccPlayerThumbnailSequence As String = ""

    ''' <summary>
    ''' 80 by 60 and the player size below share a 4:3 ratio.
    ''' </summary>
    Public Const ccMainThumbnailSizeWidth As Integer = 80
    Public Const ccMainThumbnailSizeHeight As Integer = 60

    Public Const ccMainPlayerThumbnailSizeWidth As Integer = 4 * 50 ' 200
    ''' <summary>
    ''' 4 * 37.5 evaluates to 150, so the player thumbnail is 200 by 150, four times each side of
    ''' the 50 by 37.5 base.
    ''' </summary>
    Public Const ccMainPlayerThumbnailSizeHeight As Integer = 4 * 37.5 ' 150

End Module
