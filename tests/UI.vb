Imports 平方根指南.My

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the program's forms as a user would: modal dialogs are answered from a timer on the UI
''' thread, and the main window is the default instance that the program itself starts.
''' </summary>
Module UI
    ''' <summary>Runs answer on the first open form of type T once it shows, while the caller waits in a modal loop.</summary>
    Sub Answer(Of T As Form)(answer As Action(Of T))
        Dim tm As New Timer With {.Interval = 50}
        AddHandler tm.Tick, Sub()
                                Dim f As T = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                                If f Is Nothing OrElse Not f.Visible Then Exit Sub
                                tm.Dispose()
                                answer(f)
                            End Sub
        tm.Start()
    End Sub

    ''' <summary>The text of the open message box, answered with its first button.</summary>
    Function AnswerMessage() As Func(Of String)
        Dim text As String = Nothing
        Answer(Of Form)(Sub(f)
                            text = CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(f))
                            f.Controls.OfType(Of Button)().First().PerformClick()
                        End Sub)
        Return Function() text
    End Function

    ''' <summary>Opens the main window as the program does, choosing stage and count in FormStart.</summary>
    Function OpenMain(stage As Integer, count As Integer) As FormMain
        MyProject.Forms.FormMain = Nothing
        Answer(Of FormStart)(Sub(f)
                                 CType(f.GbStage.Controls("rbStage" & stage), RadioButton).Checked = True
                                 CType(f.GbQuestionCount.Controls("RBtnQ" & count), RadioButton).Checked = True
                                 f.BtnOK.PerformClick()
                             End Sub)
        Dim main As FormMain = MyProject.Forms.FormMain
        main.Show()
        Application.DoEvents()
        Return main
    End Function

    Sub Pump()
        For i = 1 To 5
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Next
    End Sub
End Module

Module Reflect
    ''' <summary>Reads a private field of the program's class, where a job's state is kept.</summary>
    Function Field(Of T)(o As Object, name As String) As T
        Return CType(o.GetType().GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(o), T)
    End Function
End Module
