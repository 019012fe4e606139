Imports System.Collections.Generic
Imports System.Reflection

''' <summary>
''' Answers every message box that opens while it lives with the given button, on whatever thread
''' the box runs, and keeps what each showed (read from Mono's MessageBoxForm): the last box's
''' caption, text, buttons and icon kind, and the texts of all of them.
''' </summary>
Public Class MessageBoxAnswer
    Implements IDisposable

    Public Caption As String
    Public Text As String
    Public Buttons As MessageBoxButtons
    Public Icon As String
    Public ReadOnly Texts As New List(Of String)
    Private ReadOnly Answered As New HashSet(Of Form)
    Private ReadOnly Timer As Threading.Timer

    Public Sub New(ByVal Reply As DialogResult)
        Timer = New Threading.Timer(Sub() Look(Reply), Nothing, 50, 50)
    End Sub

    Private Sub Look(ByVal Reply As DialogResult)
        SyncLock Answered
            Try
                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                    If f.GetType().Name = "MessageBoxForm" AndAlso f.IsHandleCreated AndAlso Answered.Add(f) Then
                        f.BeginInvoke(New MethodInvoker(
                            Sub()
                                Caption = f.Text
                                Text = CStr(Field(f, "msgbox_text"))
                                Buttons = CType(Field(f, "msgbox_buttons"), MessageBoxButtons)
                                Icon = Field(f, "alert_type").ToString()
                                SyncLock Texts
                                    Texts.Add(Text)
                                End SyncLock
                                f.DialogResult = Reply
                            End Sub))
                    End If
                Next
            Catch ex As InvalidOperationException
                ' The list of open forms changed while it was read; the next tick looks again.
            End Try
        End SyncLock
    End Sub

    Private Shared Function Field(ByVal f As Form, ByVal name As String) As Object
        Return f.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Timer.Dispose()
    End Sub
End Class
