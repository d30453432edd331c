Imports System.Collections.Concurrent
Imports System.Threading

''' <summary>
''' Test helpers for the windows: all window work runs on one thread, message boxes are closed and
''' their texts kept, and FormDYP is started in a folder of its own behind its licence check.
''' </summary>
Module Ui
    Private ReadOnly work As New BlockingCollection(Of Action)
    Private ReadOnly windowThread As Thread = StartThread()
    ''' <summary>The SQL server stand-in, as the program's connection string names it.</summary>
    Public Const Db As String = "Host=127.0.0.1;Port=1433;Username=<user>;Password=<password>;Database=<database>"
    Private Const Hidden As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    Private Function StartThread() As Thread
        Dim t As New Thread(Sub()
                                For Each a As Action In work.GetConsumingEnumerable()
                                    a()
                                Next
                            End Sub)
        t.IsBackground = True
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        Return t
    End Function

    ''' <summary>
    ''' Runs action on the window thread; returns the texts of the message boxes it showed.
    ''' </summary>
    Function Run(ByVal action As Action) As List(Of String)
        Dim texts As New List(Of String)
        Dim failure As Exception = Nothing
        Using done As New ManualResetEventSlim
            work.Add(Sub()
                         Dim timer As New Windows.Forms.Timer With {.Interval = 100}
                         AddHandler timer.Tick, Sub()
                                                    For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                                        If f.GetType().Name = "MessageBoxForm" Then
                                                            texts.Add(CStr(f.GetType().GetField("msgbox_text", Hidden).GetValue(f)))
                                                            f.Close()
                                                        End If
                                                    Next
                                                End Sub
                         timer.Start()
                         Try
                             action()
                             Application.DoEvents()
                         Catch ex As Exception
                             failure = ex
                         Finally
                             timer.Dispose()
                             done.Set()
                         End Try
                     End Sub)
            done.Wait()
        End Using
        If failure IsNot Nothing Then Throw New Exception(failure.ToString(), failure)
        Return texts
    End Function

    ''' <summary>
    ''' Calls a private member of an object, such as an event handler of a form.
    ''' </summary>
    Function CallPrivate(ByVal target As Object, ByVal name As String, ParamArray args() As Object) As Object
        Return target.GetType().GetMethod(name, Hidden Or BindingFlags.Public).Invoke(target, args)
    End Function

    Function GetPrivate(ByVal target As Object, ByVal name As String) As Object
        Return target.GetType().GetField(name, Hidden).GetValue(target)
    End Function

    Sub SetPrivate(ByVal target As Object, ByVal name As String, ByVal value As Object)
        target.GetType().GetField(name, Hidden).SetValue(target, value)
    End Sub

    ''' <summary>
    ''' Makes a new working folder with the program's data files, and a new default FormDYP in it.
    ''' licensed sets the private sqlopen to "true" before Load, as the maker's switch would; prepare
    ''' may write files (config.xml) into the folder first.
    ''' </summary>
    Function StartFormDYP(Optional ByVal licensed As Boolean = True, Optional ByVal prepare As Action(Of String) = Nothing) As Cjyp.FormDYP
        Dim folder As String = Path.Combine(Path.GetTempPath(), "cjyp-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(folder, "data"))
        For Each f As String In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data"))
            File.Copy(f, Path.Combine(folder, "data", Path.GetFileName(f)))
        Next
        If prepare IsNot Nothing Then prepare(folder)
        Dim form As Cjyp.FormDYP = Nothing
        Run(Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                    f.Dispose()
                Next
                Cjyp.My.MyProject.Forms.FormDYP = Nothing
                Directory.SetCurrentDirectory(folder)
                form = Cjyp.My.MyProject.Forms.FormDYP
                If licensed Then SetPrivate(form, "sqlopen", "true")
            End Sub)
        Return form
    End Function
End Module
