Imports System.Collections.Concurrent
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the tests' window work on one thread, as the program runs on one, and answers the modal
''' dialogs that the program opens; the text of each message box is kept.
''' </summary>
Public Module UI
    Private ReadOnly work As New BlockingCollection(Of Action)
    Private ReadOnly boxAnswers As New Queue(Of DialogResult)
    Private ReadOnly formAnswers As New Queue(Of Action(Of Form))
    Private answerFailure As Exception
    Private ReadOnly answering As New HashSet(Of Form)
    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly DataFolder As String = Path.Combine(Path.GetTempPath(), "app-tests-" & Guid.NewGuid().ToString("N"))

    Sub New()
        Directory.CreateDirectory(DataFolder)
        찰.RunSession.Root = DataFolder
        Dim t As New Thread(AddressOf Pump) With {.IsBackground = True}
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
    End Sub

    Private Sub Pump()
        Dim timer As New System.Windows.Forms.Timer With {.Interval = 50}
        AddHandler timer.Tick, AddressOf Answer
        timer.Start()
        For Each a As Action In work.GetConsumingEnumerable()
            a()
        Next
    End Sub

    Private Sub Answer(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            ' A dialog whose answer is running (and opened a box or dialog of its own) waits for it.
            If Not f.Modal OrElse Not f.Visible OrElse answering.Contains(f) Then Continue For
            Dim text As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            Try
                If text IsNot Nothing Then
                    Messages.Add(CStr(text.GetValue(f)))
                    If boxAnswers.Count > 0 Then
                        Dim result As DialogResult = boxAnswers.Dequeue()
                        Buttons(f).First(Function(b) b.DialogResult = result OrElse b.Text = result.ToString()).PerformClick()
                    Else
                        f.Close()
                    End If
                ElseIf formAnswers.Count > 0 Then
                    ' Run outside this tick: a timer does not tick again while its tick runs, and the
                    ' answer may open boxes or dialogs of its own.
                    Dim given As Action(Of Form) = formAnswers.Dequeue()
                    answering.Add(f)
                    f.BeginInvoke(Sub()
                                      Try
                                          given(f)
                                      Catch ex As Exception
                                          If answerFailure Is Nothing Then answerFailure = ex
                                          f.Close()
                                      Finally
                                          answering.Remove(f)
                                      End Try
                                  End Sub)
                Else
                    f.Close()
                End If
            Catch ex As Exception
                If answerFailure Is Nothing Then answerFailure = ex
                f.Close()
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Runs the action on the main window, shown as the program opens it, on the window thread.
    ''' The message boxes the action opens get the DialogResult answers in turn, its other dialogs
    ''' the Action(Of Form) answers; the rest are closed. What the window says on opening is not kept.
    ''' </summary>
    Public Sub Run(action As Action(Of VeltaZa.FormMain), ParamArray dialogAnswers As Object())
        Dim failure As Exception = Nothing
        Using done As New ManualResetEventSlim()
            work.Add(Sub()
                         answerFailure = Nothing
                         boxAnswers.Clear()
                         formAnswers.Clear()
                         Try
                             Dim form As VeltaZa.FormMain = Global.My.MyProject.Forms.FormMain
                             If Not form.Visible Then form.Show()
                             Application.DoEvents()
                             Messages.Clear()
                             For Each given As Object In dialogAnswers
                                 If TypeOf given Is DialogResult Then boxAnswers.Enqueue(CType(given, DialogResult)) Else formAnswers.Enqueue(CType(given, Action(Of Form)))
                             Next
                             action(form)
                         Catch ex As Exception
                             failure = ex
                         End Try
                         If failure Is Nothing Then failure = answerFailure
                         done.Set()
                     End Sub)
            done.Wait()
        End Using
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    ''' <summary>An answer for a dialog other than a message box.</summary>
    Public Function Dialog(answer As Action(Of Form)) As Action(Of Form)
        Return answer
    End Function

    ''' <summary>Clicks the control as a person does, whether or not its tab page is the one shown.</summary>
    Public Sub Press(control As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' The entries of a log: each ends with a line end, while what the log tab's clear leaves has
    ''' none and the next entry joins its line.
    ''' </summary>
    Public Function LogEntries(file As String) As Integer
        Return If(IO.File.Exists(file), IO.File.ReadAllText(file).Count(Function(c) c = vbLf), 0)
    End Function

    Public Function Buttons(f As Control) As IEnumerable(Of Button)
        Return f.Controls.Cast(Of Control)().SelectMany(Function(c) If(TypeOf c Is Button, {CType(c, Button)}, Buttons(c)))
    End Function
End Module
