Imports System.Reflection

Friend Module Helpers
    ' Dialogs are modal under Xvfb: a WinForms timer, which ticks inside their loop, answers each
    ' message box, and each file dialog at the FileName set beforehand, with its default button.
    Function Answering(Of T)(ByVal make As Func(Of T)) As T
        Using answerer As New Timer With {.Interval = 50}
            AddHandler answerer.Tick, Sub()
                                          For Each f In Application.OpenForms.Cast(Of Form).Where(Function(o) o.GetType.Assembly Is GetType(Form).Assembly).ToList
                                              If f.AcceptButton IsNot Nothing Then f.AcceptButton.PerformClick() Else f.Close()
                                          Next
                                      End Sub
            answerer.Start()
            Return make()
        End Using
    End Function

    Sub Answering(ByVal act As Action)
        Answering(Function()
                      act()
                      Return 0
                  End Function)
    End Sub

    ' A user's click on a check box: it toggles the box, then raises Click.
    Sub Tick(ByVal chk As CheckBox)
        GetType(CheckBox).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(chk, {EventArgs.Empty})
    End Sub

    ' Lets the window's timers run until done is true, for three seconds at most.
    Sub WaitFor(ByVal done As Func(Of Boolean))
        Dim until = Now.AddSeconds(3)
        While Not done() AndAlso Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub
End Module
