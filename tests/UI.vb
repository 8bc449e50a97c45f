Imports 平方根指南.My

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the program's forms as a user would: modal dialogs are answered from a timer on the UI
''' thread, keys and mouse go through the controls' own events, and the main window is the
''' default instance that the program itself starts.
''' </summary>
Module UI
    ''' <summary>Runs answer on the first visible open form that match accepts, from inside the modal loop that shows it.</summary>
    Sub WhenShown(match As Func(Of Form, Boolean), answer As Action(Of Form))
        Dim tm As New Timer With {.Interval = 50}
        AddHandler tm.Tick, Sub()
                                Dim f As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.Visible AndAlso match(x))
                                If f Is Nothing Then Exit Sub
                                tm.Dispose()
                                answer(f)
                            End Sub
        tm.Start()
    End Sub

    Sub Answer(Of T As Form)(answer As Action(Of T))
        WhenShown(Function(f) TypeOf f Is T, Sub(f) answer(CType(f, T)))
    End Sub

    ''' <summary>Answers the next message box with its button; the returned function gives its text.</summary>
    Function AnswerMessage() As Func(Of String)
        Dim text As String = Nothing
        WhenShown(Function(f) f.GetType().Assembly Is GetType(Form).Assembly,
                  Sub(f)
                      text = CStr(Field(Of Object)(f, "msgbox_text"))
                      f.Controls.OfType(Of Button)().First().PerformClick()
                  End Sub)
        Return Function() text
    End Function

    Sub ChooseStage(stage As Integer, count As Integer)
        Answer(Of FormStart)(Sub(f)
                                 CType(f.GbStage.Controls("rbStage" & stage), RadioButton).Checked = True
                                 CType(f.GbQuestionCount.Controls("RBtnQ" & count), RadioButton).Checked = True
                                 f.BtnOK.PerformClick()
                             End Sub)
    End Sub

    ''' <summary>Opens a fresh main window as the program does, choosing stage and count in FormStart.</summary>
    Function OpenMain(stage As Integer, count As Integer) As FormMain
        MyProject.Forms.FormMain = Nothing
        ChooseStage(stage, count)
        Dim main As FormMain = MyProject.Forms.FormMain
        main.Show()
        Pump()
        Return main
    End Function

    Sub Pump()
        For i = 1 To 5
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Next
    End Sub

    ''' <summary>Raises a control's event through its protected On… method, as the control itself does.</summary>
    Sub Raise(c As Control, method As String, e As EventArgs)
        c.GetType().GetMethod(method, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance, Nothing, {e.GetType()}, Nothing).Invoke(c, {e})
    End Sub

    ''' <summary>Types keys into a text box: KeyPress first, then the box's own edit when no handler took the key.</summary>
    Sub TypeKeys(box As TextBox, keys As String)
        For Each ch In keys
            Dim e As New KeyPressEventArgs(ch)
            Raise(box, "OnKeyPress", e)
            If e.Handled Then Continue For
            If e.KeyChar = vbBack Then
                Dim at As Integer = box.SelectionStart
                box.Text = box.Text.Remove(at - 1, 1)
                box.SelectionStart = at - 1
            Else
                box.SelectedText = e.KeyChar
            End If
            Raise(box, "OnKeyUp", New KeyEventArgs(Windows.Forms.Keys.None))
        Next
    End Sub

    ''' <summary>Reads a private field of the program's class, where a job's state is kept.</summary>
    Function Field(Of T)(o As Object, name As String) As T
        Dim f As Reflection.FieldInfo = o.GetType().GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Return CType(f.GetValue(o), T)
    End Function
End Module
