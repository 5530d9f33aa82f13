Imports System.Reflection

' Message boxes share the registry and the one display: the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module MessageBoxes
    ' Mono's message box is a Form of this type, which keeps its text in this field.
    Private ReadOnly BoxType As Type = GetType(MessageBox).GetNestedType("MessageBoxForm", BindingFlags.NonPublic)
    Private ReadOnly BoxText As FieldInfo = BoxType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)

    ''' <summary>
    ''' Runs the action, closing each message box that it shows; returns them as "caption: text".
    ''' </summary>
    Function Closing(ByVal action As Action) As List(Of String)
        Dim shown As New List(Of String)
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick,
                Sub()
                    For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType() Is BoxType AndAlso f.Visible).ToList()
                        shown.Add(box.Text & ": " & CStr(BoxText.GetValue(box)))
                        box.Close()
                    Next
                End Sub
            timer.Start()
            action()
        End Using
        Return shown
    End Function
End Module
