' Helpers shared by the tests: each test gets its own settings folder and stand-in stores in a
' temporary folder, and drives the Form1 default instance that the program starts with.
Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module Program
    Public Root As String

    ''' <summary>Fresh temporary settings folder and stores; no Form1 open.</summary>
    Public Sub Reset()
        WindowsApplication1.My.MyProject.Forms.Form1 = Nothing
        Root = IO.Path.Combine(IO.Path.GetTempPath(), "cs-tests", Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(Root)
        Environment.SetEnvironmentVariable("HOME", Root)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", IO.Path.Combine(Root, "config"))
        Environment.SetEnvironmentVariable("OUTLOOK_STORE", IO.Path.Combine(Root, "outlook.xml"))
        Environment.SetEnvironmentVariable("GDATA_STORE", IO.Path.Combine(Root, "gdata"))
        Environment.SetEnvironmentVariable("OUTLOOK_PICKFOLDER", Nothing)
        IO.Directory.CreateDirectory(Application.UserAppDataPath)
    End Sub

    ''' <summary>The main form as the program creates it (the default instance), shown and loaded.</summary>
    Public Function Start() As WindowsApplication1.Form1
        WindowsApplication1.My.MyProject.Forms.Form1 = Nothing
        Dim form = WindowsApplication1.My.MyProject.Forms.Form1
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    Public Function SettingsFile(ByVal name As String) As String
        Return IO.Path.Combine(Application.UserAppDataPath, name)
    End Function

    ''' <summary>Raises the control's Click as a user's click does; message boxes it shows are
    ''' closed and their texts returned.</summary>
    Public Function Click(ByVal control As Control) As List(Of String)
        Dim shown As New List(Of String)
        Using closer As New Timer With {.Interval = 50}
            AddHandler closer.Tick, Sub()
                                        For Each f In Application.OpenForms.Cast(Of Form)().ToList()
                                            If f.GetType().Name = "MessageBoxForm" Then
                                                shown.Add(String.Join(" ", f.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic).Where(Function(x) x.FieldType Is GetType(String)).Select(Function(x) x.GetValue(f))))
                                                f.Close()
                                            End If
                                        Next
                                    End Sub
            closer.Start()
            GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(control, {EventArgs.Empty})
            Application.DoEvents()
        End Using
        Return shown
    End Function

    Public Sub Tick(ByVal timer As Timer)
        GetType(Timer).GetMethod("OnTick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(timer, {EventArgs.Empty})
        Application.DoEvents()
    End Sub

    Public Function Field(ByVal form As Object, ByVal name As String) As Object
        Return form.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(form)
    End Function

    Public Sub SetField(ByVal form As Object, ByVal name As String, ByVal value As Object)
        form.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).SetValue(form, value)
    End Sub

    Public Function CallMethod(ByVal form As Object, ByVal name As String, ParamArray args As Object()) As Object
        Return form.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(form, args)
    End Function
End Module
