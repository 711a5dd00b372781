<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the example host under Mono in a folder of its own, with its own services table and the
''' check's registry key deleted first.
''' </summary>
Public Class Host

    Public Const KeyName As String = "SOFTWARE\HealthMonitor\Check\CheckServices"
    Public ReadOnly Folder As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
    Public ReadOnly Table As String = IO.Path.Combine(Folder, "services.txt")

    Public Sub New(ParamArray Services() As String)
        IO.Directory.CreateDirectory(Folder)
        WriteTable(Services)
        Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree(KeyName, False)
    End Sub

    ' Each service is "DisplayName StartMode State" with tabs between.
    Public Sub WriteTable(ParamArray Services() As String)
        IO.File.WriteAllLines(Table, Services)
    End Sub

    Public ReadOnly Property Log As String
        Get
            Dim LogFile As String = IO.Path.Combine(Folder, "host.log")
            Return If(IO.File.Exists(LogFile), IO.File.ReadAllText(LogFile), "")
        End Get
    End Property

    Public Function Setting(ByVal Name As String) As String
        Using Key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(KeyName)
            Return CStr(Key.GetValue(Name))
        End Using
    End Function

    Public Function ServiceFlag(ByVal DisplayName As String) As String
        Using Key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(KeyName & "\ServiceList")
            Return CStr(Key.GetValue(DisplayName))
        End Using
    End Function

    ' Runs one command and gives its output; OnLine sees each line as it comes.
    Public Function Run(ByVal Arguments As String, Optional ByVal OnLine As Action(Of String) = Nothing) As String
        Dim Info As New ProcessStartInfo("mono", """" & IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ExampleHost.exe") & """ " & Arguments)
        Info.WorkingDirectory = Folder
        Info.UseShellExecute = False
        Info.RedirectStandardOutput = True
        Info.EnvironmentVariables("WMI_SERVICES") = Table
        ' With no display, a message box fails the run at once instead of waiting for a click.
        Info.EnvironmentVariables.Remove("DISPLAY")
        Dim Output As New Text.StringBuilder()
        Using Proc As Process = Process.Start(Info)
            AddHandler Proc.OutputDataReceived,
                Sub(sender, e)
                    If e.Data Is Nothing Then Return
                    SyncLock Output
                        Output.AppendLine(e.Data)
                    End SyncLock
                    If OnLine IsNot Nothing Then OnLine(e.Data)
                End Sub
            Proc.BeginOutputReadLine()
            Proc.WaitForExit()
            Assert.Equal(0, Proc.ExitCode)
        End Using
        Return Output.ToString()
    End Function

End Class
