Imports System.Net
Imports System.Reflection
Imports System.Threading
Imports ZennetixUnit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs window tests on a thread of their own with a message loop, and reaches the forms' parts.
''' </summary>
Friend Module Ui
    ''' <summary>A failure inside a window's handler, kept for the test to throw.</summary>
    Private pending As Runtime.ExceptionServices.ExceptionDispatchInfo

    Private ReadOnly work As New Concurrent.BlockingCollection(Of Action)

    ''' <summary>
    ''' One thread runs every test that reaches the program: My.Application, and so the log file
    ''' that Common and MainForm write, is one per thread.
    ''' </summary>
    Sub New()
        AddHandler Application.ThreadException, Sub(s, e) pending = Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(e.Exception)
        Dim worker As New Thread(Sub()
                                     ' Mono's first connection to the display fails now and then; the tests then fail on
                                     ' it at once instead of waiting for a thread that is gone.
                                     Try
                                         SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
                                     Catch ex As TypeInitializationException
                                     End Try
                                     For Each item In work.GetConsumingEnumerable()
                                         item()
                                     Next
                                 End Sub)
        worker.IsBackground = True
        worker.SetApartmentState(ApartmentState.STA)
        worker.Start()
    End Sub

    Sub Run(ByVal body As Action)
        Dim failure As Runtime.ExceptionServices.ExceptionDispatchInfo = Nothing
        Using done As New ManualResetEventSlim()
            work.Add(Sub()
                         Try
                             pending = Nothing
                             body()
                             If pending IsNot Nothing Then pending.Throw()
                         Catch ex As Exception
                             failure = Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex)
                         Finally
                             done.Set()
                         End Try
                     End Sub)
            ' A window that never closes fails the test instead of stopping the run.
            If Not done.Wait(TimeSpan.FromMinutes(3)) Then Throw New TimeoutException("The test's windows did not finish.")
        End Using
        If failure IsNot Nothing Then failure.Throw()
    End Sub

    ''' <summary>Pumps messages until the condition holds or the time is up.</summary>
    Function Until(ByVal condition As Func(Of Boolean), Optional ByVal ms As Integer = 30000) As Boolean
        Dim sw = Stopwatch.StartNew()
        Do Until condition() OrElse sw.ElapsedMilliseconds > ms OrElse pending IsNot Nothing
            Application.DoEvents()
            Thread.Sleep(20)
        Loop
        If pending IsNot Nothing Then pending.Throw()
        Return condition()
    End Function

    ''' <summary>
    ''' Acts once the condition holds, at two checks in a row (a dialog that has just become visible
    ''' is not yet in its loop). A timer checks it, so that the window's own loop (a ShowDialog) goes
    ''' on pumping; when the time is up, the failure is kept and the dialogs close.
    ''' </summary>
    Sub OnceReady(ByVal condition As Func(Of Boolean), ByVal act As Action, Optional ByVal ms As Integer = 30000)
        Dim sw = Stopwatch.StartNew()
        Dim held = False
        Dim timer As New Windows.Forms.Timer With {.Interval = 150}
        AddHandler timer.Tick, Sub()
                                   Dim ready = condition()
                                   If ready AndAlso Not held Then
                                       held = True
                                       Return
                                   End If
                                   held = ready
                                   If Not ready AndAlso sw.ElapsedMilliseconds < ms Then Return
                                   timer.Stop()
                                   timer.Dispose()
                                   Try
                                       If Not ready Then Throw New TimeoutException("The window never got there.")
                                       act()
                                   Catch ex As Exception
                                       pending = Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex)
                                       For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal).ToList()
                                           f.Close()
                                       Next
                                   End Try
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>Acts on the form of type T once it shows, as a user would inside its ShowDialog.</summary>
    Sub WhenShown(Of T As Form)(ByVal act As Action(Of T))
        OnceReady(Function() Application.OpenForms.OfType(Of T)().Any(Function(x) x.Visible),
             Sub() act(Application.OpenForms.OfType(Of T)().First(Function(x) x.Visible)))
    End Sub

    ''' <summary>
    ''' Answers the message box that the program shows, with the button of that text; seen gets the
    ''' box first.
    ''' </summary>
    Sub Answer(ByVal button As String, Optional ByVal seen As Action(Of Form) = Nothing)
        Dim found As Func(Of Button) = Function() Application.OpenForms.Cast(Of Form)() _
            .Where(Function(f) f.Visible AndAlso f.GetType().Namespace = "System.Windows.Forms") _
            .SelectMany(Function(f) f.Controls.OfType(Of Button)()).FirstOrDefault(Function(b) b.Text.Replace("&", "") = button)
        OnceReady(Function() found() IsNot Nothing,
                  Sub()
                      If seen IsNot Nothing Then seen(found().FindForm())
                      found().PerformClick()
                  End Sub)
    End Sub

    Function Find(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        Return DirectCast(parent.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>A part the designer code keeps private, such as a menu item or LgCtrl.</summary>
    Function Part(Of T)(ByVal owner As Object, ByVal name As String) As T
        Return DirectCast(owner.GetType().GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(owner), T)
    End Function

    ''' <summary>A unit stand-in on 127.0.0.1, on a free port that the program is set to.</summary>
    Function StartUnit(ByVal name As String) As UnitServer
        Dim unit As New UnitServer(IPAddress.Loopback, 0, name, 1)
        unit.Start()
        Common.Port = unit.Port
        Return unit
    End Function
End Module
