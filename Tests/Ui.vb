Imports System.Collections.Generic
Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Threading
Imports System.Windows.Forms
Imports Xunit

' The forms share one set of answers and the open forms, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs a test's steps on an STA thread, as the programs' Main does, and stands in for the user
''' at the message boxes and input box that the forms open: it types the queued answer into an
''' input box and clicks OK, and records and closes each message box.
''' </summary>
Public Class Ui
    Public Shared Answers As New Queue(Of String)
    ''' <summary>Each message box shown, as "caption: text".</summary>
    Public Shared Messages As New List(Of String)

    Public Shared Sub Run(ByVal steps As Action)
        Dim errFound As Exception = Nothing
        Answers.Clear()
        Messages.Clear()
        Dim thrUi As New Thread(Sub()
                                    Dim tmrAnswer As New System.Windows.Forms.Timer()
                                    tmrAnswer.Interval = 100
                                    AddHandler tmrAnswer.Tick, AddressOf Answer
                                    tmrAnswer.Start()
                                    Try
                                        steps()
                                    Catch e As Exception
                                        errFound = e
                                    Finally
                                        tmrAnswer.Dispose()
                                        For Each frm As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form)())
                                            frm.Dispose()
                                        Next
                                    End Try
                                End Sub)
        thrUi.SetApartmentState(ApartmentState.STA)
        thrUi.Start()
        thrUi.Join()
        If errFound IsNot Nothing Then ExceptionDispatchInfo.Capture(errFound).Throw()
    End Sub

    ''' <summary>Lets the form handle its events until the condition holds, for up to ten seconds.</summary>
    Public Shared Function WaitFor(ByVal condition As Func(Of Boolean)) As Boolean
        Dim dtmEnd As Date = Now.AddSeconds(10)
        Do Until condition() OrElse Now > dtmEnd
            Application.DoEvents()
            Thread.Sleep(20)
        Loop
        Return condition()
    End Function

    Private Shared Sub Answer(ByVal sender As Object, ByVal e As EventArgs)
        For Each frm As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form)())
            If Not frm.Modal OrElse Not frm.Visible Then Continue For
            Dim fldText As FieldInfo = frm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            If fldText IsNot Nothing Then
                Messages.Add(frm.Text & ": " & CStr(fldText.GetValue(frm)))
                frm.Close()
            Else
                Dim txtInput As Control = FindInput(frm)
                If txtInput IsNot Nothing AndAlso Answers.Count > 0 Then txtInput.Text = Answers.Dequeue()
                frm.AcceptButton.PerformClick()
            End If
        Next
    End Sub

    ''' <summary>The input box's text box, or the file name box of Mono's file dialog.</summary>
    Private Shared Function FindInput(ByVal ctlParent As Control) As Control
        For Each ctl As Control In ctlParent.Controls
            If TypeOf ctl Is TextBox OrElse (ctl.GetType() Is GetType(ComboBox) AndAlso CType(ctl, ComboBox).DropDownStyle = ComboBoxStyle.DropDown) Then Return ctl
            Dim ctlFound As Control = FindInput(ctl)
            If ctlFound IsNot Nothing Then Return ctlFound
        Next
        Return Nothing
    End Function
End Class
