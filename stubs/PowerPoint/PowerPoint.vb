' Stand-in for Microsoft PowerPoint, reached through its interop library (Microsoft.Office.Interop.PowerPoint)
' and created by CreateObject("PowerPoint.Application"). PowerPoint is a whole host program that cannot run
' here, so this is a plain stand-in that renders nothing: presentations open from their files (the file is
' recorded; a .pptx/.ppsx counts its slides, any other non-empty file has one slide), keep their tags and
' settings in memory, and a slide show is a window object whose view steps through the visible slides on
' their advance times (when set to use slide timings), loops or ends, and raises SlideShowNextSlide and
' SlideShowEnd. Quit closes everything; the application answers no call afterwards.
Imports System.Collections.Generic
Imports System.IO
Imports System.IO.Compression
Imports System.Runtime.InteropServices
Imports System.Threading
Imports Microsoft.Office.Core

Namespace Microsoft.Office.Interop.PowerPoint

    Public Enum PpSlideShowType
        ppShowTypeSpeaker = 1
    End Enum

    Public Enum PpSlideShowAdvanceMode
        ppSlideShowUseSlideTimings = 2
    End Enum

    Public Enum PpSlideShowPointerType
        ppSlideShowPointerAlwaysHidden = 3
        ppSlideShowPointerAutoArrow = 4
    End Enum

    Public Enum PpSlideShowState
        ppSlideShowRunning = 1
        ppSlideShowPaused = 2
        ppSlideShowDone = 5
    End Enum

    Public Enum MsoAnimEffect
        msoAnimEffectAppear = 1
    End Enum

    Public Enum MsoAnimateByLevel
        msoAnimateLevelNone = 0
    End Enum

    Public Enum MsoAnimTriggerType
        msoAnimTriggerOnPageClick = 1
    End Enum

    <ProgId("PowerPoint.Application")>
    Public Class Application
        Friend ReadOnly SyncRoot As New Object
        Private ReadOnly _presentations As Presentations
        Private ReadOnly _windows As SlideShowWindows
        Private _quit As Boolean

        Public Event SlideShowEnd(ByVal Pres As Presentation)
        Public Event SlideShowNextSlide(ByVal Wn As SlideShowWindow)

        Public Sub New()
            _presentations = New Presentations(Me)
            _windows = New SlideShowWindows(Me)
        End Sub

        Public ReadOnly Property Presentations As Presentations
            Get
                CheckRunning()
                Return _presentations
            End Get
        End Property

        Public ReadOnly Property SlideShowWindows As SlideShowWindows
            Get
                CheckRunning()
                Return _windows
            End Get
        End Property

        Public Property ShowStartupDialog As MsoTriState = MsoTriState.msoTrue
        Public Property Visible As MsoTriState = MsoTriState.msoFalse

        ''' <summary>Ends every show, closes every presentation and shuts the application down.</summary>
        Public Sub Quit()
            CheckRunning()
            For i As Integer = _presentations.Count To 1 Step -1
                _presentations(i).Close()
            Next
            _quit = True
        End Sub

        Friend Sub CheckRunning()
            If _quit Then Throw New COMException("The object invoked has disconnected from its clients.", &H80010108)
        End Sub

        Friend Sub RaiseSlideShowEnd(ByVal p As Presentation)
            RaiseEvent SlideShowEnd(p)
        End Sub

        Friend Sub RaiseSlideShowNextSlide(ByVal w As SlideShowWindow)
            RaiseEvent SlideShowNextSlide(w)
        End Sub
    End Class

    ''' <summary>A 1-based collection as Office has them; reads and changes share the application's lock.</summary>
    Public MustInherit Class OfficeCollection(Of T)
        Friend ReadOnly List As New List(Of T)
        Friend ReadOnly Lock As Object

        Friend Sub New(ByVal lock As Object)
            Me.Lock = lock
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                SyncLock Lock
                    Return List.Count
                End SyncLock
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As T
            Get
                SyncLock Lock
                    If Index < 1 OrElse Index > List.Count Then Throw New ArgumentOutOfRangeException(NameOf(Index), Index, "Integer out of range.")
                    Return List(Index - 1)
                End SyncLock
            End Get
        End Property
    End Class

    Public Class Presentations
        Inherits OfficeCollection(Of Presentation)
        Private ReadOnly _app As Application

        Friend Sub New(ByVal app As Application)
            MyBase.New(app.SyncRoot)
            _app = app
        End Sub

        ''' <summary>Opens a presentation file; the read-only, untitled and window flags change nothing here.</summary>
        Public Function Open(ByVal FileName As String, Optional ByVal [ReadOnly] As MsoTriState = MsoTriState.msoFalse,
                             Optional ByVal Untitled As MsoTriState = MsoTriState.msoFalse,
                             Optional ByVal WithWindow As MsoTriState = MsoTriState.msoTrue) As Presentation
            _app.CheckRunning()
            If Not File.Exists(FileName) Then Throw New FileNotFoundException("PowerPoint could not open the file.", FileName)
            ' Only the slide count comes from the file. Every slide starts with no shapes and
            ' default transition settings, whereas PowerPoint loads each slide's shapes, advance
            ' timings and hidden flags from the file.
            Dim p As New Presentation(_app, Path.GetFullPath(FileName), CountSlides(FileName))
            SyncLock Lock
                List.Add(p)
            End SyncLock
            Return p
        End Function

        ''' <summary>A .pptx/.ppsx package holds one ppt/slides/slideN.xml part per slide; other files count as one slide unless empty.</summary>
        Private Shared Function CountSlides(ByVal fileName As String) As Integer
            Try
                Using z As ZipArchive = ZipFile.OpenRead(fileName)
                    Dim n As Integer
                    For Each e As ZipArchiveEntry In z.Entries
                        If e.FullName.StartsWith("ppt/slides/slide", StringComparison.OrdinalIgnoreCase) AndAlso e.FullName.EndsWith(".xml", StringComparison.OrdinalIgnoreCase) Then n += 1
                    Next
                    Return n
                End Using
            Catch ex As InvalidDataException
                Return If(New FileInfo(fileName).Length > 0, 1, 0)
            End Try
        End Function
    End Class

    Public Class Presentation
        Private ReadOnly _app As Application

        Friend Sub New(ByVal app As Application, ByVal fullName As String, ByVal slideCount As Integer)
            _app = app
            Me.FullName = fullName
            Slides = New Slides(app.SyncRoot)
            For i As Integer = 1 To slideCount
                Slides.List.Add(New Slide(app.SyncRoot))
            Next
            TitleMaster = New Master(app.SyncRoot)
            SlideShowSettings = New SlideShowSettings(app, Me)
        End Sub

        Friend ReadOnly Property Application As Application
            Get
                Return _app
            End Get
        End Property

        Public ReadOnly Property FullName As String
        ''' <summary>
        ''' Saved stays msoTrue in this stub whatever is changed, whereas PowerPoint clears it once
        ''' the presentation is edited.
        ''' </summary>
        Public Property Saved As MsoTriState = MsoTriState.msoTrue
        Public ReadOnly Property HasTitleMaster As MsoTriState = MsoTriState.msoFalse
        ''' <summary>
        ''' A Master object is always handed out here even though HasTitleMaster is fixed at
        ''' msoFalse. PowerPoint raises an error when TitleMaster is read on a presentation that has
        ''' no title master.
        ''' </summary>
        Public ReadOnly Property TitleMaster As Master
        Public ReadOnly Property Slides As Slides
        ''' <summary>
        ''' The slide size is fixed at 720 by 540 points whatever the file holds, whereas PowerPoint
        ''' reports the slide size saved in the presentation.
        ''' </summary>
        Public ReadOnly Property PageSetup As New PageSetup
        Public ReadOnly Property Tags As New Tags
        Public ReadOnly Property SlideShowSettings As SlideShowSettings

        ''' <summary>Ends this presentation's shows (each raises SlideShowEnd) and closes it.</summary>
        Public Sub Close()
            _app.CheckRunning()
            Dim windows As SlideShowWindows = _app.SlideShowWindows
            For i As Integer = windows.Count To 1 Step -1
                Dim w As SlideShowWindow = windows(i)
                If w.Presentation Is Me Then w.View.Exit()
            Next
            SyncLock _app.SyncRoot
                _app.Presentations.List.Remove(Me)
            End SyncLock
        End Sub
    End Class

    Public Class PageSetup
        Public Property SlideWidth As Single = 720
        Public Property SlideHeight As Single = 540
    End Class

    ''' <summary>Named string values kept with a presentation; PowerPoint stores tag names in upper case.</summary>
    Public Class Tags
        Private ReadOnly _names As New List(Of String)
        Private ReadOnly _values As New List(Of String)

        Public ReadOnly Property Count As Integer
            Get
                Return _names.Count
            End Get
        End Property

        Public Function Name(ByVal Index As Integer) As String
            Return _names(Index - 1)
        End Function

        Public Function Value(ByVal Index As Integer) As String
            Return _values(Index - 1)
        End Function

        Public Sub Add(ByVal Name As String, ByVal Value As String)
            Dim i As Integer = _names.IndexOf(Name.ToUpperInvariant())
            If i >= 0 Then
                _values(i) = Value
            Else
                _names.Add(Name.ToUpperInvariant())
                _values.Add(Value)
            End If
        End Sub

        Public Sub Delete(ByVal Name As String)
            Dim i As Integer = _names.IndexOf(Name.ToUpperInvariant())
            If i >= 0 Then
                _names.RemoveAt(i)
                _values.RemoveAt(i)
            End If
        End Sub
    End Class

    Public Class Slides
        Inherits OfficeCollection(Of Slide)
        Friend Sub New(ByVal lock As Object)
            MyBase.New(lock)
        End Sub
    End Class

    Public Class Slide
        Friend Sub New(ByVal lock As Object)
            Shapes = New Shapes(lock)
        End Sub

        Public ReadOnly Property Shapes As Shapes
        Public ReadOnly Property SlideShowTransition As New SlideShowTransition
        Public ReadOnly Property TimeLine As New TimeLine
    End Class

    Public Class Master
        Friend Sub New(ByVal lock As Object)
            Shapes = New Shapes(lock)
        End Sub

        Public ReadOnly Property Shapes As Shapes
    End Class

    Public Class SlideShowTransition
        Public Property AdvanceOnTime As MsoTriState = MsoTriState.msoFalse
        Public Property AdvanceTime As Single
        Public Property Hidden As MsoTriState = MsoTriState.msoFalse
    End Class

    Public Class Shapes
        Inherits OfficeCollection(Of Shape)
        Friend Sub New(ByVal lock As Object)
            MyBase.New(lock)
        End Sub

        ''' <summary>Places a media object linked to the file, at the given position and size.</summary>
        Public Function AddMediaObject(ByVal FileName As String, Optional ByVal Left As Single = 0, Optional ByVal Top As Single = 0,
                                       Optional ByVal Width As Single = -1, Optional ByVal Height As Single = -1) As Shape
            If Not File.Exists(FileName) Then Throw New FileNotFoundException("The media file was not found.", FileName)
            ' Width and Height of -1 are stored as given in this stub. PowerPoint reads -1 as the
            ' media's own size and reports the size it actually used.
            Dim sh As New Shape(Me, MsoShapeType.msoMedia) With {.Left = Left, .Top = Top, .Width = Width, .Height = Height}
            sh.LinkFormat.SourceFullName = FileName
            SyncLock Lock
                List.Add(sh)
            End SyncLock
            Return sh
        End Function
    End Class

    Public Class Shape
        Private ReadOnly _owner As Shapes

        Friend Sub New(ByVal owner As Shapes, ByVal type As MsoShapeType)
            _owner = owner
            Me.Type = type
        End Sub

        Public ReadOnly Property Type As MsoShapeType
        Public Property Left As Single
        Public Property Top As Single
        Public Property Width As Single
        Public Property Height As Single
        Public ReadOnly Property LinkFormat As New LinkFormat

        Public Sub Delete()
            SyncLock _owner.Lock
                _owner.List.Remove(Me)
            End SyncLock
        End Sub
    End Class

    Public Class LinkFormat
        Public Property SourceFullName As String = ""
    End Class

    Public Class TimeLine
        Public ReadOnly Property MainSequence As New Sequence
    End Class

    Public Class Sequence
        Private ReadOnly _effects As New List(Of Effect)

        ''' <summary>Adds an animation effect for the shape at Index (-1: at the end).</summary>
        Public Function AddEffect(ByVal Shape As Shape, ByVal effectId As MsoAnimEffect,
                                  Optional ByVal Level As MsoAnimateByLevel = MsoAnimateByLevel.msoAnimateLevelNone,
                                  Optional ByVal trigger As MsoAnimTriggerType = MsoAnimTriggerType.msoAnimTriggerOnPageClick,
                                  Optional ByVal Index As Integer = -1) As Effect
            ' Only the shape is kept. The effectId, Level and trigger arguments are ignored,
            ' whereas PowerPoint builds the effect from them.
            Dim e As New Effect(Shape)
            If Index = -1 OrElse Index > _effects.Count Then _effects.Add(e) Else _effects.Insert(Index - 1, e)
            Return e
        End Function
    End Class

    Public Class Effect
        Friend Sub New(ByVal shape As Shape)
            Me.Shape = shape
        End Sub

        Public ReadOnly Property Shape As Shape
        Public ReadOnly Property EffectInformation As New EffectInformation
    End Class

    Public Class EffectInformation
        Public ReadOnly Property PlaySettings As New PlaySettings
    End Class

    Public Class PlaySettings
        Public Property LoopUntilStopped As MsoTriState = MsoTriState.msoFalse
        Public Property RewindMovie As MsoTriState = MsoTriState.msoFalse
        Public Property PlayOnEntry As MsoTriState = MsoTriState.msoFalse
    End Class

    Public Class SlideShowSettings
        Private ReadOnly _app As Application
        Private ReadOnly _presentation As Presentation

        Friend Sub New(ByVal app As Application, ByVal presentation As Presentation)
            _app = app
            _presentation = presentation
        End Sub

        Public Property LoopUntilStopped As MsoTriState = MsoTriState.msoFalse
        Public Property ShowType As PpSlideShowType = PpSlideShowType.ppShowTypeSpeaker
        Public Property AdvanceMode As PpSlideShowAdvanceMode = PpSlideShowAdvanceMode.ppSlideShowUseSlideTimings

        ''' <summary>Starts a slide show of the presentation in a new slide show window.</summary>
        Public Function Run() As SlideShowWindow
            _app.CheckRunning()
            If _presentation.Slides.Count = 0 Then Throw New COMException("SlideShowSettings.Run : The presentation has no slides to show.")
            Dim w As New SlideShowWindow(_presentation)
            SyncLock _app.SyncRoot
                _app.SlideShowWindows.List.Add(w)
            End SyncLock
            w.View.Start()
            Return w
        End Function
    End Class

    Public Class SlideShowWindows
        Inherits OfficeCollection(Of SlideShowWindow)
        Friend Sub New(ByVal app As Application)
            MyBase.New(app.SyncRoot)
        End Sub
    End Class

    Public Class SlideShowWindow
        Friend Sub New(ByVal presentation As Presentation)
            Me.Presentation = presentation
            Width = presentation.PageSetup.SlideWidth
            Height = presentation.PageSetup.SlideHeight
            View = New SlideShowView(Me)
        End Sub

        Public ReadOnly Property Presentation As Presentation
        Public ReadOnly Property View As SlideShowView
        Public Property Left As Single
        Public Property Top As Single
        Public Property Width As Single
        Public Property Height As Single

        ''' <summary>Brings the window forward; a window whose show has ended is gone.</summary>
        Public Sub Activate()
            ' Nothing is brought forward here because no window exists; only the running and ended
            ' checks are made. PowerPoint activates the slide show window.
            Presentation.Application.CheckRunning()
            If View.State = PpSlideShowState.ppSlideShowDone Then Throw New COMException("SlideShowWindow.Activate : The slide show has ended.")
        End Sub
    End Class

    ''' <summary>The running show: the current slide, its advance timer, pause and end.</summary>
    Public Class SlideShowView
        Private ReadOnly _window As SlideShowWindow
        Private ReadOnly _elapsed As New Stopwatch       ' whole show, paused time excluded
        Private ReadOnly _slideElapsed As New Stopwatch  ' current slide
        Private _timer As Timer
        Private _state As PpSlideShowState = PpSlideShowState.ppSlideShowRunning

        Friend Sub New(ByVal window As SlideShowWindow)
            _window = window
        End Sub

        Private ReadOnly Property App As Application
            Get
                Return _window.Presentation.Application
            End Get
        End Property

        Public Property PointerType As PpSlideShowPointerType = PpSlideShowPointerType.ppSlideShowPointerAutoArrow
        Public ReadOnly Property CurrentShowPosition As Integer

        Public ReadOnly Property PresentationElapsedTime As Single
            Get
                Return CSng(_elapsed.Elapsed.TotalSeconds)
            End Get
        End Property

        Public Property State As PpSlideShowState
            Get
                Return _state
            End Get
            Set(ByVal value As PpSlideShowState)
                SyncLock App.SyncRoot
                    If _state = PpSlideShowState.ppSlideShowDone OrElse value = _state Then Exit Property
                    _state = value
                    If value = PpSlideShowState.ppSlideShowPaused Then
                        _elapsed.Stop()
                        _slideElapsed.Stop()
                        _timer.Change(Timeout.Infinite, Timeout.Infinite)
                    Else
                        _elapsed.Start()
                        _slideElapsed.Start()
                        Schedule()
                    End If
                End SyncLock
            End Set
        End Property

        Friend Sub Start()
            SyncLock App.SyncRoot
                _timer = New Timer(AddressOf Advance)
                _CurrentShowPosition = NextVisible(1)
                If _CurrentShowPosition = 0 Then _CurrentShowPosition = 1
                _elapsed.Start()
                _slideElapsed.Start()
                Schedule()
            End SyncLock
            App.RaiseSlideShowNextSlide(_window)
        End Sub

        ''' <summary>Ends the show: the window closes and SlideShowEnd is raised.</summary>
        Public Sub [Exit]()
            If Not EndShow() Then Throw New COMException("SlideShowView.Exit : The slide show has ended.")
            App.RaiseSlideShowEnd(_window.Presentation)
        End Sub

        Private Function EndShow() As Boolean
            SyncLock App.SyncRoot
                If _state = PpSlideShowState.ppSlideShowDone Then Return False
                _state = PpSlideShowState.ppSlideShowDone
                _timer.Dispose()
                _elapsed.Stop()
                _slideElapsed.Stop()
                App.SlideShowWindows.List.Remove(_window)
                Return True
            End SyncLock
        End Function

        ''' <summary>With slide timings, a slide set to advance on time moves on after its AdvanceTime seconds.</summary>
        Private Sub Schedule()
            Dim t As SlideShowTransition = _window.Presentation.Slides(_CurrentShowPosition).SlideShowTransition
            If _window.Presentation.SlideShowSettings.AdvanceMode = PpSlideShowAdvanceMode.ppSlideShowUseSlideTimings AndAlso
               t.AdvanceOnTime = MsoTriState.msoTrue Then
                _timer.Change(Math.Max(0, CLng(t.AdvanceTime * 1000) - _slideElapsed.ElapsedMilliseconds), Timeout.Infinite)
            End If
        End Sub

        Private Sub Advance(ByVal state As Object)
            Dim ended As Boolean
            SyncLock App.SyncRoot
                If _state <> PpSlideShowState.ppSlideShowRunning Then Exit Sub
                Dim n As Integer = NextVisible(_CurrentShowPosition + 1)
                If n = 0 AndAlso _window.Presentation.SlideShowSettings.LoopUntilStopped = MsoTriState.msoTrue Then n = NextVisible(1)
                If n = 0 Then
                    ended = True
                Else
                    _CurrentShowPosition = n
                    _slideElapsed.Restart()
                    Schedule()
                End If
            End SyncLock
            ' On the timer's thread: like COM events, a handler's failure goes no further.
            Try
                If Not ended Then
                    App.RaiseSlideShowNextSlide(_window)
                ElseIf EndShow() Then
                    App.RaiseSlideShowEnd(_window.Presentation)
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>The first slide from this index on that is not hidden, or 0.</summary>
        Private Function NextVisible(ByVal from As Integer) As Integer
            Dim slides As Slides = _window.Presentation.Slides
            For i As Integer = from To slides.Count
                If slides(i).SlideShowTransition.Hidden = MsoTriState.msoFalse Then Return i
            Next
            Return 0
        End Function
    End Class

End Namespace
