Imports System.Reflection
Imports System.Threading

''' <summary>
''' Runs test code on one WinForms UI thread, answers modal dialogs from a timer, and reaches
''' Form1's private state.
''' </summary>
Public Module UI
    Private uiContext As SynchronizationContext
    Private ReadOnly ready As New ManualResetEvent(False)
    ''' <summary>Answers for the next modal dialogs, in order. Unanswered dialogs are cancelled.</summary>
    Public ReadOnly DialogAnswers As New Queue(Of Action(Of Form))
    ''' <summary>Text of every modal dialog seen (caption and message).</summary>
    Public ReadOnly DialogTexts As New List(Of String)
    Private dialogTimer As System.Windows.Forms.Timer
    Private ReadOnly handled As New HashSet(Of Form)

    Private Sub EnsureThread()
        If uiContext IsNot Nothing Then Exit Sub
        Dim t As New Thread(Sub()
                                Dim c As New Control() : c.CreateControl()
                                uiContext = New WindowsFormsSynchronizationContext()
                                SynchronizationContext.SetSynchronizationContext(uiContext)
                                dialogTimer = New System.Windows.Forms.Timer With {.Interval = 100}
                                AddHandler dialogTimer.Tick, AddressOf AnswerDialogs
                                dialogTimer.Start()
                                ready.Set()
                                Application.Run()
                            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.IsBackground = True
        t.Start()
        ready.WaitOne()
    End Sub

    ''' <summary>Runs the action on the UI thread and rethrows what it threw.</summary>
    Public Sub Run(action As Action)
        EnsureThread()
        Dim err As Exception = Nothing
        uiContext.Send(Sub()
                           Try
                               action()
                           Catch ex As Exception
                               err = ex
                           End Try
                       End Sub, Nothing)
        If err IsNot Nothing Then Throw New Exception(err.Message, err)
    End Sub

    ''' <summary>Pumps messages until the condition holds or the time runs out.</summary>
    Public Function WaitFor(condition As Func(Of Boolean), Optional ms As Integer = 10000) As Boolean
        Dim sw = Diagnostics.Stopwatch.StartNew()
        Do
            Application.DoEvents()
            If condition() Then Return True
            Thread.Sleep(20)
        Loop While sw.ElapsedMilliseconds < ms
        Return condition()
    End Function

    Public Sub Pump(ms As Integer)
        WaitFor(Function() False, ms)
    End Sub

    Private Sub AnswerDialogs(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not f.Modal OrElse Not f.Visible OrElse handled.Contains(f) Then Continue For
            handled.Add(f)
            DialogTexts.Add(f.Text & "|" & DialogMessage(f))
            If DialogAnswers.Count > 0 Then
                DialogAnswers.Dequeue()(f)
            Else
                f.DialogResult = DialogResult.Cancel
                f.Close()
            End If
        Next
    End Sub

    ''' <summary>The message of a MsgBox: the string fields of the message box form.</summary>
    Private Function DialogMessage(f As Form) As String
        Dim s As New List(Of String)
        Dim t As Type = f.GetType()
        Do While t IsNot Nothing AndAlso t IsNot GetType(Form)
            For Each fi In t.GetFields(BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.DeclaredOnly)
                If fi.FieldType Is GetType(String) Then s.Add(CStr(fi.GetValue(f)))
            Next
            t = t.BaseType
        Loop
        Return String.Join("|", s)
    End Function

    ''' <summary>Queues an answer that closes the next dialog with this result.</summary>
    Public Sub Answer(result As DialogResult)
        DialogAnswers.Enqueue(Sub(f)
                                  f.DialogResult = result
                              End Sub)
    End Sub

    ''' <summary>
    ''' Queues an answer for the next file dialog: under Mono it is a form whose "owner" field is the
    ''' FileDialog, with the file-name box and the Open/Save button as private fields. The button is
    ''' pressed after the answer returns, so a message the dialog raises is answered too.
    ''' </summary>
    Public Sub AnswerFile(path As String)
        DialogAnswers.Enqueue(Sub(f)
                                  Dim bf As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic
                                  Dim dlg As Object = GetField(f, "owner")
                                  CType(GetType(FileDialog).GetField("fileNameComboBox", bf).GetValue(dlg), ComboBox).Text = path
                                  Dim b As Button = CType(GetType(FileDialog).GetField("openSaveButton", bf).GetValue(dlg), Button)
                                  f.BeginInvoke(Sub() b.PerformClick())
                              End Sub)
    End Sub

    Public Function GetField(obj As Object, name As String) As Object
        Return obj.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(obj)
    End Function

    Public Sub SetField(obj As Object, name As String, value As Object)
        obj.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).SetValue(obj, value)
    End Sub

    Public Function CallPrivate(obj As Object, name As String, ParamArray args() As Object) As Object
        Return obj.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(obj, args)
    End Function

    ''' <summary>Starts Form1 as the program does and waits until pane 0 has drawn its tiles.</summary>
    Public Function StartForm() As kjmap3.Form1
        DialogTexts.Clear()
        DialogAnswers.Clear()
        ' The pointer is kept off the window, so no real mouse move reaches the panes.
        Cursor.Position = New Point(Screen.PrimaryScreen.Bounds.Right - 1, Screen.PrimaryScreen.Bounds.Bottom - 1)
        Dim f As New kjmap3.Form1()
        f.Show()
        WaitFor(Function() f.Visible AndAlso GetField(f, "picMap") IsNot Nothing)
        Return f
    End Function
End Module
