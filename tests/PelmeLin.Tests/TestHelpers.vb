Imports System.IO
Imports System.Reflection

<Assembly: TestRun>

''' <summary>
''' Set on the whole test assembly: from the first test on, a timer thread closes every message
''' box the program shows, whatever thread shows it, and keeps its text (MessageBoxCloser), so
''' that no box waits for a click and hangs the run.
''' </summary>
Public NotInheritable Class TestRunAttribute
    Inherits Xunit.Sdk.BeforeAfterTestAttribute

    Private Shared _watch As System.Threading.Timer

    Public Overrides Sub Before(methodUnderTest As MethodInfo)
        If _watch Is Nothing Then _watch = New System.Threading.Timer(AddressOf MessageBoxCloser.CloseBoxes, Nothing, 50, 50)
    End Sub
End Class

''' <summary>The message boxes shown since it was made: their texts (each box's string fields), in order.</summary>
Public NotInheritable Class MessageBoxCloser
    Private Shared ReadOnly Shown As New List(Of String)
    Private Shared ReadOnly Closing As New List(Of Form)
    Private ReadOnly _first As Integer

    Public Sub New()
        SyncLock Shown
            _first = Shown.Count
        End SyncLock
    End Sub

    Public ReadOnly Property Texts As List(Of String)
        Get
            SyncLock Shown
                Return Shown.Skip(_first).ToList()
            End SyncLock
        End Get
    End Property

    ''' <summary>Keeps the text of each box not seen before and has the box's own thread close it.</summary>
    Friend Shared Sub CloseBoxes(state As Object)
        SyncLock Shown
            Try
                Dim boxes = Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso f.IsHandleCreated).ToList()
                Closing.RemoveAll(Function(f) Not boxes.Contains(f))
                For Each box In boxes.Except(Closing).ToList()
                    Closing.Add(box)
                    Shown.Add(String.Join(" ", box.GetType().GetFields(BindingFlags.NonPublic Or BindingFlags.Instance).Where(Function(x) x.FieldType Is GetType(String)).Select(Function(x) CStr(x.GetValue(box)))))
                    box.BeginInvoke(New MethodInvoker(AddressOf box.Close))
                Next
            Catch ex As Exception
                ' The forms changed while they were read: the next round looks again.
            End Try
        End SyncLock
    End Sub
End Class

''' <summary>A folder of its own for each test, deleted after it.</summary>
Public MustInherit Class FolderTest
    Implements IDisposable

    Protected ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "pelmelin-tests-" & Guid.NewGuid().ToString("N"))

    Protected Sub New()
        Directory.CreateDirectory(_folder)
    End Sub

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        Try
            Directory.Delete(_folder, True)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Removes a form's Load handler: a job begins behind it (the main window's start reads the
    ''' installed folder; MainForm's stops at New CultureInfo(hidden string) under Mono).
    ''' </summary>
    Protected Shared Sub WithoutLoad(form As Form, handler As String)
        Dim method = form.GetType().GetMethod(handler, BindingFlags.Instance Or BindingFlags.NonPublic)
        RemoveHandler form.Load, CType([Delegate].CreateDelegate(GetType(EventHandler), form, method), EventHandler)
    End Sub

    ''' <summary>
    ''' Writes the bytes as a file of format 15991 in a folder of its own, beside its header (the same
    ''' name with extension id 11816), whose hidden keys give no lines here, and sets what that header
    ''' would give: 3 traces of 8 16-bit samples over 50 ns, converted into work.tmp.
    ''' </summary>
    Protected Sub ReportFormatInput(data As Byte())
        Dim folder = Path.Combine(_folder, "d")
        Directory.CreateDirectory(folder)
        Dim fileName = Path.Combine(folder, "line" & App.StringTable.DecodeString(15991))
        File.WriteAllBytes(fileName, data)
        File.WriteAllText(folder & App.StringTable.DecodeString(11907) & "line" & App.StringTable.DecodeString(11816), "")
        App.Globals.InputFilePath = fileName
        App.Globals.WorkFilePath = Path.Combine(_folder, "work.tmp")
        App.Globals.TotalTraceCount = 3
        App.Globals.SampleCount = 8
        App.Globals.TimeRangeNs = 50
    End Sub

    ''' <summary>A scan window made the main window's child, both behind their Load.</summary>
    Protected Shared Function ChildScan(main As PelmeLin.MDIParent1) As PelmeLin.MainForm
        Dim scan As New PelmeLin.MainForm()
        WithoutLoad(main, "HandleFormLoad")
        WithoutLoad(scan, "InitializeView")
        main.IsMdiContainer = True
        scan.MdiParent = main
        Return scan
    End Function

    ''' <summary>Shows the main window and its scan, the scan active.</summary>
    Protected Shared Sub ShowActive(main As Form, scan As Form)
        main.Show()
        scan.Show()
        scan.Activate()
        Application.DoEvents()
    End Sub

    ''' <summary>The run flags as an interactive run leaves them, with no active scan.</summary>
    Protected Shared Sub ResetRunFlags()
        App.RunFlags.IsInteractive = False
        App.RunFlags.IsCancelled = False
        App.RunFlags.SuppressResult = False
        App.RunFlags.CancelRequested = False
        App.RunFlags.Aborted = False
        App.RunFlags.Macro_Params = False
        App.Globals.ActiveScanForm = Nothing
    End Sub

    ''' <summary>Calls a form's own (private) method.</summary>
    Protected Shared Sub Run(form As Object, method As String, ParamArray args As Object())
        form.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, args)
    End Sub

    ''' <summary>Sets an object's own (private) field.</summary>
    Protected Shared Sub SetField(target As Object, field As String, value As Object)
        target.GetType().GetField(field, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(target, value)
    End Sub

    ''' <summary>
    ''' Writes the traces as the working file, as the loaders write it: per trace SampleCount Singles, then
    ''' latitude, longitude, elevation and a spare Single (what a trace leaves out is 0), and sets
    ''' WorkFilePath, SampleCount and TotalTraceCount.
    ''' </summary>
    Protected Function WorkingFile(samples As Integer, traces As Single()()) As String
        Dim name = Path.Combine(_folder, Guid.NewGuid().ToString("N") & ".tmp")
        Using w As New BinaryWriter(File.Create(name))
            For Each trace In traces
                For i = 0 To samples + 3
                    w.Write(If(i < trace.Length, trace(i), 0.0F))
                Next
            Next
        End Using
        App.Globals.WorkFilePath = name
        App.Globals.SampleCount = samples
        App.Globals.TotalTraceCount = traces.Length
        Return name
    End Function

    ''' <summary>The traces of a working file of the given samples per trace, each with its 4 trailing Singles.</summary>
    Protected Shared Function ReadTraces(fileName As String, samples As Integer) As Single()()
        Dim bytes = File.ReadAllBytes(fileName)
        Dim values = Enumerable.Range(0, bytes.Length \ 4).Select(Function(i) BitConverter.ToSingle(bytes, i * 4)).ToArray()
        Return Enumerable.Range(0, values.Length \ (samples + 4)).Select(Function(t) values.Skip(t * (samples + 4)).Take(samples + 4).ToArray()).ToArray()
    End Function
End Class
