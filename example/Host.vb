' The host's part, and no more, so that the plug-in can be started here: the plug-in reaches the
' Logging and ProcessNotification modules by reflection on this entry assembly.

Public Module Program

    ''' <summary>
    ''' Returns 0 after every known command and 1 after the usage text; a leading "-v" is dropped
    ''' from Args, so the command is always Args(0) and its argument Args(1).
    ''' </summary>
    Public Function Main(ByVal Args() As String) As Integer
        Dim Verbose As Boolean = Args.Length > 0 AndAlso Args(0) = "-v"
        If Verbose Then Args = Args.Skip(1).ToArray()
        ' The constructor already calls ReadValues before any command runs; the namespace passed
        ' here is how the plug-in finds Logging and ProcessNotification in this assembly.
        Dim Plugin As New HM_Plugin.Plugin(GetType(Program).Namespace, Verbose)
        ' An empty command line gives "", which falls to Case Else.
        Dim Command As String = If(Args.Length > 0, Args(0), "")
        Select Case Command
            Case "check"
                Plugin.RunCheck()
                PrintStatus(Plugin)
            Case "status"
                PrintStatus(Plugin)
            Case "run"
                ' Checks fire on the plug-in's timer while this thread sleeps; "run 4" sleeps 4000
                ' ms, so how many checks run depends on the stored interval.
                Plugin.StartCheck()
                System.Threading.Thread.Sleep(CInt(Args(1)) * 1000)
                Plugin.StopCheck()
            Case "configure"
                Plugin.Configure()
            Case "export"
                Dim Doc As New System.Xml.XmlDocument()
                ' ImportNode deep-copies the returned element into Doc so that it can become the
                ' root; the saved file therefore starts at the exported element.
                Doc.AppendChild(Doc.ImportNode(Plugin.Export(), True))
                Doc.Save(Args(1))
            Case "import"
                Console.WriteLine(Plugin.Import(Args(1)))
            Case "validate"
                ' Simulate=True makes Plugin.Import skip WriteValues, so validate only prints the
                ' outcome.
                Console.WriteLine(Plugin.Import(Args(1), True))
            Case "fields"
                Dim Fields(,) As String = Plugin.GetFieldsList()
                For Row As Integer = 0 To Fields.GetUpperBound(0)
                    ' Prints columns 0 and 1 of each row, e.g. "String255 ServiceName"; Log2DB
                    ' below takes the value from column 2.
                    Console.WriteLine(Fields(Row, 0) & " " & Fields(Row, 1))
                Next
            Case "icon"
                Plugin.CheckIcon().Save(Args(1), System.Drawing.Imaging.ImageFormat.Png)
            Case Else
                Console.WriteLine("usage: ExampleHost.exe [-v] check | status | run SECONDS | configure | export FILE | import FILE | validate FILE | fields | icon FILE")
                Return 1
        End Select
        Return 0
    End Function

    Private Sub PrintStatus(ByVal Plugin As HM_Plugin.Plugin)
        Console.WriteLine("Status: " & Plugin.GetLastStatus())
        Console.WriteLine("Details: " & Plugin.GetLastStatusDetails())
        Console.WriteLine("Checked: " & Plugin.GetLastCheckTime().ToString("s"))
    End Sub

End Module

Public Module Logging

    ' Appends each message to host.log in the working directory.
    Public Sub TextFileLogging(ByVal Message As String)
        ' The relative path puts the log in the working directory.
        System.IO.File.AppendAllText("host.log", Now.ToString("s") & " " & Message & Environment.NewLine)
    End Sub

    ' Stands in for the host's database log: prints one line instead of storing a row.
    Public Sub Log2DB(ByVal Hostname As String, ByVal CheckName As String, ByVal Result As Integer, ByVal Message As String, ByVal Fields(,) As String)
        Dim Values As New List(Of String)
        For Row As Integer = 0 To Fields.GetUpperBound(0)
            ' Each field becomes name=value from columns 0 and 2, e.g. "ServiceName=Windows
            ' Update".
            Values.Add(Fields(Row, 0) & "=" & Fields(Row, 2))
        Next
        Console.WriteLine("Log2DB: " & String.Join(" | ", {Hostname, CheckName, CStr(Result), Message, String.Join(", ", Values)}))
    End Sub

End Module

Public Module ProcessNotification

    Public Sub ProcessNotificationEngine(ByVal Hostname As String, ByVal CheckName As String, ByVal Result As Integer, ByVal LastResult As Integer, ByVal LastTime As Date, ByVal Message As String, ByVal Flag As Boolean)
        ' Line breaks in the message become "; " so each notification stays on one output line.
        Console.WriteLine("Notification: " & String.Join(" | ", {Hostname, CheckName, CStr(Result), CStr(LastResult), LastTime.ToString("s"), Message.Replace(vbCrLf, "; "), CStr(Flag)}))
    End Sub

End Module
