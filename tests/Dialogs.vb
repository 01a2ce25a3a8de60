Imports System.Reflection

Friend Module Dialogs
    ' Message boxes are modal under Xvfb: a WinForms timer, which ticks inside their loop, closes them.
    Function Closing(Of T)(ByVal make As Func(Of T)) As T
        Using closer As New Timer With {.Interval = 50}
            AddHandler closer.Tick, Sub()
                                        For Each f In Application.OpenForms.Cast(Of Form).Where(Function(o) o.GetType.Name = "MessageBoxForm").ToList
                                            f.Close()
                                        Next
                                    End Sub
            closer.Start()
            Return make()
        End Using
    End Function

    ' A user's click on a check box: it toggles the box, then raises Click.
    Sub Tick(ByVal chk As CheckBox)
        GetType(CheckBox).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(chk, {EventArgs.Empty})
    End Sub
End Module
