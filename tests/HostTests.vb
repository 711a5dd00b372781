''' <summary>
''' Drives the example host as a mono process, one command per Run, each test with a fresh folder,
''' services table and deleted registry key, and checks console output, host.log and the stored
''' registry values. Commands within one test build on each other: the first run stores defaults,
''' import replaces the stored settings, and later runs read them back. The constants are
''' services-table lines of DisplayName, StartMode and State. SettingsFile writes the layout that
''' Export produces, with Windows Update as its one flagged service.
''' </summary>
Public Class HostTests

    Friend Const Spooler As String = "Print Spooler" & vbTab & "Auto" & vbTab & "Running"
    Friend Const Update As String = "Windows Update" & vbTab & "Auto" & vbTab & "Stopped"
    Private Const UpdateRunning As String = "Windows Update" & vbTab & "Auto" & vbTab & "Running"
    Friend Const Fax As String = "Fax" & vbTab & "Manual" & vbTab & "Stopped"

    ' The settings that Export writes, with one service flagged.
    Private Function SettingsFile(ByVal TheHost As Host, ByVal CheckEnabled As String, Optional ByVal WithHostname As Boolean = True) As String
        ' Row 0 of ServiceArray holds flags and row 1 holds names; NumOfService is the top index,
        ' so 0 means one service, just as Export writes 1 for two.
        Dim FileName As String = IO.Path.Combine(TheHost.Folder, "settings.xml")
        IO.File.WriteAllText(FileName,
            "<Settings><CheckServices><CheckSeconds>1</CheckSeconds><CheckEnabled>" & CheckEnabled & "</CheckEnabled>" &
            "<LoggingEnabled>True</LoggingEnabled>" & If(WithHostname, "<Hostname>there</Hostname>", "") &
            "<ServiceArray_0_0>1</ServiceArray_0_0><ServiceArray_1_0>Windows Update</ServiceArray_1_0>" &
            "<NumOfService>0</NumOfService></CheckServices></Settings>")
        Return FileName
    End Function

    <Fact>
    Public Sub FirstStartStoresDefaultsAndServiceListWithNoStatusYet()
        Dim TheHost As New Host(Spooler, Update, Fax)
        Dim Output As String = TheHost.Run("status")

        Assert.Equal("600", TheHost.Setting("CheckSeconds"))
        Assert.Equal("True", TheHost.Setting("CheckEnabled"))
        Assert.Equal("False", TheHost.Setting("LoggingEnabled"))
        Assert.Equal(Environment.MachineName, TheHost.Setting("Hostname"))
        ' The two Auto services are flagged 1 and the Manual Fax 0; no check has run yet, so the
        ' status is 0 and the details are null.
        Assert.Equal("1", TheHost.ServiceFlag("Print Spooler"))
        Assert.Equal("1", TheHost.ServiceFlag("Windows Update"))
        Assert.Equal("0", TheHost.ServiceFlag("Fax"))
        Assert.Contains("Status: 0", Output)
        Assert.Contains("Details: The result details is null", Output)
    End Sub

    <Fact>
    Public Sub CheckNowReportsTheStoppedFlaggedServiceOnly()
        Dim TheHost As New Host(Spooler, Update, Fax)
        Dim Output As String = TheHost.Run("check")

        ' Only Windows Update is both flagged and stopped; Fax is stopped but unflagged. A manual
        ' check sends no notification, and the stored GetLastStatus lets a new process report 2.
        Assert.Contains("Status: 2", Output)
        Assert.Contains("Details: Windows Update: Stopped", Output)
        Assert.DoesNotContain("Fax", Output)
        Assert.DoesNotContain("Notification:", Output)
        Assert.Equal("2", TheHost.Setting("GetLastStatus"))
        Assert.Contains("Status: 2", TheHost.Run("status"))
    End Sub

    <Fact>
    Public Sub ADisplayNameWithAQuoteIsStillFound()
        ' Inside a literal, the WMI query pattern accepts a quote only when it is
        ' backslash-escaped, so this service is found only if the plug-in escapes it that way.
        Dim TheHost As New Host("Bob's Service" & vbTab & "Auto" & vbTab & "Stopped")
        Assert.Contains("Details: Bob's Service: Stopped", TheHost.Run("check"))
    End Sub

    <Fact>
    Public Sub AFailedCheckIsStoredAndNotified()
        Dim TheHost As New Host(Fax)
        Dim Output As String = TheHost.Run("check")
        ' With no service flagged, the query ends in a bare WHERE, which ExecQuery rejects; the
        ' error text reaches host.log.
        Assert.Contains("Invalid query: Select * from Win32_Service WHERE", TheHost.Log)
        Assert.Contains("Status: 2", Output)
        Assert.Contains("Details: Error performing check", Output)

        TheHost.Run("import """ & SettingsFile(TheHost, "True") & """")
        ' After the import, Windows Update is flagged and checks are scheduled; with the table
        ' deleted, reading it throws, and the notification shows result 2 after a last result of
        ' 0.
        IO.File.Delete(TheHost.Table)
        Output = TheHost.Run("run 2")
        Assert.Contains("Notification: there | CheckServices | 2 | 0 |", Output)
        Assert.Contains("| Error performing check |", Output)
    End Sub

    <Fact>
    Public Sub MoreServicesThanTheFirstArrayHoldsAreStoredCheckedAndImported()
        ' Only Service 199 is stopped, so finding it shows that all 200 services were stored and
        ' checked.
        Dim Services = Enumerable.Range(0, 200).Select(Function(i) "Service " & i & vbTab & "Auto" & vbTab & If(i = 199, "Stopped", "Running")).ToArray()
        Dim TheHost As New Host(Services)
        TheHost.Run("export big.xml")
        Assert.Equal("1", TheHost.ServiceFlag("Service 199"))
        Assert.Contains("Details: Service 199: Stopped", TheHost.Run("check"))

        ' With the key gone and a one-service table, the flag for Service 199 can only come from
        ' big.xml.
        Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree(Host.KeyName)
        TheHost.WriteTable(Spooler)
        Assert.Contains("True", TheHost.Run("import big.xml"))
        Assert.Equal("1", TheHost.ServiceFlag("Service 199"))
    End Sub

    <Fact>
    Public Sub ScheduledChecksNotifyLogAndLogTheRecovery()
        Dim TheHost As New Host(Spooler, Update)
        Assert.Contains("True", TheHost.Run("import """ & SettingsFile(TheHost, "True") & """"))
        Dim Output As String = TheHost.Run("run 4",
            Sub(Line)
                ' The first Log2DB line rewrites the table with Windows Update running, so a later
                ' check sees the recovery: a notification of 0 after 2 and a Log2DB with result 3.
                If Line.StartsWith("Log2DB:") Then TheHost.WriteTable(Spooler, UpdateRunning)
            End Sub)

        ' The fields are hostname, check name, result, message and logged fields, with "there"
        ' taken from the imported Hostname.
        Assert.Contains("Log2DB: there | CheckServices | 2 | SERVICE Windows Update STATUS IS Stopped | ServiceName=Windows Update, ServiceStatus=Stopped", Output)
        Assert.Contains("Notification: there | CheckServices | 2 | 0 |", Output)
        Assert.Contains("Notification: there | CheckServices | 0 | 2 |", Output)
        Assert.Contains("Log2DB: there | CheckServices | 3 | OK |", Output)
    End Sub

    <Fact>
    Public Sub ScheduledChecksDisabledStartNothing()
        Dim TheHost As New Host(Update)
        TheHost.Run("import """ & SettingsFile(TheHost, "False") & """")
        ' With CheckEnabled False, no check notifies within two seconds, although Windows Update
        ' is stopped and flagged.
        Assert.DoesNotContain("Notification:", TheHost.Run("run 2"))
    End Sub

    <Fact>
    Public Sub ExportWritesTheStoredSettings()
        Dim TheHost As New Host(Spooler, Fax)
        TheHost.Run("export out.xml")
        Dim Doc As New Xml.XmlDocument()
        Doc.Load(IO.Path.Combine(TheHost.Folder, "out.xml"))

        Assert.Equal("600", Doc.SelectSingleNode("/CheckServices/CheckSeconds").InnerText)
        ' Two services give NumOfService 1; the pairs are sorted, so the test needs no particular
        ' index order.
        Assert.Equal("1", Doc.SelectSingleNode("/CheckServices/NumOfService").InnerText)
        Dim Services As New List(Of String)
        For Each Index As String In {"0", "1"}
            Services.Add(Doc.SelectSingleNode("/CheckServices/ServiceArray_1_" & Index).InnerText & "=" & Doc.SelectSingleNode("/CheckServices/ServiceArray_0_" & Index).InnerText)
        Next
        Services.Sort()
        Assert.Equal({"Fax=0", "Print Spooler=1"}, Services)
    End Sub

    <Fact>
    Public Sub ImportStoresACompleteFileAndValidateOnlyChecksIt()
        Dim TheHost As New Host(Spooler)
        Dim Incomplete As String = SettingsFile(TheHost, "True", False)
        ' Lacking Hostname, the file fails both validate and import, and CheckSeconds keeps its
        ' default of 600.
        Assert.Contains("False", TheHost.Run("validate """ & Incomplete & """"))
        Assert.Contains("False", TheHost.Run("import """ & Incomplete & """"))
        Assert.Equal("600", TheHost.Setting("CheckSeconds"))

        Dim Complete As String = SettingsFile(TheHost, "True")
        Assert.Contains("True", TheHost.Run("validate """ & Complete & """"))
        ' A file that validates still changes nothing until import stores CheckSeconds 1.
        Assert.Equal("600", TheHost.Setting("CheckSeconds"))
        Assert.Contains("True", TheHost.Run("import """ & Complete & """"))
        Assert.Equal("1", TheHost.Setting("CheckSeconds"))
        Assert.Equal("there", TheHost.Setting("Hostname"))
        Assert.Equal("1", TheHost.ServiceFlag("Windows Update"))
    End Sub

    <Fact>
    Public Sub FieldsListsTheLoggedFields()
        Dim TheHost As New Host(Spooler)
        ' Carriage returns are dropped so the comparison holds for either line ending.
        Assert.Equal("String255 ServiceName" & vbLf & "String255 ServiceStatus", TheHost.Run("fields").Replace(vbCr, "").Trim())
    End Sub

    <Fact>
    Public Sub IconIsSavedAsPng()
        Dim TheHost As New Host(Spooler)
        TheHost.Run("icon icon.png")
        Dim Png() As Byte = IO.File.ReadAllBytes(IO.Path.Combine(TheHost.Folder, "icon.png"))
        ' The first four bytes must match the start of the PNG file signature.
        Assert.Equal({&H89, &H50, &H4E, &H47}, Png.Take(4).Select(Function(b) CInt(b)).ToArray())
    End Sub

End Class
