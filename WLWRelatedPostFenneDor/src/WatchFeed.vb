' Polls a set of feeds in the background and reports the results through events. A 30-second timer
' calls Timer1_Elapsed, which, once Interval minutes have passed since the last poll and no poll
' is running, clones the watched feeds into a new dictionary and hands it to the BackgroundWorker.
' DoWork refreshes each clone, collecting failures in errorList and reporting progress as it goes.
' RunWorkerCompleted then makes that dictionary the watched set and raises FeedError, FeedUpdated
' or FeedNoUpdates, then RefreshEnded. isPolling, cancelled and errorList are shared by these
' steps and are reset at the end of each run.
Imports System.Threading
Imports System.Timers
Imports System.ComponentModel

''' <summary>
''' Pairs a copy of a feed with the message of the exception its refresh threw.
''' </summary>
Public Class ErrorInfo
    Public feed As Feed
    Public e As String
End Class
Partial Public Class WatchFeed
    Inherits System.ComponentModel.Component
#Region " VB.NET Component Designer generated code "

    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        Container.Add(Me)
    End Sub

    Public Sub New()
        MyBase.New()

        feedList = New Dictionary(Of String, Feed)
        errorList = New List(Of ErrorInfo)

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    'Component overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.watchTimerValue = New System.Timers.Timer
        Me.downloadWorkerThread = New System.ComponentModel.BackgroundWorker
        CType(Me.watchTimerValue, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'watchTimerValue
        '
        Me.watchTimerValue.Enabled = False
        Me.watchTimerValue.Interval = 30000
        '
        'downloadWorkerThread
        '
        Me.downloadWorkerThread.WorkerReportsProgress = True
        Me.downloadWorkerThread.WorkerSupportsCancellation = True
        CType(Me.watchTimerValue, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub
#End Region
    Friend WithEvents watchTimerValue As System.Timers.Timer
    Private errorList As List(Of ErrorInfo)
    ''' <summary>
    ''' Measured in minutes, because Timer1_Elapsed compares it with DateDiff in minutes.
    ''' </summary>
    Dim intervalValue As Integer
    Dim lastUpdate As Date
    ''' <summary>
    ''' True from the start of a background run until RunWorkerCompleted finishes, which stops timer
    ''' ticks from starting a second run that would overlap.
    ''' </summary>
    Dim isPolling As Boolean
    ''' <summary>
    ''' Set by DoWork when cancellation is seen, and read on completion to hold back the error and
    ''' update events.
    ''' </summary>
    Dim cancelled As Boolean
    Public UpdatingThread As Thread
    Friend WithEvents downloadWorkerThread As BackgroundWorker

    Public Event FeedUpdated(ByVal sender As Object, ByVal e As FeedUpdatedArgs)
    Public Event RefreshStarted(ByVal sender As Object)
    Public Event RefreshEnded(ByVal sender As Object)
    Public Event FeedError(ByVal sender As Object, ByVal e As FeedErrorArgs)
    Public Event FeedNoUpdates(ByVal sender As Object, ByVal e As FeedUpdatedArgs)
    Public Event FeedDownloadProgress(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs)


    Public Property Enabled() As Boolean
        Get
            Return watchTimerValue.Enabled
        End Get
        Set(ByVal Value As Boolean)
            watchTimerValue.Enabled = Value
        End Set
    End Property
    ''' <summary>
    ''' A positive value also starts the timer, while zero or a negative value stores 0 and stops
    ''' it.
    ''' </summary>
    Public Property Interval() As Integer
        Get
            Return intervalValue
        End Get
        Set(ByVal Value As Integer)
            If Value > 0 Then
                intervalValue = Value
                watchTimerValue.Enabled = True
            Else
                intervalValue = 0
                watchTimerValue.Enabled = False
            End If
        End Set
    End Property
    ''' <summary>
    ''' When this is set, the timer raises Elapsed on that object's thread; otherwise Elapsed runs
    ''' on a thread-pool thread.
    ''' </summary>
    Public Property Synchronize() As ISynchronizeInvoke
        Get
            Return watchTimerValue.SynchronizingObject
        End Get
        Set(ByVal Value As ISynchronizeInvoke)
            watchTimerValue.SynchronizingObject = Value
        End Set
    End Property
    ''' <summary>
    ''' Keys are lowercased URLs, so adding a feed whose URL differs only in case replaces the
    ''' earlier entry. A clone is stored, so later changes to the caller's object are not seen.
    ''' </summary>
    Public Sub Add(ByVal feed As Feed)
        feedList(LCase(feed.URL)) = feed.Clone()
    End Sub
    ''' <summary>
    ''' Resetting lastUpdate to the minimum date makes the minute difference huge, so the poll
    ''' starts at once unless one is already running.
    ''' </summary>
    Public Sub Refresh()
        lastUpdate = New Date
        Timer1_Elapsed(Nothing, Nothing)
    End Sub
    Public Sub Remove(ByVal feed As Feed)
        feedList.Remove(LCase(feed.URL))
    End Sub
    Public Sub RemoveAll()
        feedList.Clear()
    End Sub
    Private Sub _downloadWorkerThread_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles downloadWorkerThread.DoWork
        UpdatingThread = Thread.CurrentThread
        Debug.Print(UpdatingThread.ManagedThreadId.ToString)

        Dim feeds As Dictionary(Of String, Feed)
        feeds = e.Argument

        Dim progressPercentage As Integer = 0


        ' With 3 feeds, 100 / 3 = 33.33 is rounded to 33 when stored in the Integer, so progress
        ' runs 33, 66, 99 and the final report brings it to 100.
        Dim progressHandler As Integer = feeds.Values.Count
        If progressHandler <> 0 Then
            progressHandler = 100 / progressHandler
        End If
        downloadWorkerThread.ReportProgress(progressPercentage, Nothing)
        For Each feed As Feed In feeds.Values
            ' Try to download the feed
            Try
                feed.Refresh()
            Catch ex As Exception
                Dim ei As New ErrorInfo
                ei.e = ex.Message
                ' Stores a clone so the error keeps the feed's state at the time it failed.
                ei.feed = feed.Clone
                errorList.Add(ei)
            End Try
            ' Check to see if the user cancelled refreshing
            If downloadWorkerThread.CancellationPending Then
                ' Returns the partly refreshed dictionary so the completion handler still receives
                ' a result.
                e.Result = feeds
                cancelled = True
                Exit Sub
            End If
            ' After downloading, update the counter
            progressPercentage += progressHandler
            ' Report what we have done so far
            downloadWorkerThread.ReportProgress(progressPercentage, feed.URL)
        Next
        ' Reports 100 explicitly because the rounded per-feed steps may not add up to it.
        downloadWorkerThread.ReportProgress(100, Nothing)
        ' and setup the result so that the RunWorkerCompleted event can update stuff
        e.Result = feeds
    End Sub

    Public Sub CancelAsync()
        downloadWorkerThread.CancelAsync()
    End Sub
    Private Sub BackgroundWorker1_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles downloadWorkerThread.ProgressChanged
        Debug.Print("ProgressChanged: Thread name is " & Thread.CurrentThread.ManagedThreadId.ToString)
        RaiseEvent FeedDownloadProgress(Me, e)
    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles downloadWorkerThread.RunWorkerCompleted
        Debug.Print("RunWorkerCompleted: Thread name is " & Thread.CurrentThread.ManagedThreadId.ToString)
        Try
            UpdatingThread = Nothing
            ' The worker's refreshed clones now become the watched feeds.
            feedList = e.Result
            For Each ei As ErrorInfo In errorList
                ' After a cancel no errors are reported, but the Finally block still clears them.
                If cancelled Then Exit For
                RaiseEvent FeedError(Nothing, New FeedErrorArgs(ei.feed, ei.e))
            Next
            For Each feed As Feed In feedList.Values
                ' Check to see if the user cancelled refreshing
                If cancelled Then Exit For
                For Each ei As ErrorInfo In errorList
                    If ei.feed.URL = feed.URL Then
                    End If
                Next
                ' NewComments is cleared on the stored feed after a clone has been raised, so
                ' those same comments are not reported again on the next poll.
                If feed.NewEntryCount > 0 Or feed.NewComments Then
                    ' Moved to 1.13.6, make sure event is not nothing before raising (could generate an error if no listeners
                    RaiseEvent FeedUpdated(Nothing, New FeedUpdatedArgs(feed.Clone))
                    feed.NewComments = False
                Else
                    RaiseEvent FeedNoUpdates(Nothing, New FeedUpdatedArgs(feed.Clone))
                End If
            Next
        Catch ex As Exception
            Throw ex
        Finally
            ' Runs even if raising an event throws, so the next timer tick can start a new poll.
            cancelled = False
            errorList.Clear()
            RaiseEvent RefreshEnded(Me)
            isPolling = False
        End Try
    End Sub
    ''' <summary>
    ''' Runs every 30 seconds, set by the timer in InitializeComponent, and is also called directly
    ''' by Refresh on the caller's thread. For example, with Interval 5 and a last poll at 10:00, a
    ''' tick at 10:04:30 gives 4 minutes and does nothing, while the tick at 10:05:00 gives 5 and
    ''' starts a poll.
    ''' </summary>
    Private Sub Timer1_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles watchTimerValue.Elapsed
        Debug.Print("Timer1_Elapsed: Thread name is " & Thread.CurrentThread.ManagedThreadId.ToString)
        If DateDiff(DateInterval.Minute, lastUpdate, Now) >= intervalValue And Not isPolling Then
            Dim feeds As New Dictionary(Of String, Feed)
            For Each feed As Feed In feedList.Values
                Try
                    ' Clones are refreshed on the worker thread, so feedList itself is not changed
                    ' while the poll runs.
                    feeds(LCase(feed.URL)) = feed.Clone()
                Catch ex As Exception

                End Try
            Next
            lastUpdate = Now
            isPolling = True
            errorList.Clear()
            ' RefreshStarted is raised only when there are feeds, but the worker runs and
            ' RefreshEnded is raised either way.
            If feedList.Values.Count > 0 Then
                RaiseEvent RefreshStarted(Me)
            End If
            downloadWorkerThread.RunWorkerAsync(feeds)
        End If
    End Sub
End Class
