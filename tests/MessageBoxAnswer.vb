Imports System.Reflection

''' <summary>
''' Answers the next message box shown on the test's thread with the given button and keeps its
''' caption, text, buttons and icon kind (read from Mono's MessageBoxForm).
''' </summary>
Public Class MessageBoxAnswer
    Implements IDisposable

    Public Caption As String
    Public Text As String
    Public Buttons As MessageBoxButtons
    Public Icon As String
    Private ReadOnly Timer As New System.Windows.Forms.Timer With {.Interval = 50}

    Public Sub New(ByVal Reply As DialogResult)
        AddHandler Timer.Tick,
            Sub()
                For Each f As Form In Application.OpenForms
                    If f.GetType().Name = "MessageBoxForm" Then
                        Timer.Stop()
                        Caption = f.Text
                        Text = CStr(Field(f, "msgbox_text"))
                        Buttons = CType(Field(f, "msgbox_buttons"), MessageBoxButtons)
                        Icon = Field(f, "alert_type").ToString()
                        f.DialogResult = Reply
                        Exit For
                    End If
                Next
            End Sub
        Timer.Start()
    End Sub

    Private Shared Function Field(ByVal f As Form, ByVal name As String) As Object
        Return f.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Timer.Dispose()
    End Sub
End Class
