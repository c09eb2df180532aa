Imports System.Reflection
Imports System.Threading

''' <summary>
''' Runs a program on its own STA thread, as the program would, and answers the dialogs that it
''' opens as they appear: message boxes (their text is kept) with Reply, file dialogs with
''' FileName, and the program's own dialogs with the handler a test gives for their type.
''' </summary>
Public Class Ui
    Public ReadOnly Messages As New List(Of String)
    ''' <summary>The answer to message boxes: OK, or Yes where a test wants it.</summary>
    Public Reply As DialogResult = DialogResult.OK
    ''' <summary>The file that file dialogs choose; Nothing cancels them.</summary>
    Public FileName As String
    Private ReadOnly handlers As New Dictionary(Of Type, Action(Of Form))
    Private ReadOnly answered As New HashSet(Of Form)
    Private ReadOnly watcher As System.Threading.Timer
    Private ReadOnly uiThread As Thread
    ' The forms of earlier runs, which FormOf passes over.
    Private ReadOnly earlier As List(Of Form) = Application.OpenForms.Cast(Of Form).ToList()

    Public Sub New(start As Action)
        uiThread = New Thread(Sub() start())
        uiThread.SetApartmentState(ApartmentState.STA)
        uiThread.IsBackground = True
        uiThread.Start()
        watcher = New System.Threading.Timer(AddressOf AnswerDialogs, Nothing, 50, 50)
    End Sub

    ''' <summary>Answers each dialog of type T, on its UI thread, with the handler.</summary>
    Public Sub Answer(Of T As Form)(handler As Action(Of T))
        SyncLock handlers
            handlers(GetType(T)) = Sub(f) handler(CType(f, T))
        End SyncLock
    End Sub

    Private Sub AnswerDialogs(state As Object)
        Try
            Dim open = Application.OpenForms.Cast(Of Form).ToList()
            ' Mono leaves a hidden form out of OpenForms; shown again, it is answered again.
            answered.RemoveWhere(Function(f) Not open.Contains(f))
            For Each f As Form In open
                If answered.Contains(f) AndAlso Not f.Visible Then answered.Remove(f)
                If Not f.IsHandleCreated OrElse answered.Contains(f) Then Continue For
                Dim name As String = f.GetType().Name
                Dim handler As Action(Of Form) = Nothing
                SyncLock handlers
                    handlers.TryGetValue(f.GetType(), handler)
                End SyncLock
                If name = "MessageBoxForm" OrElse name = "DialogForm" OrElse handler IsNot Nothing Then
                    answered.Add(f)
                    f.BeginInvoke(Sub() AnswerOne(f, handler))
                End If
            Next
        Catch ex As Exception
            ' A form closed while it was looked at; the next pass looks again.
        End Try
    End Sub

    Private Sub AnswerOne(f As Form, handler As Action(Of Form))
        If f.IsDisposed OrElse Not f.Visible Then
            answered.Remove(f)
            Return
        End If
        Dim flags = BindingFlags.NonPublic Or BindingFlags.Instance
        Select Case f.GetType().Name
            Case "MessageBoxForm"
                SyncLock Messages
                    Messages.Add(CStr(f.GetType().GetField("msgbox_text", flags).GetValue(f)))
                End SyncLock
                f.DialogResult = Reply
            Case "DialogForm"
                Dim owner = f.GetType().GetFields(flags).First(Function(fi) GetType(CommonDialog).IsAssignableFrom(fi.FieldType)).GetValue(f)
                If FileName Is Nothing Then
                    f.DialogResult = DialogResult.Cancel
                Else
                    ' Typed into the dialog's name box and accepted, as a user does.
                    CType(GetType(FileDialog).GetField("fileNameComboBox", flags).GetValue(owner), ComboBox).Text = FileName
                    CType(GetType(FileDialog).GetField("openSaveButton", flags).GetValue(owner), Button).PerformClick()
                End If
            Case Else
                handler(f)
        End Select
    End Sub

    ''' <summary>Waits until the condition holds, or fails after the timeout.</summary>
    Public Shared Sub WaitFor(condition As Func(Of Boolean), Optional seconds As Integer = 30)
        Dim until = DateTime.Now.AddSeconds(seconds)
        While Not condition()
            If DateTime.Now > until Then Throw New TimeoutException("condition not met")
            Thread.Sleep(20)
        End While
    End Sub

    Public Function Said(text As String) As Boolean
        SyncLock Messages
            Return Messages.Any(Function(m) m.Contains(text))
        End SyncLock
    End Function

    ''' <summary>The open form of the given type, once it is shown.</summary>
    Public Function FormOf(Of T As Form)() As T
        Dim found As T = Nothing
        WaitFor(Function()
                    found = Application.OpenForms.OfType(Of T).FirstOrDefault(Function(f) f.IsHandleCreated AndAlso Not f.IsDisposed AndAlso Not earlier.Contains(f))
                    Return found IsNot Nothing
                End Function)
        Return found
    End Function

    ''' <summary>Runs work on the form's UI thread: posted, since Mono's Invoke may run it here while the form is new.</summary>
    Public Shared Function OnUi(Of R)(f As Control, work As Func(Of R)) As R
        Return CType(f.EndInvoke(Posted(f, work)), R)
    End Function

    Public Shared Sub OnUi(f As Control, work As Action)
        f.EndInvoke(Posted(f, work))
    End Sub

    Private Shared Function Posted(f As Control, work As [Delegate]) As IAsyncResult
        Dim result = f.BeginInvoke(work)
        If Not result.AsyncWaitHandle.WaitOne(60000) Then Throw New TimeoutException("the UI thread did not run the work")
        Return result
    End Function

    ''' <summary>Waits until the condition, read on the form's UI thread, holds.</summary>
    Public Shared Sub WaitOnUi(f As Control, condition As Func(Of Boolean), Optional seconds As Integer = 30)
        WaitFor(Function() OnUi(f, condition), seconds)
    End Sub

    ''' <summary>Closes the program: every window it still shows, then its main form.</summary>
    Public Sub Close(f As Form)
        If Not f.IsDisposed Then
            OnUi(f, Sub()
                        For Each other In Application.OpenForms.Cast(Of Form).Except(earlier).Where(Function(o) o IsNot f).ToList()
                            other.Close()
                        Next
                        f.Close()
                    End Sub)
        End If
        ' Under Mono a program's message loop may go on after its main form closes, when it is not
        ' the first in this process; its thread is ended, so that its timers stop with it.
        If Not uiThread.Join(5000) Then
            uiThread.Abort()
            uiThread.Join(10000)
        End If
        watcher.Dispose()
    End Sub
End Class
