Imports System.IO
Imports System.Reflection

' Creates Form1 with the stand-in's devices attached, reaches its private members and raises its
' controls' events, as the window does.
Module FormDriver

    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public

    ' Each test uses its own device, since the stand-in keeps every chip for the whole run.
    Public ReadOnly ImageDir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName

    Function NewForm() As FanduineW1.Form1
        Environment.SetEnvironmentVariable("FTD2XX_DEVICES", "A9000001:1E950F A9000002:1E930B A9000003:1E950F A9000004:1E930B A9000005:1E950F")
        Environment.SetEnvironmentVariable("FTD2XX_IMAGE_DIR", ImageDir)
        Return New FanduineW1.Form1()
    End Function

    Function CallPrivate(target As Object, name As String, ParamArray args() As Object) As Object
        Try
            Return target.GetType().GetMethod(name, Flags).Invoke(target, args)
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Function

    ' A control (a WithEvents property) or a field of the form.
    Function Member(Of T)(target As Object, name As String) As T
        Dim control = target.GetType().GetProperty(name, Flags)
        If control IsNot Nothing Then Return CType(control.GetValue(target), T)
        Return CType(target.GetType().GetField(name, Flags).GetValue(target), T)
    End Function

    ' Raises a control's event through its protected On... method, so the Handles clauses run.
    Sub Raise(control As Object, eventName As String)
        Dim t As Type = control.GetType()
        Dim raiser As MethodInfo = Nothing
        Do While raiser Is Nothing
            raiser = t.GetMethod("On" & eventName, BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, {GetType(EventArgs)}, Nothing)
            t = t.BaseType
        Loop
        raiser.Invoke(control, {EventArgs.Empty})
    End Sub

    ' Chooses a device in the FT232RL list, which reads the chip.
    Sub ChooseDevice(form As FanduineW1.Form1, serial As String, hvsp As Boolean)
        Member(Of RadioButton)(form, If(hvsp, "Mode_HVSP", "Mode_LVSP")).Checked = True
        Dim list = Member(Of ComboBox)(form, "FT232RL_Serial")
        Raise(list, "Click")
        list.SelectedItem = serial
    End Sub

    Function Message(name As String) As String
        Return New Resources.ResourceManager("FanduineW1.Resources", GetType(FanduineW1.Form1).Assembly).GetString(name)
    End Function
End Module
