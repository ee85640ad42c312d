Imports System.Reflection

''' <summary>
''' Answers the modal dialogs and message boxes that a test's own calls open: a timer on the test's
''' thread finds each new modal form of that thread, notes its text and answers it with the next
''' queued answer, or else with OK. The splash screen, modal on its own thread, is left to close
''' itself (Mono's InvokeRequired can miss its thread).
''' </summary>
Public Class DialogAnswerer
    Implements IDisposable

    Public ReadOnly Texts As New List(Of String)
    Private ReadOnly m_oAnswers As New Queue(Of Action(Of Form))
    Private ReadOnly m_oSeen As New HashSet(Of Form)
    Private WithEvents m_oTimer As New Timer With {.Interval = 50}

    Public Sub New()
        m_oTimer.Start()
    End Sub

    Public Sub Answer(ByVal oAnswer As Action(Of Form))
        m_oAnswers.Enqueue(oAnswer)
    End Sub

    Private Sub m_oTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_oTimer.Tick
        For Each oForm As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If oForm.Modal AndAlso oForm.Visible AndAlso Not oForm.InvokeRequired AndAlso Not TypeOf oForm Is Batch_DGN.frmSplashScreen AndAlso m_oSeen.Add(oForm) Then
                Texts.Add(TextOf(oForm))
                If m_oAnswers.Count > 0 Then
                    ' Run after this tick, so that a dialog the answer opens is answered in turn.
                    Dim oAnswer As Action(Of Form) = m_oAnswers.Dequeue()
                    Dim oDialog As Form = oForm
                    oDialog.BeginInvoke(New Action(Sub() oAnswer(oDialog)))
                Else
                    oForm.DialogResult = DialogResult.OK
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' A message box's message, or else the form's title.
    ''' </summary>
    Public Shared Function TextOf(ByVal oForm As Form) As String
        Dim oMessage As FieldInfo = oForm.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
        If oMessage IsNot Nothing Then Return CStr(oMessage.GetValue(oForm))
        Return oForm.Text
    End Function

    Public Shared Sub Click(ByVal oForm As Form, ByVal sButton As String)
        DirectCast(oForm.Controls.Find(sButton, True)(0), Button).PerformClick()
    End Sub

    ''' <summary>
    ''' Pumps messages until the condition holds or the time is up.
    ''' </summary>
    Public Shared Function WaitFor(ByVal oCondition As Func(Of Boolean), Optional ByVal iSeconds As Integer = 10) As Boolean
        Dim dEnd As Date = Now.AddSeconds(iSeconds)
        While Not oCondition() AndAlso Now < dEnd
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return oCondition()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        m_oTimer.Dispose()
    End Sub
End Class
