''' <summary>
''' Points the program's folders at a fresh temporary folder through Redirect.txt beside the
''' program, as GetMyDaldarixFolder reads it, and opens forms where a user would see them.
''' </summary>
Public MustInherit Class Sandbox
    Implements IDisposable

    Protected ReadOnly Root As String = IO.Path.Combine(IO.Path.GetTempPath(), "dalteTia-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly lForms As New List(Of Form)

    Protected Sub New()
        IO.Directory.CreateDirectory(Root)
        IO.File.WriteAllText(IO.Path.Combine(pelritoUtils.getAppPath(), "Redirect.txt"), Root)
    End Sub

    Protected ReadOnly Property DesktopData As String
        Get
            Return Root & "\DesktopData"
        End Get
    End Property

    Protected Function Shown(Of T As {Form, New})() As T
        Dim frm As New T
        frm.Show()
        Application.DoEvents()
        lForms.Add(frm)
        Return frm
    End Function

    ''' <summary>The form's private methods behind the handlers that ask through a modal box.</summary>
    Protected Shared Function CallPrivate(frm As Object, sMethod As String, ParamArray args As Object()) As Object
        Return frm.GetType().GetMethod(sMethod, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm, args)
    End Function

    ''' <summary>
    ''' Runs act and hands the first modal box it opens to answer, or closes it; returns that box's title.
    ''' </summary>
    Protected Shared Function AnswerNextBox(act As Action, Optional answer As Action(Of Form) = Nothing) As String
        Dim sTitle As String = Nothing
        Dim failure As Exception = Nothing
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               Dim box As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Modal)
                               If box Is Nothing Then Return
                               ' Any further box is closed, so that a failure can't leave one waiting.
                               If sTitle IsNot Nothing Then box.Close() : Return
                               sTitle = box.Text
                               Try
                                   If answer IsNot Nothing Then answer(box)
                               Catch ex As Exception
                                   failure = ex
                               End Try
                               If box.Visible Then box.Close()
                           End Sub
        t.Start()
        act()
        t.Dispose()
        If failure IsNot Nothing Then Throw failure
        Return sTitle
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        lForms.ForEach(Sub(f) f.Dispose())
        IO.File.Delete(IO.Path.Combine(pelritoUtils.getAppPath(), "Redirect.txt"))
        IO.Directory.Delete(Root, True)
    End Sub

End Class
