''' <summary>Drives the real form as a user would: starts it, clicks, and answers its dialogs.</summary>
Module Ui

    Private answering As Timer
    Public ReadOnly Folder As String = AppDomain.CurrentDomain.BaseDirectory

    ''' <summary>Starts the form as My.Application does, with My.Application's folder beside Daisy.exe.</summary>
    Public Function StartForm() As Daisy.fmDaisy
        answering?.Stop()
        Dim app As Object = Daisy.My.MyProject.Application
        GetType(ApplicationServices.ApplicationBase).GetField("m_AssemblyInfo", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(app, New ApplicationServices.AssemblyInfo(GetType(Daisy.fmDaisy).Assembly))
        Dim f As New Daisy.fmDaisy
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>Raises a control's event, e.g. "OnClick", through its handlers.</summary>
    Public Sub Raise(ByVal c As Control, ByVal name As String)
        GetType(Control).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, New Object() {EventArgs.Empty})
    End Sub

    ''' <summary>Fills each InputBox with the text and closes it with OK; closes each message box.
    ''' The captions of the dialogs seen are listed in the returned list.</summary>
    Public Function Answer(ByVal text As String) As List(Of String)
        Dim seen As New List(Of String)
        answering?.Stop()
        Dim t As New Timer With {.Interval = 100}
        answering = t
        AddHandler t.Tick, Sub()
                               For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToArray()
                                   seen.Add(f.Text)
                                   For Each box In f.Controls.OfType(Of TextBox)()
                                       box.Text = text
                                   Next
                                   f.DialogResult = DialogResult.OK
                               Next
                           End Sub
        t.Start()
        Return seen
    End Function

    ''' <summary>A sheet of a workbook beside Daisy.exe, read with NPOI.</summary>
    Public Function Sheet(ByVal file As String, ByVal name As String) As NPOI.SS.UserModel.ISheet
        Using s = IO.File.OpenRead(IO.Path.Combine(Folder, file))
            Return New NPOI.HSSF.UserModel.HSSFWorkbook(s).GetSheet(name)
        End Using
    End Function

End Module
