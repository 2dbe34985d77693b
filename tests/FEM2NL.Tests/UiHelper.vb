<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs test steps on one UI thread, and answers the message boxes that the forms show from a
''' timer, recording each box's caption and text.
''' </summary>
Public Module UiHelper
    ''' <summary>
    ''' Queue of steps drained only by the single UI thread, so steps from successive RunUi calls
    ''' run one at a time, in the order they were added.
    ''' </summary>
    Private ReadOnly Work As New System.Collections.Concurrent.BlockingCollection(Of Action)
    Private UiThread As System.Threading.Thread
    Private ReadOnly Replies As New Queue(Of DialogResult)
    Private WithEvents BoxTimer As Timer
    ''' <summary>Caption and text of every message box answered, as "caption|text".</summary>
    Public ReadOnly Messages As New List(Of String)

    Public Sub RunUi(ByVal action As Action)
        ' The thread is created on the first call and reused after that; as a background thread it
        ' does not keep the test process alive.
        If UiThread Is Nothing Then
            UiThread = New System.Threading.Thread(Sub()
                                                       For Each a In Work.GetConsumingEnumerable()
                                                           a()
                                                       Next
                                                   End Sub)
            ' Windows Forms and modal dialogs need a single-threaded apartment.
            UiThread.SetApartmentState(System.Threading.ApartmentState.STA)
            UiThread.IsBackground = True
            UiThread.Start()
        End If
        ' The UI thread sets err, and the caller reads it only after done.Wait returns, so the
        ' caller sees that write.
        Dim err As Exception = Nothing
        Dim done As New System.Threading.ManualResetEventSlim()
        Work.Add(Sub()
                     Try
                         ' Both are cleared at the start of each step, so Messages holds only this
                         ' step's boxes. Answers queued before RunUi are lost, so Answer must be
                         ' called inside the action.
                         Messages.Clear() : Replies.Clear()
                         ' The Windows Forms timer is created on the UI thread, so its ticks run
                         ' there, pumped by the modal message loop of the open box.
                         If BoxTimer Is Nothing Then BoxTimer = New Timer With {.Interval = 150}
                         BoxTimer.Start()
                         action()
                     Catch ex As Exception
                         err = ex
                     Finally
                         BoxTimer.Stop()
                         ' ToArray takes a copy because disposing a form removes it from OpenForms
                         ' during the loop; this leaves no forms open for the next step.
                         For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                             f.Dispose()
                         Next
                         done.Set()
                     End Try
                 End Sub)
        done.Wait()
        ' Rethrows on the caller's thread while keeping the step's original stack trace.
        If err IsNot Nothing Then System.Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(err).Throw()
    End Sub

    ''' <summary>The next message boxes get these answers; any further one gets Yes or OK.</summary>
    Public Sub Answer(ByVal ParamArray r() As DialogResult)
        For Each d In r
            Replies.Enqueue(d)
        Next
    End Sub

    Private Sub BoxTimer_Tick(sender As Object, e As EventArgs) Handles BoxTimer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If f.GetType().Name.Contains("MessageBox") AndAlso f.Visible Then
                ' The box's text and button kind are read from its non-public fields by
                ' reflection.
                Dim fields = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
                Messages.Add(f.Text & "|" & CStr(f.GetType().GetField("msgbox_text", fields).GetValue(f)))
                Dim kind = CType(f.GetType().GetField("msgbox_buttons", fields).GetValue(f), MessageBoxButtons)
                ' A YesNo box defaults to Yes and any other box to OK, unless an answer is queued.
                ' For example, after Answer(No), two YesNo boxes get No and then Yes.
                Dim want = If(kind = MessageBoxButtons.YesNo, DialogResult.Yes, DialogResult.OK)
                If Replies.Count > 0 Then want = Replies.Dequeue()
                ' Setting DialogResult closes the modal box.
                f.DialogResult = want
            End If
        Next
    End Sub

    ''' <summary>The folder of a file shipped in stubs/, found from the test's own folder upward.</summary>
    Public Function StubPath(ByVal name As String) As String
        Dim d = New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Do Until Directory.Exists(Path.Combine(d.FullName, "stubs"))
            d = d.Parent
        Loop
        Return Path.Combine(d.FullName, "stubs", "FEM2D", name)
    End Function

    ''' <summary>Sets aside the named files of the program's folder; RestoreAppFiles puts them back.</summary>
    Public Function KeepAppFiles(ByVal ParamArray names() As String) As Dictionary(Of String, String)
        Dim kept As New Dictionary(Of String, String)
        For Each n In names
            Dim p = Path.Combine(Application.StartupPath, n)
            ' Nothing records that the file was absent, so RestoreAppFiles deletes any copy the
            ' test created.
            kept(p) = If(File.Exists(p), File.ReadAllText(p), Nothing)
            File.Delete(p)
        Next
        Return kept
    End Function

    Public Sub RestoreAppFiles(ByVal kept As Dictionary(Of String, String))
        For Each kv In kept
            ' Writes back each file's saved text, or removes it if it did not exist before.
            If kv.Value Is Nothing Then File.Delete(kv.Key) Else File.WriteAllText(kv.Key, kv.Value)
        Next
    End Sub
End Module
