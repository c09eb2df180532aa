Imports System.Reflection
Imports System.Threading

''' <summary>
''' Runs a program's forms on their own STA thread, as the program would, and answers the
''' message boxes that they show, keeping each box's text.
''' </summary>
Public Class Ui
    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly uiThread As Thread
    Private ReadOnly watcher As System.Threading.Timer

    Public Sub New(start As Action)
        uiThread = New Thread(Sub() start())
        uiThread.SetApartmentState(ApartmentState.STA)
        uiThread.IsBackground = True
        uiThread.Start()
        watcher = New System.Threading.Timer(AddressOf AnswerBoxes, Nothing, 50, 50)
    End Sub

    Private Sub AnswerBoxes(state As Object)
        Try
            For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                If f.GetType().Name = "MessageBoxForm" AndAlso f.IsHandleCreated Then
                    f.BeginInvoke(Sub() CloseBox(f))
                End If
            Next
        Catch ex As InvalidOperationException
        End Try
    End Sub

    Private Sub CloseBox(f As Form)
        If f.IsDisposed OrElse Not f.Visible Then Return
        Dim text = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
        SyncLock Messages
            Messages.Add(CStr(text))
        End SyncLock
        f.DialogResult = DialogResult.OK
    End Sub

    ''' <summary>Waits until the condition holds, or fails after the timeout.</summary>
    Public Shared Sub WaitFor(condition As Func(Of Boolean), Optional seconds As Integer = 20)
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
    Public Shared Function FormOf(Of T As Form)() As T
        Dim found As T = Nothing
        WaitFor(Function()
                    found = Application.OpenForms.OfType(Of T).FirstOrDefault()
                    Return found IsNot Nothing AndAlso found.IsHandleCreated
                End Function)
        Return found
    End Function

    ''' <summary>Runs work on the form's UI thread and returns its result.</summary>
    Public Shared Function OnUi(Of R)(f As Control, work As Func(Of R)) As R
        Return CType(f.Invoke(work), R)
    End Function

    Public Sub Close(f As Form)
        f.Invoke(Sub() f.Close())
        watcher.Dispose()
    End Sub
End Class
