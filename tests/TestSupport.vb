Imports System.IO
Imports System.Reflection
Imports QBSDKHelperV2.QBSDKHelper

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Helpers shared by the tests: a temp folder, the module state that Main_Load sets before any
''' job runs, and closing the message boxes that the code shows.
''' </summary>
Public Module TestSupport

    Public Function TempFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "Meadow2QBD.Tests", Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>
    ''' Points the shared folder at a new temp folder and sets the folders, log files, settings and
    ''' QB connection info as Main_Load does. Returns the folder.
    ''' </summary>
    Public Function SetModuleState() As String
        Dim folder As String = TempFolder()
        Global.Meadow2QBD.My.MySettings.Default.CommonDataFolder = folder
        AppMethodHelper.EstablishFoldersAndFiles()
        AppMethodHelper.appSettings = New AppClassHelper.AppSettings(AppMethodHelper.appFolder)
        AppMethodHelper.connInfo = New QBConnectionInfo With {.QbApp = AppMethodHelper.QBApp, .UseCurrentOpenQBFile = AppMethodHelper.useCurrentOpenQBFile}
        Return folder
    End Function

    ''' <summary>
    ''' Runs the action and answers each message box it shows: with the next of the answers, or
    ''' else with OK, No or Cancel as the box offers. Returns the texts of the boxes.
    ''' </summary>
    Public Function CloseMessageBoxes(action As Action, ParamArray answers As DialogResult()) As List(Of String)
        Dim shown As New List(Of String)
        Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic
        WatchForms(action, Function(shownForm) shownForm.GetType.Name = "MessageBoxForm",
            Sub(box)
                shown.Add(CStr(box.GetType.GetField("msgbox_text", flags).GetValue(box)))
                Dim buttons As MessageBoxButtons = CType(box.GetType.GetField("msgbox_buttons", flags).GetValue(box), MessageBoxButtons)
                box.DialogResult = If(shown.Count <= answers.Length, answers(shown.Count - 1),
                                      If(buttons = MessageBoxButtons.OK, DialogResult.OK, If(buttons = MessageBoxButtons.YesNo, DialogResult.No, DialogResult.Cancel)))
            End Sub)
        Return shown
    End Function

    ''' <summary>
    ''' Starts the Meadow API stand-in on a free port of this machine, serving the data file, and
    ''' points the program's Meadow API URL at it.
    ''' </summary>
    Public Function StartMeadowServer(dataFile As String) As MeadowServer.Server
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        Global.Meadow2QBD.My.MySettings.Default.MeadowAPIURL = "http://127.0.0.1:" & port & "/"
        Return MeadowServer.Server.Start(port, dataFile)
    End Function

    ''' <summary>
    ''' Runs the action and hands each form of type TForm that it shows to handle, which closes it.
    ''' </summary>
    Public Sub HandleForms(Of TForm As Form)(action As Action, handle As Action(Of TForm))
        WatchForms(action, Function(shownForm) TypeOf shownForm Is TForm, Sub(shownForm) handle(CType(shownForm, TForm)))
    End Sub

    Private ReadOnly watches As New List(Of Func(Of Form, Boolean))

    ''' <summary>
    ''' Visits each form shown while the action runs (in the modal loops it starts), once, that it
    ''' takes. A form goes to the innermost watch that takes it, so nested watches do not race.
    ''' </summary>
    Private Sub WatchForms(action As Action, takes As Func(Of Form, Boolean), visit As Action(Of Form))
        Dim seen As New HashSet(Of Form)
        ' A closure of its own, so that two watches that take the same forms differ.
        Dim watch As Func(Of Form, Boolean) = Function(shownForm) takes(shownForm)
        watches.Add(watch)
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick,
                Sub()
                    For Each shownForm As Form In Application.OpenForms.Cast(Of Form).ToList
                        If shownForm.Visible AndAlso watches.LastOrDefault(Function(w) w(shownForm)) Is watch AndAlso seen.Add(shownForm) Then visit(shownForm)
                    Next
                End Sub
            timer.Start()
            Try
                action()
            Finally
                watches.Remove(watch)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' A main form with hideGUI set, shown without Main_Load, whose licence check would close it.
    ''' </summary>
    Public Function ShowMainWithoutLoad() As Main
        Dim mainForm As New Main
        GetType(Form).GetEvent("Load").RemoveEventHandler(mainForm, [Delegate].CreateDelegate(GetType(EventHandler), mainForm, "Main_Load"))
        SetPrivate(mainForm, "hideGUI", True)
        mainForm.Show()
        Return mainForm
    End Function

    ''' <summary>
    ''' Calls a private method of the program's forms, as its event or caller would.
    ''' </summary>
    Public Function CallPrivate(target As Object, methodName As String, ParamArray args As Object()) As Object
        Try
            Return target.GetType.GetMethod(methodName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(target, args)
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Function

    ''' <summary>
    ''' Sets a private field of the program's forms (hideGUI and the like) as Main_Load would.
    ''' </summary>
    Public Sub SetPrivate(target As Object, fieldName As String, value As Object)
        target.GetType.GetField(fieldName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).SetValue(target, value)
    End Sub

End Module
