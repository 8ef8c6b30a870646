Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the main window as splash does, and reaches Form1's private members, which the
''' program's own code calls.
''' </summary>
Public Module TestHelpers
    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic

    ''' <summary>A new main window, loaded (Form1_Load run) and shown, English unless told.</summary>
    Public Function StartForm1(Optional ByVal Language As String = "EN") As QUATALOR.Form1
        Settle()
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\Ixdalin\QUATALOR").SetValue("Language", Language)
        QUATALOR.Form1.DPI = 96
        QUATALOR.Form1.DefInstance = Nothing
        Dim f As QUATALOR.Form1 = QUATALOR.Form1.DefInstance
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>Shows planning step Choice, as a click on the step menu does.</summary>
    Public Sub GoToStep(ByVal f As Object, ByVal Choice As Integer)
        SetPrivate(f, "Submenu", 3)
        SetPrivate(f, "SubMenuChoice", Choice)
        CallPrivate(f, "SubMenuClicked")
    End Sub

    ''' <summary>
    ''' Runs the finalizers of what earlier tests left while this thread waits. Under Mono they call into
    ''' libgdiplus, whose heap is corrupted when the UI thread draws at the same time (a native abort).
    ''' </summary>
    Public Sub Settle()
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub

    ''' <summary>
    ''' Runs act and answers every box the code shows meanwhile: a MsgBox is closed, or with accept
    ''' its default button pressed, as is a file dialog's (its text is kept, and a fileName given is
    ''' typed into its name box first); the save-first box (YNB) gets the button named. Returns the
    ''' texts seen.
    ''' </summary>
    Public Function Answer(ByVal act As Action, Optional ByVal YNBButton As String = "bCancel", Optional ByVal accept As Boolean = False, Optional ByVal fileName As String = Nothing) As List(Of String)
        Dim seen As New List(Of String)
        Dim tm As New Timer With {.Interval = 150}
        AddHandler tm.Tick, Sub()
                                For Each o As Form In Application.OpenForms.Cast(Of Form).ToList
                                    If o.GetType.Name = "MessageBoxForm" Then
                                        seen.Add(o.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(o))
                                        If accept Then CType(o.AcceptButton, Button).PerformClick() Else o.Close()
                                    ElseIf accept AndAlso o.Modal AndAlso o.AcceptButton IsNot Nothing Then
                                        seen.Add(o.Text)
                                        If fileName IsNot Nothing Then o.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = fileName
                                        CType(o.AcceptButton, Button).PerformClick()
                                    ElseIf TypeOf o Is QUATALOR.YesNoBox AndAlso o.Visible Then
                                        seen.Add("YNB")
                                        CType(GetPrivate(o, YNBButton), Button).PerformClick()
                                    End If
                                Next
                            End Sub
        tm.Start()
        Try
            act()
        Finally
            tm.Stop()
            tm.Dispose()
        End Try
        Return seen
    End Function

    Public Function CallPrivate(ByVal obj As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Dim t As Type = obj.GetType
        Do
            For Each m As MethodInfo In t.GetMethods(Flags Or BindingFlags.DeclaredOnly)
                If m.Name = name AndAlso m.GetParameters.Length = args.Length Then
                    Try
                        Return m.Invoke(obj, args)
                    Catch ex As TargetInvocationException
                        Throw ex.InnerException
                    End Try
                End If
            Next
            t = t.BaseType
        Loop While t IsNot Nothing
        Throw New MissingMethodException(obj.GetType.Name, name)
    End Function

    Public Function GetPrivate(ByVal obj As Object, ByVal name As String) As Object
        Dim t As Type = obj.GetType
        Do
            Dim f As FieldInfo = t.GetField(name, Flags Or BindingFlags.DeclaredOnly)
            If f IsNot Nothing Then Return f.GetValue(obj)
            Dim p As PropertyInfo = t.GetProperty(name, Flags Or BindingFlags.DeclaredOnly)
            If p IsNot Nothing Then Return p.GetValue(obj, Nothing)
            t = t.BaseType
        Loop While t IsNot Nothing
        Throw New MissingFieldException(obj.GetType.Name, name)
    End Function

    Public Sub SetPrivate(ByVal obj As Object, ByVal name As String, ByVal value As Object)
        Dim t As Type = obj.GetType
        Do
            Dim f As FieldInfo = t.GetField(name, Flags Or BindingFlags.DeclaredOnly)
            If f IsNot Nothing Then f.SetValue(obj, value) : Exit Sub
            t = t.BaseType
        Loop While t IsNot Nothing
        Throw New MissingFieldException(obj.GetType.Name, name)
    End Sub
End Module
