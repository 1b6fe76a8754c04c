' Test helpers: one UI thread for all tests, the program's own default instances, and answers for modal dialogs.
Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
<Assembly: Ui.StopStaleAnswers>

Public Module Ui
    Private uiThread As Thread
    Private host As Control
    Private ReadOnly ready As New ManualResetEvent(False)
    ' Captions of the message boxes closed since the last Reset, and the answer each gets
    Public ReadOnly Closed As New List(Of String)
    Public Answer As DialogResult = DialogResult.OK
    ' Answers (WhenShown, Choose) still waiting for their dialog: a test's unused answer must not answer a later test
    Private ReadOnly waiting As New List(Of System.Windows.Forms.Timer)

    <AttributeUsage(AttributeTargets.Assembly)>
    Public Class StopStaleAnswersAttribute
        Inherits Xunit.Sdk.BeforeAfterTestAttribute
        Public Overrides Sub Before(ByVal methodUnderTest As MethodInfo)
            If uiThread Is Nothing Then Return
            Run(Sub()
                    For Each t In waiting
                        t.Dispose()
                    Next
                    waiting.Clear()
                End Sub)
        End Sub
    End Class

    ' Run code on the UI thread (the thread that owns the program's forms)
    Public Sub Run(ByVal action As Action)
        Start()
        Dim err As Exception = Nothing
        host.Invoke(New Action(Sub()
                                   Try
                                       action()
                                   Catch ex As Exception
                                       err = ex
                                   End Try
                               End Sub))
        If err IsNot Nothing Then Throw New Exception("On the UI thread: " & err.Message, err)
    End Sub

    Public Function Run(Of T)(ByVal f As Func(Of T)) As T
        Dim result As T
        Run(Sub() result = f())
        Return result
    End Function

    Private Sub Start()
        If uiThread IsNot Nothing Then Return
        uiThread = New Thread(Sub()
                                  host = New Control()
                                  host.CreateControl()
                                  Dim closer As New System.Windows.Forms.Timer With {.Interval = 100}
                                  AddHandler closer.Tick, AddressOf CloseMessageBoxes
                                  closer.Start()
                                  ready.Set()
                                  Application.Run()
                              End Sub)
        uiThread.SetApartmentState(ApartmentState.STA)
        uiThread.IsBackground = True
        uiThread.Start()
        ready.WaitOne()
        ' End the UI thread before the runner unloads the tests' domain: Mono's abort of a thread that paints stalls the unload
        AddHandler AppDomain.CurrentDomain.DomainUnload, Sub()
                                                             host.BeginInvoke(New Action(Sub()
                                                                                             For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                                                                                 f.Dispose()
                                                                                             Next
                                                                                             Application.ExitThread()
                                                                                         End Sub))
                                                             uiThread.Join(10000)
                                                         End Sub
    End Sub

    ' Mono shows a message box as a form of its own: answer it as the test said
    Private Sub CloseMessageBoxes(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If f.GetType().Name = "MessageBoxForm" Then
                Closed.Add(f.Text & ": " & MessageText(f))
                f.DialogResult = Answer
            End If
        Next
    End Sub

    Private Function MessageText(ByVal f As Form) As String
        For Each fi In f.GetType().GetFields(BindingFlags.NonPublic Or BindingFlags.Instance)
            If fi.FieldType Is GetType(String) Then
                Dim s = TryCast(fi.GetValue(f), String)
                If s IsNot Nothing AndAlso s <> f.Text Then Return s
            End If
        Next
        Return ""
    End Function

    ' Close a modal form of the given type as soon as it shows, with the given result, after running an action on it
    Public Sub WhenShown(Of TForm As Form)(ByVal action As Action(Of TForm))
        Dim t As New System.Windows.Forms.Timer With {.Interval = 100}
        waiting.Add(t)
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   If TypeOf f Is TForm AndAlso f.Visible Then
                                       t.Stop()
                                       action(DirectCast(f, TForm))
                                       Return
                                   End If
                               Next
                           End Sub
        t.Start()
    End Sub

    ' Answers the next showings of a file or folder dialog of the program (Mono shows each as a form of its own) as a
    ' user does: types the name (several files as "a" "b") or picks the folder and presses Open/Save/OK; Nothing cancels
    Public Sub Choose(ByVal dialog As CommonDialog, ByVal ParamArray answers() As String)
        Dim flags = BindingFlags.NonPublic Or BindingFlags.Instance
        Dim queue As New Queue(Of String)(answers)
        Dim shown As Boolean = False
        ' Mono reopens a file dialog in the folder it last used, and refuses every answer when that folder is gone
        If TypeOf dialog Is FileDialog AndAlso answers(0) IsNot Nothing AndAlso Directory.Exists(Path.GetDirectoryName(answers(0).Trim(""""c))) Then
            DirectCast(dialog, FileDialog).InitialDirectory = Path.GetDirectoryName(answers(0).Trim(""""c))
        End If
        Dim t As New System.Windows.Forms.Timer With {.Interval = 100}
        waiting.Add(t)
        AddHandler t.Tick, Sub()
                               Dim f = DirectCast(GetType(CommonDialog).GetField("form", flags).GetValue(dialog), Form)
                               If f Is Nothing OrElse Not f.Visible Then
                                   shown = False
                                   Return
                               End If
                               If shown Then Return
                               shown = True
                               ' the program may close the dialog and show it again before the next tick
                               AddHandler f.VisibleChanged, Sub(o, ev) If Not f.Visible Then shown = False
                               Dim name = queue.Dequeue()
                               If queue.Count = 0 Then t.Stop()
                               If name Is Nothing Then
                                   f.DialogResult = DialogResult.Cancel
                               ElseIf TypeOf dialog Is FolderBrowserDialog Then
                                   DirectCast(dialog, FolderBrowserDialog).SelectedPath = name
                                   DirectCast(GetType(FolderBrowserDialog).GetField("okButton", flags).GetValue(dialog), Button).PerformClick()
                               Else
                                   DirectCast(GetType(FileDialog).GetField("fileNameComboBox", flags).GetValue(dialog), ComboBox).Text = name
                                   DirectCast(GetType(FileDialog).GetField("openSaveButton", flags).GetValue(dialog), Button).PerformClick()
                               End If
                           End Sub
        t.Start()
    End Sub

    ' Several files as a user types them into a file dialog
    Public Function Quoted(ByVal ParamArray files() As String) As String
        Return String.Join(" ", files.Select(Function(x) """" & x & """"))
    End Function

    ' The program's default instance of a form (My.Forms.X), as the program itself reaches it
    Public Function DefaultForm(Of TForm As Form)() As TForm
        Dim myProject = GetType(Global.AudioMuxer.AudioMuxer).Assembly.GetType("AudioMuxer.My.MyProject")
        Dim forms = myProject.GetProperty("Forms", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        Return DirectCast(forms.GetType().GetProperty(GetType(TForm).Name).GetValue(forms), TForm)
    End Function

    ' Shows the main window as the program's start does (Load runs) and returns it
    Public Function MainWindow() As Global.AudioMuxer.AudioMuxer
        Return Run(Function()
                       Dim m = DefaultForm(Of Global.AudioMuxer.AudioMuxer)()
                       If Not m.Visible Then m.Show()
                       Application.DoEvents()
                       Return m
                   End Function)
    End Function

    Public ReadOnly Property AppData As String
        Get
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "AudioMuxer")
        End Get
    End Property
End Module

' Reaching the program's controls and handlers as a user would: a control by its field name, a private handler by name
Public Module Reach
    Public Function Field(Of T)(ByVal target As Object, ByVal name As String) As T
        Dim fi = target.GetType().GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.IgnoreCase)
        If fi IsNot Nothing Then Return DirectCast(fi.GetValue(target), T)
        Dim pi = target.GetType().GetProperty(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.IgnoreCase)
        Return DirectCast(pi.GetValue(target), T)
    End Function

    Public Function CallPrivate(ByVal target As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Dim t = If(TypeOf target Is Type, DirectCast(target, Type), target.GetType())
        Dim mi = t.GetMethods(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static).
            First(Function(m) m.Name = name AndAlso m.GetParameters().Length = args.Length)
        Try
            Return mi.Invoke(If(TypeOf target Is Type, Nothing, target), args)
        Catch ex As Reflection.TargetInvocationException
            Throw ex.InnerException
        End Try
    End Function

    ' Clicks a button or menu item of a form, through the program's own event wiring
    Public Sub Click(ByVal form As Object, ByVal name As String)
        Dim c = Field(Of Object)(form, name)
        If TypeOf c Is ToolStripItem Then DirectCast(c, ToolStripItem).PerformClick() Else DirectCast(c, Button).PerformClick()
    End Sub

    ' Drops files on a control as the desktop does (DragEnter, then DragDrop when it was accepted)
    Public Sub DropFiles(ByVal form As Object, ByVal controlName As String, ByVal ParamArray files() As String)
        Dim data As New DataObject(DataFormats.FileDrop, files)
        Dim e As New DragEventArgs(data, 0, 0, 0, DragDropEffects.All, DragDropEffects.None)
        CallPrivate(form, controlName & "_DragEnter", form, e)
        Assert.NotEqual(DragDropEffects.None, e.Effect)
        CallPrivate(form, controlName & "_DragDrop", form, e)
    End Sub
End Module
