' Receives batched server notifications on the client and turns each one into an update of the
' main form. Notifications walks a list of event objects and matches each one by runtime type. It
' then forwards the event to one of the overridden SchedulerApplication handlers, using the
' event's Action to pick add, change or delete. The handlers share one piece of state, the Main
' form reference, and each of them does nothing while it is Nothing, so Main must be assigned
' before events arrive. Structural changes are handed to the form's Thread methods, while log
' lines, playlist status and thumbnails are written straight into the form's collections, tabs and
' panels.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports ValneRio.MileLio.IServer

''' <summary>
''' The class serves as the scheduler's event sink: the base type declares the handler methods
''' overridden below, and Notifications is the entry point that routes incoming events to them.
''' </summary>
<Serializable()> _
Public Class Hoster
    Inherits SchedulerApplication

    ''' <summary>
    ''' The machine name is read once, when the instance is created, and SchedulerName returns this
    ''' stored value, so a later rename of the machine is not reflected.
    ''' </summary>
    Private _Name As String = Environment.MachineName
    ''' <summary>
    ''' Main is public and assigned from outside. The handlers test it for Nothing before touching
    ''' the form (PlayerSignalReceived instead catches the failure), so events that arrive before it
    ''' is set, or after it is cleared, are dropped.
    ''' </summary>
    Public Main As frmMain


    ''' <summary>
    ''' Items are processed in index order, so events are applied in the order they were queued. A
    ''' Nothing or empty list does nothing, and an item whose type matches no case is skipped
    ''' without notice. An exception from any handler ends the loop, so the items after the failing
    ''' one in the same batch are not applied.
    ''' </summary>
    Public Sub Notifications(ByVal al As ArrayList)
        Try
            Dim i As Integer
            Dim o As Object
            If al IsNot Nothing Then
                If al.Count > 0 Then
                    For i = 0 To al.Count - 1
                        o = al(i)
                        ' Select Case True evaluates the TypeOf tests from top to bottom and runs
                        ' the first one that matches.
                        Select Case True
                            Case TypeOf o Is MileLio.Notifications.tAssignment
                                Dim Ass As MileLio.Notifications.tAssignment
                                Ass = o
                                ' An Action value other than add, change or delete matches no
                                ' inner case, and the event is ignored.
                                Select Case Ass.Action
                                    Case MileLio.Notifications.EventAction.eaAdd
                                        AssignmentAdded(Ass.Assignment)
                                    Case MileLio.Notifications.EventAction.eaChange
                                        AssignmentChanged(Ass.Assignment)
                                    Case MileLio.Notifications.EventAction.eaDelete
                                        AssignmentDeleted(Ass.Assignment)
                                End Select
                            Case TypeOf o Is MileLio.Notifications.tLogServerMessage
                                Dim Msg As MileLio.Notifications.tLogServerMessage
                                Msg = o
                                ' EventType is passed through unchanged so that LogServerMessage
                                ' can decide whether the line also goes to the error window.
                                LogServerMessage(Msg.EventType, Msg.Message)
                            Case TypeOf o Is MileLio.Notifications.tSetSystemTime
                                Dim Msg As MileLio.Notifications.tSetSystemTime
                                Msg = o
                                SetSystemTime(Msg.Time)
                            Case TypeOf o Is MileLio.Notifications.tLogPlayerMessage
                                Dim Msg As MileLio.Notifications.tLogPlayerMessage
                                Msg = o
                                LogPlayerMessage(Msg.EventType, Msg.Player, Msg.Message)
                            Case TypeOf o Is MileLio.Notifications.tServerSettingEvent
                                Dim Msg As MileLio.Notifications.tServerSettingEvent
                                Msg = o
                                ServerSetting(Msg.Name, Msg.Value)
                            Case TypeOf o Is MileLio.Notifications.tIsAlive
                                Dim Item As MileLio.Notifications.tIsAlive
                                Item = o
                                PlayerIsAlive(Item.ID)
                            Case TypeOf o Is MileLio.Notifications.tPlayer
                                Dim Item As MileLio.Notifications.tPlayer
                                Item = o
                                Select Case Item.Action
                                    Case MileLio.Notifications.EventAction.eaAdd
                                        PlayerAdded(Item.Player)
                                    Case MileLio.Notifications.EventAction.eaChange
                                        PlayerChanged(Item.Player)
                                    Case MileLio.Notifications.EventAction.eaDelete
                                        PlayerDeleted(Item.Player)
                                End Select
                            Case TypeOf o Is MileLio.Notifications.tGroup
                                Dim Item As MileLio.Notifications.tGroup
                                Item = o
                                Select Case Item.Action
                                    Case MileLio.Notifications.EventAction.eaAdd
                                        GroupAdded(Item.Group)
                                    Case MileLio.Notifications.EventAction.eaChange
                                        GroupChanged(Item.Group)
                                    Case MileLio.Notifications.EventAction.eaDelete
                                        GroupDeleted(Item.Group)
                                End Select
                            Case TypeOf o Is MileLio.Notifications.tGroupPlayer
                                Dim Item As MileLio.Notifications.tGroupPlayer
                                Item = o
                                ' Group membership events handle only add and delete; a change
                                ' action for a membership has no case here.
                                Select Case Item.Action
                                    Case MileLio.Notifications.EventAction.eaAdd
                                        GroupPlayerAdded(Item.GroupPlayer)
                                    Case MileLio.Notifications.EventAction.eaDelete
                                        GroupPlayerDeleted(Item.GroupPlayer)
                                End Select
                            Case TypeOf o Is MileLio.Notifications.tPlaylist
                                Dim Item As MileLio.Notifications.tPlaylist
                                Item = o
                                Select Case Item.Action
                                    Case MileLio.Notifications.EventAction.eaAdd
                                        PlaylistAdded(Item.Playlist)
                                    Case MileLio.Notifications.EventAction.eaChange
                                        PlaylistChanged(Item.Playlist)
                                    Case MileLio.Notifications.EventAction.eaDelete
                                        PlaylistDeleted(Item.Playlist)
                                End Select
                            Case TypeOf o Is MileLio.Notifications.tPlaylistItem
                                Dim Item As MileLio.Notifications.tPlaylistItem
                                Item = o
                                Select Case Item.Action
                                    Case MileLio.Notifications.EventAction.eaAdd
                                        PlaylistItemAdded(Item.PlaylistItem)
                                    Case MileLio.Notifications.EventAction.eaChange
                                        PlaylistItemChanged(Item.PlaylistItem)
                                    Case MileLio.Notifications.EventAction.eaDelete
                                        PlaylistItemDeleted(Item.PlaylistItem)
                                End Select
                            Case TypeOf o Is MileLio.Notifications.tPlayerPlaylistInfo
                                Dim Item As MileLio.Notifications.tPlayerPlaylistInfo
                                Item = o
                                ' The status fields are passed as separate arguments, so
                                ' PlayerPlaylistInfo can copy each one onto the cached player and
                                ' onto any open tab for that player.
                                PlayerPlaylistInfo( _
                                            Item.Player, _
                                            Item.CurrentPlaylistName, _
                                            Item.CurrentPlaylistFileName, _
                                            Item.CurrentPlaylistSequence, _
                                            Item.NextPlaylistName, _
                                            Item.NextPlaylistAt _
                                           )
                            Case TypeOf o Is MileLio.Notifications.tTicker
                                Dim Item As MileLio.Notifications.tTicker
                                Item = o
                                Select Case Item.Action
                                    Case MileLio.Notifications.EventAction.eaAdd
                                        TickerAdded(Item.Ticker)
                                    Case MileLio.Notifications.EventAction.eaChange
                                        TickerChanged(Item.Ticker)
                                    Case MileLio.Notifications.EventAction.eaDelete
                                        TickerDeleted(Item.Ticker)
                                End Select
                            Case TypeOf o Is MileLio.Notifications.tTickerTextChanged
                                Dim Item As MileLio.Notifications.tTickerTextChanged
                                Item = o
                            Case TypeOf o Is MileLio.Notifications.tPlayerThumbnail
                                Dim Item As MileLio.Notifications.tPlayerThumbnail
                                Item = o
                                PlayerThumbnail(Item.Player, Item.Thumbnail)
                            Case TypeOf o Is MileLio.Notifications.tAssignment
                                Dim Item As MileLio.Notifications.tAssignment
                                Item = o
                                Select Case Item.Action
                                    Case MileLio.Notifications.EventAction.eaAdd
                                        AssignmentAdded(Item.Assignment)
                                    Case MileLio.Notifications.EventAction.eaChange
                                        AssignmentChanged(Item.Assignment)
                                    Case MileLio.Notifications.EventAction.eaDelete
                                        AssignmentDeleted(Item.Assignment)
                                End Select
                            Case TypeOf o Is MileLio.Notifications.tPlayerConnected
                                Dim Item As MileLio.Notifications.tPlayerConnected
                                Item = o
                                PlayerConnected(Item.ID)
                            Case TypeOf o Is MileLio.Notifications.tPlayerDisconnected
                                Dim Item As MileLio.Notifications.tPlayerDisconnected
                                Item = o
                                PlayerDisconnected(Item.ID)
                        End Select
                    Next
                End If
            End If
        Catch ex As Exception
            ' MsgBox is modal, so the thread running Notifications waits here until the user
            ' dismisses the box.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, modProductInfo.ccProgramName)
        End Try
    End Sub

    Public Overrides ReadOnly Property SchedulerName() As String
        Get
            Return _Name
        End Get
    End Property

    ''' <summary>
    ''' Every message goes to the server application output. Error-type messages are also copied to
    ''' the shared error window with a "Server: " prefix, which keeps them apart from player errors
    ''' in that window.
    ''' </summary>
    Public Overrides Sub LogServerMessage(ByVal EventType As System.Diagnostics.EventLogEntryType, ByVal s As String)

        If Main IsNot Nothing Then

            Main.OutputServerApplication.Add(s)
            If EventType = EventLogEntryType.Error Then
                Main.OutputWindowErrors.Add("Server: " + s)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Errors are first copied to the shared error window under the player's name. The message is
    ''' then routed to each output window whose PlayerID equals the DBID of a player with that name.
    ''' The name match ignores case because both sides are upper-cased, so "lobby" and "Lobby"
    ''' match.
    ''' </summary>
    Public Overrides Sub LogPlayerMessage(ByVal EventType As System.Diagnostics.EventLogEntryType, ByVal name As String, ByVal s As String)
        If Main IsNot Nothing Then
            Dim al As Collection
            Dim o As Server.Player
            ' This return comes before the error-window step, so while the player collection is
            ' Nothing, even error messages from players are not shown anywhere.
            If Main._players Is Nothing Then
                Return
            End If
            Dim oo As Server.Player = Nothing

            If Main IsNot Nothing AndAlso EventType = EventLogEntryType.Error Then
                Main.OutputWindowErrors.Add(name + ": " + s)
            End If

            Dim oPlayer As Server.Player
            al = New Collection
            Dim x As Integer
            ' The collection is 1-based, so the loop runs from 1 to Count. Entries that are
            ' Nothing are left out of the snapshot, so the next loop can read o.Name without a
            ' null check.
            For x = 1 To Main._players.Count
                oPlayer = Main._players.Item(x)
                If oPlayer IsNot Nothing Then al.Add(oPlayer)
            Next

            ' Upper-casing the parameter once lets the loop compare it against each upper-cased
            ' player name.
            name = name.ToUpper

            ' If several players share the name, each of them gets the message in its own window.
            For Each o In al
                If o.Name.ToUpper = name Then
                    'update window
                    Dim oTabPage As TabPage
                    For Each oTabPage In Main.TabControlOutputs.TabPages
                        Dim oControl As Control
                        For Each oControl In oTabPage.Controls
                            If TypeOf oControl Is OutputWindow Then
                                Dim oOutputWindow As OutputWindow
                                oOutputWindow = oControl
                                If oOutputWindow.PlayerID = o.DBID Then
                                    oOutputWindow.Add(s)
                                    ' Exit For leaves only the control loop of the current tab
                                    ' page; the tab loop continues, so a matching window on
                                    ' another tab also receives the line.
                                    Exit For
                                End If
                            End If
                        Next
                    Next
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Failures from the time sync are reported in the scheduler's output window.
    ''' </summary>
    Public Overrides Sub SetSystemTime(ByVal value As DateTime)
        ' The exception is caught here so that a failed time sync does not reach Notifications and
        ' cancel the rest of the batch. When Main is Nothing, the failure is discarded.
        Try
            TimeSyncronise.ServerSystemTime(value)
        Catch ex As Exception
            If Main IsNot Nothing Then Main.OutputWindowApplication.Add("Error setting system time: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a node from the player's DBID and tests the players tree with it. When the test
    ''' reports no such node, the form adds the player through AddPlayerThread after an audible
    ''' beep.
    ''' </summary>
    Public Overrides Sub PlayerAdded(ByVal value As IServer.Player)
        Dim oTreeNode As TreeNode
        If Main IsNot Nothing AndAlso Main.tvPlayers IsNot Nothing Then
            'update treeview
            oTreeNode = New TreeNode(value.DBID)
            If Not Main.tvPlayers.Nodes.Contains(oTreeNode) Then
                Beep()
                Main.AddPlayerThread(value)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Looks up the tree node by DBID. The change goes to ChangePlayerThread only when a node is
    ''' found, so a change for a player not yet in the tree is dropped rather than added.
    ''' </summary>
    Public Overrides Sub PlayerChanged(ByVal value As IServer.Player)

        Dim oTreeNode As TreeNode

        If Main IsNot Nothing AndAlso Main.tvPlayers IsNot Nothing Then
            'update treeview
            oTreeNode = Main.tvPlayers.Nodes(value.DBID)
            If oTreeNode IsNot Nothing Then
                Main.ChangePlayerThread(value)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Deletion is forwarded only when the tree holds a node for the DBID; DeletePlayerThread on
    ''' the form performs the removal.
    ''' </summary>
    Public Overrides Sub PlayerDeleted(ByVal value As IServer.Player)
        If Main IsNot Nothing AndAlso Main.tvPlayers IsNot Nothing Then
            'update treeview
            Dim oTreeNode As TreeNode = Main.tvPlayers.Nodes(value.DBID)
            If oTreeNode IsNot Nothing Then
                Main.DeletePlayerThread(value)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Groups live in the same tree as players, so the test runs against tvPlayers, and new groups
    ''' are added through AddGroupThread.
    ''' </summary>
    Public Overrides Sub GroupAdded(ByVal value As IServer.Group)
        If Main IsNot Nothing AndAlso Main.tvPlayers IsNot Nothing Then
            'update treeview
            Dim oTreeNode As TreeNode = New TreeNode(value.DBID)
            If Not Main.tvPlayers.Nodes.Contains(oTreeNode) Then
                Main.AddGroupThread(value)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same lookup rule as PlayerChanged: a group change is forwarded only for a group already
    ''' present in the tree.
    ''' </summary>
    Public Overrides Sub GroupChanged(ByVal value As IServer.Group)
        If Main IsNot Nothing AndAlso Main.tvPlayers IsNot Nothing Then
            'update treeview
            Dim oTreeNode As TreeNode = Main.tvPlayers.Nodes(value.DBID)
            If Not oTreeNode Is Nothing Then
                Main.ChangeGroupThread(value)
            End If
        End If
    End Sub

    ''' <summary>
    ''' A group is removed through DeleteGroupThread only when its node is found in tvPlayers.
    ''' </summary>
    Public Overrides Sub GroupDeleted(ByVal value As IServer.Group)
        If Main IsNot Nothing AndAlso Main.tvPlayers IsNot Nothing Then
            'update treeview
            Dim oTreeNode As TreeNode = Main.tvPlayers.Nodes(value.DBID)
            If oTreeNode IsNot Nothing Then
                Main.DeleteGroupThread(value)
            End If
        End If

    End Sub

    Public Overrides Sub GroupPlayerAdded(ByVal value As IServer.GroupPlayer)
        If Main IsNot Nothing Then
        End If
    End Sub

    Public Overrides Sub GroupPlayerDeleted(ByVal value As IServer.GroupPlayer)
    End Sub

    ''' <summary>
    ''' Playlists sit under two root nodes of the playlist tree: index 1 holds media playlists and
    ''' index 0 holds command playlists, so the lookup branch follows the playlist's Type. A Type
    ''' other than these two leaves oTreeNode unassigned.
    ''' </summary>
    Public Overrides Sub PlaylistAdded(ByVal value As IServer.Playlist)
        If Main IsNot Nothing AndAlso Main.tvPlaylists IsNot Nothing Then
            Dim oTreeNode As TreeNode
            'update treeview
            If value.Type = PlaylistType.ptMedia Then
                oTreeNode = Main.tvPlaylists.Nodes(1).Nodes(value.DBID)
            ElseIf value.Type = PlaylistType.ptCommand Then
                oTreeNode = Main.tvPlaylists.Nodes(0).Nodes(value.DBID)
            End If
            If Not Main.tvPlaylists.Nodes.Contains(oTreeNode) Then
                Main.AddPlaylistThread(value)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Uses the same type-based lookup as PlaylistAdded. oTreeNode starts as Nothing, so a playlist
    ''' of any other type, or one not found under its root, is ignored.
    ''' </summary>
    Public Overrides Sub PlaylistChanged(ByVal value As IServer.Playlist)
        If Main IsNot Nothing AndAlso Main.tvPlaylists IsNot Nothing Then
            Dim oTreeNode As TreeNode
            oTreeNode = Nothing
            If value.Type = PlaylistType.ptMedia Then
                oTreeNode = Main.tvPlaylists.Nodes(1).Nodes(value.DBID)
            ElseIf value.Type = PlaylistType.ptCommand Then
                oTreeNode = Main.tvPlaylists.Nodes(0).Nodes(value.DBID)
            End If
            If Not oTreeNode Is Nothing Then
                Main.ChangePlaylistThread(value)


            End If
        End If
    End Sub

    ''' <summary>
    ''' A playlist is removed through DeletePlaylistThread only when it is found under the root node
    ''' for its type.
    ''' </summary>
    Public Overrides Sub PlaylistDeleted(ByVal value As IServer.Playlist)
        If Main IsNot Nothing AndAlso Main.tvPlaylists IsNot Nothing Then
            Dim oTreeNode As TreeNode
            'update treeview
            If value.Type = PlaylistType.ptMedia Then
                oTreeNode = Main.tvPlaylists.Nodes(1).Nodes(value.DBID)
            ElseIf value.Type = PlaylistType.ptCommand Then
                oTreeNode = Main.tvPlaylists.Nodes(0).Nodes(value.DBID)
            End If
            If oTreeNode IsNot Nothing Then
                Main.DeletePlaylistThread(value)
            End If
        End If
    End Sub

    Public Overrides Sub PlaylistItemAdded(ByVal value As IServer.PlayListItem)
        If Main IsNot Nothing Then
        End If
    End Sub

    Public Overrides Sub PlaylistItemChanged(ByVal value As IServer.PlayListItem)
        If Main IsNot Nothing Then
        End If
    End Sub

    Public Overrides Sub PlaylistItemDeleted(ByVal value As IServer.PlayListItem)
        If Main IsNot Nothing Then
        End If
    End Sub

    ''' <summary>
    ''' Copies the player's current and next playlist status into two places. The first is the
    ''' cached Server.Player in Main._players with the same DBID; the second is each PlayerTab page
    ''' whose player has that DBID. Any exception is swallowed, so a failure here never reaches
    ''' Notifications.
    ''' </summary>
    Public Overrides Sub PlayerPlaylistInfo(ByVal value As MileLio.IServer.Player, ByVal CurrentPlaylist As String, ByVal CurrentPlaylistFilename As String, ByVal CurrentPlaylistSequence As String, ByVal NextPlaylist As String, ByVal NextPlaylistAt As Date)
        Try
            If Not Main Is Nothing AndAlso Not Main._players Is Nothing Then
                'update treeview
                Dim al As Collection
                Dim o As Server.Player
                al = New Collection
                Dim i As Integer
                Dim pl As Server.Player
                ' Takes a snapshot of the non-Nothing players, as LogPlayerMessage does, so the
                ' next loop can read DBID without a null check.
                For i = 1 To Main._players.Count
                    pl = Main._players.Item(i)
                    If Not pl Is Nothing Then
                        al.Add(pl)
                    End If
                Next

                For Each o In al

                    If o.DBID = value.DBID Then
                        o.CurrentPlaylist = CurrentPlaylist
                        o.CurrentPlaylistFilename = CurrentPlaylistFilename
                        o.CurrentPlaylistSequence = CurrentPlaylistSequence
                        o.NextPlaylist = NextPlaylist
                        o.NextPlaylistAt = NextPlaylistAt
                        ' DBIDs are treated as unique in the collection, so the first match ends
                        ' the search.
                        Exit For
                    End If

                Next

                If Main.TabControlMain IsNot Nothing Then
                    Dim oTabPage As TabPage
                    ' Unlike the loop above, this loop does not stop at the first match, so every
                    ' open tab for the player is updated.
                    For Each oTabPage In Main.TabControlMain.TabPages
                        If TypeOf oTabPage Is PlayerTab Then
                            Dim oPlayerTab As PlayerTab
                            oPlayerTab = oTabPage
                            Dim oPlayer As Server.Player
                            oPlayer = oPlayerTab.Player
                            If oPlayer.DBID = value.DBID Then
                                oPlayerTab.CurrentPlaylist = CurrentPlaylist
                                oPlayerTab.CurrentPlaylistFilename = CurrentPlaylistFilename
                                oPlayerTab.CurrentPlaylistSequence = CurrentPlaylistSequence
                                oPlayerTab.NextPlaylist = NextPlaylist
                                oPlayerTab.NextPlaylistAt = NextPlaylistAt
                            End If
                        End If
                    Next
                End If
            End If
        Catch
            'e.g. dispose exceptions during app close
        End Try
    End Sub


    ''' <summary>
    ''' Turns the serialized thumbnail bytes into a Bitmap and replaces the cached entry for the
    ''' player, keyed by DBID. It then pushes the image to the matching control in FlowLayoutPanel1
    ''' and to the first matching player tab. All of this runs under a lock on the thumbnail
    ''' collection, so concurrent thumbnail events update the cache one at a time.
    ''' </summary>
    Public Overrides Sub PlayerThumbnail(ByVal value As ValneRio.MileLio.IServer.Player, ByVal Thumbnail() As Byte)
        If Main IsNot Nothing Then
            If Main._playerThumbnails IsNot Nothing Then
                ' The lock is held on the collection object itself, so other code that locks the
                ' same collection waits until the cache and the UI have both been updated.
                SyncLock Main._playerThumbnails
                    Dim ctThumbnail As Bitmap = Nothing
                    Dim ms As New IO.MemoryStream(Thumbnail)
                    Dim bFormatter As New BinaryFormatter
                    ' The binder limits deserialization to Bitmap and Byte(). Any other type named
                    ' in the stream makes Deserialize throw, and the method then exits before the
                    ' cache or the UI is touched.
                    bFormatter.Binder = New ThumbnailBinder
                    ctThumbnail = CType(bFormatter.Deserialize(ms), Bitmap)

                    'update collection
                    If Main._playerThumbnails.Contains(value.DBID) Then
                        LogDebug("PlayerThumbnail x1 " & value.DBID)
                        Main._playerThumbnails.Remove(value.DBID)
                    End If
                    Dim pt As New clsThumbnailInfo
                    pt.DBID = value.DBID
                    pt.Image = ctThumbnail
                    LogDebug("PlayerThumbnail x2 " & value.DBID & " " & value.Name & " " & pt.LastUpdated.ToString)
                    If Main._playerThumbnails.Contains(value.DBID) Then
                        LogDebug("PlayerThumbnail x3 " & value.DBID)
                        Main._playerThumbnails.Remove(value.DBID)
                    End If
                    LogDebug("PlayerThumbnail x4 " & value.DBID)
                    Main._playerThumbnails.Add(pt, value.DBID)

                    If Main.FlowLayoutPanel1 IsNot Nothing Then
                        Dim pts As PlayerThumbnail
                        For Each pts In Main.FlowLayoutPanel1.Controls
                            ' Each thumbnail control's Tag holds its player's DBID, and the first
                            ' control that matches receives the new image.
                            If pts.Tag = value.DBID Then
                                LogDebug("Playerthumbnail set in hoster " & value.DBID.ToString)
                                pts.Thumbnail = ctThumbnail
                                Exit For
                            End If
                        Next

                    End If
                    If Main.TabControlMain Is Nothing = False Then
                        Dim oTabPage As TabPage
                        For Each oTabPage In Main.TabControlMain.TabPages
                            If TypeOf oTabPage Is PlayerTab Then
                                Dim oPlayerTab As PlayerTab
                                oPlayerTab = oTabPage
                                Dim oPlayer As Server.Player
                                oPlayer = oPlayerTab.Player
                                ' Only the first player tab that matches receives the image,
                                ' because Exit For ends the tab loop.
                                If oPlayer.DBID = value.DBID Then
                                    oPlayerTab.Thumbnail = ctThumbnail
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                End SyncLock
            End If
        End If
    End Sub

    ''' <summary>
    ''' Resolves type names for the thumbnail deserializer while ignoring the assembly name. Bitmap
    ''' and Byte() are the two names it maps, and any other name raises a SerializationException,
    ''' which ends the Deserialize call that uses this binder.
    ''' </summary>
    Private Class ThumbnailBinder
        Inherits SerializationBinder

        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            If typeName = GetType(Bitmap).FullName Then
                Return GetType(Bitmap)
            End If
            ' Byte() is accepted along with Bitmap because the Bitmap's serialized form may carry
            ' its image data as a byte array.
            If typeName = GetType(Byte()).FullName Then
                Return GetType(Byte())
            End If
            Throw New SerializationException("Unexpected type in thumbnail data: " & typeName)
        End Function
    End Class

    ''' <summary>
    ''' Tickers follow the same tree pattern as players and groups, using tvTickers and the ticker
    ''' Thread methods on the form.
    ''' </summary>
    Public Overrides Sub TickerAdded(ByVal value As IServer.Ticker)
        Dim oTreeNode As TreeNode
        If Main IsNot Nothing AndAlso Main.tvTickers IsNot Nothing Then
            'update treeview
            oTreeNode = New TreeNode(value.DBID)
            If Not Main.tvTickers.Nodes.Contains(oTreeNode) Then
                Main.AddTickerThread(value)
            End If
        End If
    End Sub

    ''' <summary>
    ''' A ticker change is forwarded only for a ticker whose node is already in tvTickers.
    ''' </summary>
    Public Overrides Sub TickerChanged(ByVal value As IServer.Ticker)
        If Main IsNot Nothing AndAlso Main.tvTickers IsNot Nothing Then
            'update treeview
            Dim oTreeNode As TreeNode = Main.tvTickers.Nodes(value.DBID)
            If Not oTreeNode Is Nothing Then
                Main.ChangeTickerThread(value)
            End If
        End If
    End Sub

    ''' <summary>
    ''' A ticker is removed through DeleteTickerThread only when its node is found in tvTickers.
    ''' </summary>
    Public Overrides Sub TickerDeleted(ByVal value As IServer.Ticker)
        If Main IsNot Nothing AndAlso Main.tvTickers IsNot Nothing Then
            'update treeview
            Dim oTreeNode As TreeNode = Main.tvTickers.Nodes(value.DBID)
            If oTreeNode IsNot Nothing Then
                Main.DeleteTickerThread(value)
            End If
        End If

    End Sub

    Public Overrides Sub TextMessageAdded(ByVal value As IServer.TextMessage)
    End Sub

    Public Overrides Sub TextMessageChanged(ByVal value As IServer.TextMessage)
    End Sub

    Public Overrides Sub TextMessageDeleted(ByVal value As IServer.TextMessage)
    End Sub

    Public Overrides Sub TextMessageAssignmentAdded(ByVal value As IServer.TextMessageAssignment)
    End Sub

    Public Overrides Sub TextMessageAssignmentChanged(ByVal value As IServer.TextMessageAssignment)
    End Sub

    Public Overrides Sub TextMessageAssignmentDeleted(ByVal value As IServer.TextMessageAssignment)
    End Sub

    ''' <summary>
    ''' Assignment events go straight to the form with no tree lookup, so handling of duplicate or
    ''' unknown assignments rests with AddAssignmentThread and the two methods that follow.
    ''' </summary>
    Public Overrides Sub AssignmentAdded(ByVal value As IServer.Assignment)
        If Main IsNot Nothing Then
            Main.AddAssignmentThread(value)
        End If
    End Sub

    Public Overrides Sub AssignmentChanged(ByVal value As IServer.Assignment)
        If Main IsNot Nothing Then
            Main.ChangeAssignmentThread(value)
        End If
    End Sub

    Public Overrides Sub AssignmentDeleted(ByVal value As IServer.Assignment)
        If Main IsNot Nothing Then
            Main.DeleteAssignmentThread(value)
        End If
    End Sub

    ''' <summary>
    ''' The name and value are ignored: any setting event makes the form reload all server settings,
    ''' so several setting events in one batch cause several full reloads.
    ''' </summary>
    Public Overrides Sub ServerSetting(ByVal name As String, ByVal value As Object)
        If Not Main Is Nothing Then
            Main.GetServerSettings()
        End If
    End Sub

    ''' <summary>
    ''' Shared by the alive and connected events. It does not test Main; a Nothing Main, or any
    ''' error in the form's handler, is caught and written to the debug log, so it does not cancel
    ''' the rest of the batch.
    ''' </summary>
    Private Sub PlayerSignalReceived(ByVal id As Double)
        Try
            Main.PlayerSignalReceived(id)
        Catch ex As Exception
            LogDebug("PlayerSignalReceived error: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' An alive signal and a connect are handled the same way: both pass the player id to
    ''' PlayerSignalReceived.
    ''' </summary>
    Public Overrides Sub PlayerIsAlive(ByVal id As Double)
        PlayerSignalReceived(id)
    End Sub

    Public Overrides Sub PlayerConnected(ByVal id As Double)
        PlayerSignalReceived(id)
    End Sub

    ''' <summary>
    ''' Undoes what the player's signals and thumbnails set up on screen. It drops the player's
    ''' alive timestamp and clears the image from the thumbnail panel and from the first matching
    ''' player tab. The cached entry in _playerThumbnails is kept, so the next PlayerThumbnail call
    ''' replaces it as usual.
    ''' </summary>
    Public Overrides Sub PlayerDisconnected(ByVal id As Double)
        If Main IsNot Nothing AndAlso Main._playerAliveTimestamps IsNot Nothing Then
            If Main._playerAliveTimestamps.Contains(id) Then
                'remove player from collection
                Main._playerAliveTimestamps.Remove(CStr(id))
            End If
            If Main.FlowLayoutPanel1 IsNot Nothing Then
                Dim pts As PlayerThumbnail

                For Each pts In Main.FlowLayoutPanel1.Controls
                    ' Thumbnail controls are matched by Tag against the numeric id, which is the
                    ' same DBID key that PlayerThumbnail uses for its match.
                    If pts.Tag = id Then
                        LogDebug("Playerthumbnail set in playerdisconnected")
                        pts.Thumbnail = Nothing
                        Exit For
                    End If
                Next
            End If
            If Main.TabControlMain Is Nothing = False Then
                Dim oTabPage As TabPage
                For Each oTabPage In Main.TabControlMain.TabPages
                    If TypeOf oTabPage Is PlayerTab Then
                        Dim oPlayerTab As PlayerTab
                        oPlayerTab = oTabPage
                        Dim oPlayer As Server.Player
                        oPlayer = oPlayerTab.Player
                        If oPlayer.DBID = id Then
                            oPlayerTab.Thumbnail = Nothing
                            Exit For
                        End If
                    End If
                Next
            End If
        End If
    End Sub

End Class
