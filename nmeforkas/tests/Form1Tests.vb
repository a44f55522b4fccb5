Imports System.ComponentModel
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports Xunit

Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' Kept is this log minus the lines the output file must leave out: the GGA with fix quality 0,
    ''' the GLL and RMC marked V, and the three cut-short lines, while the GSV line passes through
    ''' unchanged.
    ''' </summary>
    Private Const Log As String =
        "$GPGGA,012345,3540.1234,N,13945.1234,E,1,08,1.0,10.0,M,39.0,M,,*47" & vbCrLf &
        "$GPGGA,012346,,,,,0,00,,,M,,M,,*66" & vbCrLf &
        "$GPGGA,012347" & vbCrLf &
        "$GPGSV,3,1,12,01,40,083,46*70" & vbCrLf &
        "$GPGLL,3540.1234,N,13945.1234,E,012345,A*2C" & vbCrLf &
        "$GPGLL,,,,,012346,V*1F" & vbCrLf &
        "$GPGLL" & vbCrLf &
        "$GPRMC,012347,V" & vbCrLf &
        "$GPRMC,012345,A,3540.1234,N,13945.1234,E,0.0,0.0,161226,,,A*6B" & vbCrLf &
        "$GPRMC,012346,V,,,,,,,161226,,,N*55" & vbCrLf
    Private Const Kept As String =
        "$GPGGA,012345,3540.1234,N,13945.1234,E,1,08,1.0,10.0,M,39.0,M,,*47" & vbCrLf &
        "$GPGSV,3,1,12,01,40,083,46*70" & vbCrLf &
        "$GPGLL,3540.1234,N,13945.1234,E,012345,A*2C" & vbCrLf &
        "$GPRMC,012345,A,3540.1234,N,13945.1234,E,0.0,0.0,161226,,,A*6B" & vbCrLf
    ''' <summary>
    ''' Milliseconds given to each event wait, so a stuck worker fails the test instead of hanging
    ''' it.
    ''' </summary>
    Private Const Timeout As Integer = 30000

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own random temp folder,
    ''' which Dispose deletes with everything in it.
    ''' </summary>
    Private ReadOnly Folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName

    Private Function WriteLog(name As String, Optional text As String = Log) As String
        Dim full = Path.Combine(Folder, name)
        File.WriteAllText(full, text)
        Return full
    End Function

    ''' <summary>
    ''' Only the upper-case extension is matched, so "A.NME" gives "A_new.NME" while a lower-case
    ''' name comes back unchanged.
    ''' </summary>
    Private Shared Function NewOf(nme As String) As String
        Return nme.Replace(".NME", "_new.NME")
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Folder, True)
    End Sub

    <Fact>
    Public Sub DropWritesEachFileWithoutTheUnfixedSentences()
        ' B has LF endings, which the byte count overestimates.
        Dim a = WriteLog("A.NME"), b = WriteLog("B.NME", String.Concat(Enumerable.Repeat(Log, 20)).Replace(vbCrLf, vbLf))
        Using form As New DropForm()
            ' Installed after the form is built, because creating a form can put its own context
            ' on the thread, and before the drop, so the work that the drop starts posts here.
            Dim held = HeldPosts.Install()
            form.Drop(a, b)
            Assert.True(held.Done.Wait(Timeout))
            Assert.Null(held.Completed.Error)
            ' Progress posts only queue, so they run here on the test thread; the bar must then
            ' end at exactly 100 even for B's overcounted size.
            held.RunProgress()
            Assert.Equal(100, form.ProgressBar.Value)
        End Using
        Assert.Equal(Kept, File.ReadAllText(NewOf(a)))
        Assert.Equal(String.Concat(Enumerable.Repeat(Kept, 20)), File.ReadAllText(NewOf(b)))
    End Sub

    <Fact>
    Public Sub DropReplacesAnExistingNewFile()
        Dim a = WriteLog("A.NME")
        ' A stale output with other text must be overwritten, not appended to or kept.
        File.WriteAllText(NewOf(a), "earlier" & vbCrLf)
        Using form As New DropForm()
            Dim held = HeldPosts.Install()
            form.Drop(a)
            Assert.True(held.Done.Wait(Timeout))
        End Using
        Assert.Equal(Kept, File.ReadAllText(NewOf(a)))
    End Sub

    <Fact>
    Public Sub ClosingDuringAConversionSkipsTheFilesAfterIt()
        Dim a = WriteLog("A.NME"), b = WriteLog("B.NME")
        Using form As New DropForm()
            form.Show()
            Dim held = HeldPosts.Install()
            ' With Go reset, the first progress post blocks the worker inside A until the form has
            ' been closed.
            held.Go.Reset()
            form.Drop(a, b)
            Assert.True(held.Reported.Wait(Timeout))
            form.Close()
            held.Go.Set()
            Assert.True(held.Done.Wait(Timeout))
            Assert.True(held.Completed.Cancelled)
        End Using
        ' A's output may exist; only B, which comes after the close, must never be written.
        Assert.False(File.Exists(NewOf(b)))
    End Sub

    <Fact>
    Public Sub EndButtonClosesTheWindow()
        Using form As New nmeforkas.Form1()
            form.Show()
            form.Button1.PerformClick()
            Assert.False(form.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub DragEnterTakesOnlyFiles()
        Using form As New DropForm()
            Assert.Equal(DragDropEffects.Copy, form.DragIn(New DataObject(DataFormats.FileDrop, New String() {"A.NME"})))
            Assert.Equal(DragDropEffects.None, form.DragIn(New DataObject(DataFormats.Text, "A.NME")))
        End Using
    End Sub
End Class

' Form1 as the program builds it, with the drag and drop that a user's mouse gives.
Friend Class DropForm
    Inherits nmeforkas.Form1

    Public Sub Drop(ParamArray files() As String)
        ' Calls OnDragDrop directly with a file list, as a real drop would deliver it, without any
        ' mouse or OLE drag.
        OnDragDrop(New DragEventArgs(New DataObject(DataFormats.FileDrop, files), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
    End Sub

    Public Function DragIn(data As IDataObject) As DragDropEffects
        ' Effect starts as None, so the value returned is whatever OnDragEnter sets, or None if it
        ' sets nothing.
        Dim e As New DragEventArgs(data, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.None)
        OnDragEnter(e)
        Return e.Effect
    End Function
End Class

' Takes what the worker posts back to the window: progress is kept for the test to run, and the
' completion is only recorded, so that its message box never opens. Each progress post waits
' for Go, so a test can hold the worker inside the first file.
Friend Class HeldPosts
    Inherits SynchronizationContext

    ''' <summary>
    ''' Starts set, so posts pass straight through unless a test resets it.
    ''' </summary>
    Public ReadOnly Go As New ManualResetEventSlim(True)
    Public ReadOnly Reported As New ManualResetEventSlim()
    Public ReadOnly Done As New ManualResetEventSlim()
    Public Completed As RunWorkerCompletedEventArgs
    ''' <summary>
    ''' Filled on the worker thread and emptied on the test thread, hence a concurrent queue.
    ''' </summary>
    Private ReadOnly Progress As New Concurrent.ConcurrentQueue(Of Action)

    Public Shared Function Install() As HeldPosts
        Dim held As New HeldPosts()
        SetSynchronizationContext(held)
        Return held
    End Function

    Public Overrides Sub Post(d As SendOrPostCallback, state As Object)
        ' The completion is told apart from progress only by the type of its state, and d is never
        ' called for it.
        If TypeOf state Is RunWorkerCompletedEventArgs Then
            Completed = DirectCast(state, RunWorkerCompletedEventArgs)
            Done.Set()
        Else
            Progress.Enqueue(Sub() d(state))
            Reported.Set()
            ' Post runs on the worker's thread, so waiting here stalls the worker after its report
            ' is queued and Reported is set.
            Go.Wait()
        End If
    End Sub

    ''' <summary>
    ''' Runs the queued reports in the order they were posted, on the calling thread, until the
    ''' queue is empty.
    ''' </summary>
    Public Sub RunProgress()
        Dim report As Action = Nothing
        While Progress.TryDequeue(report)
            report()
        End While
    End Sub
End Class
