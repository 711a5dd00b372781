' Watches Windows services through WMI and reports any flagged service that is not running.
' Settings live in the registry under HKLM\SOFTWARE\HealthMonitor\Check\<_Name>, or are filled by
' WMI defaults, or come from an XML import. ReadValues fills ServiceArray and NumOfService, the
' timer calls RunCheck, and RunCheck builds one WQL query from the flagged entries. RunCheck then
' passes the result to Notify and Log2DB and stores the last status back in the registry. Logging,
' notification and database writes reach types in the entry assembly by reflection, so
' CallerNamespace must be set before any of them runs, and myDTFI before check times are written
' or parsed.
Imports System.Reflection
Imports System.Threading
Imports Microsoft.Win32
Imports System.Xml


Module Module1

    ''' <summary>
    ''' Highest used column index in ServiceArray, not a count: 2 means columns 0 to 2, and -1 means
    ''' no services. Every loop here runs 0 To NumOfService.
    ''' </summary>
    Public NumOfService As Integer
    ''' <summary>
    ''' Manifest resource name looked up by CheckIcon in the calling assembly.
    ''' </summary>
    Private IconName As String = "HM_Plugin.Services.ico"
    ''' <summary>
    ''' Row 0 holds the flag: "1" checks the service and "0" skips it. Row 1 holds the display name.
    ''' Columns 0 to 150 give room for 151 services, and the array grows when more are read.
    ''' </summary>
    Public ServiceArray(1, 150) As String
    ''' <summary>
    ''' Set by RunCheck just before each Log2DB call and read there as extra database fields; they
    ''' keep their last values between calls.
    ''' </summary>
    Dim ServiceName As String
    Dim ServiceStatus As String


    Public Function CheckIcon() As System.Drawing.Image
        Try
            Dim IconBitmap As System.Drawing.Bitmap
            ' GetCallingAssembly is the assembly that called this method, so the resource must be
            ' embedded there. On any failure the error is logged and the function returns Nothing.
            Dim CheckStream As System.IO.Stream = System.Reflection.Assembly.GetCallingAssembly.GetManifestResourceStream(IconName)
            IconBitmap = New System.Drawing.Bitmap(CheckStream)
            Return IconBitmap
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function

    Public Function GetLastStatus() As Integer
        Try
            Dim KeyValue As String
            ' A missing value gives 0. A value that CInt cannot convert is logged and also ends
            ' with 0, the default Integer return.
            If ReadValue("HKLM\SOFTWARE\HealthMonitor\Check\" & _Name & "\GetLastStatus", KeyValue) = False Then
                Return 0
            End If
            Return CInt(KeyValue)
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function

    Public Function GetLastStatusDetails() As String
        Try
            Dim KeyValue As String
            If ReadValue("HKLM\SOFTWARE\HealthMonitor\Check\" & _Name & "\GetLastStatusDetails", KeyValue) = False Then
                Return "The result details is null, maybe the check has never been started..."
            End If
            Return KeyValue
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function

    Public Function GetLastCheckTime() As Date
        Try
            Dim KeyValue As String
            ' A missing value returns the current time. A parse failure is logged and returns the
            ' default Date. Parsing uses myDTFI, the same provider RunCheck uses to write this
            ' value.
            If ReadValue("HKLM\SOFTWARE\HealthMonitor\Check\" & _Name & "\GetLastCheckTime", KeyValue) = False Then
                Return Now
            End If
            Return DateTime.Parse(KeyValue, myDTFI)
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function

    Public Sub GetHostname()
        Dim objItem, colItems, objWMIService
        Dim strComputer As String
        Try
            strComputer = "."
            ' "." is the local machine. Win32_ComputerSystem holds the computer name, and
            ' "Localhost" is the fallback if WMI fails.
            objWMIService = GetObject("winmgmts:{impersonationLevel=impersonate}!\\" & strComputer & "\root\cimv2")
            colItems = objWMIService.ExecQuery("Select * from Win32_ComputerSystem")
            For Each objItem In colItems
                Hostname = objItem.name
            Next
        Catch ex As Exception
            Hostname = "Localhost"
            Log(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Time and result of the previous RunCheck. Notify receives them before RunCheck overwrites
    ''' them, so the engine can compare this run with the last one.
    ''' </summary>
    Friend LastTime As DateTime
    Friend LastResult As Integer

    ''' <summary>
    ''' Namespace prefix used to find ProcessNotification and Logging in the entry assembly. Log,
    ''' Notify and Log2DB all fail until it is set.
    ''' </summary>
    Friend CallerNamespace As String

    Public Function Notify(ByVal Result As Integer, ByVal MessageString As String)

        Try

            Dim flags As BindingFlags = BindingFlags.Public Or BindingFlags.Static
            ' The engine method is looked up as a public Shared member, so Invoke gets Nothing as
            ' its target. The seven arguments must match its parameter list in order.
            Dim CheckType As Type = [Assembly].GetEntryAssembly.GetType(CallerNamespace & ".ProcessNotification")
            Dim NotifyMethod As MethodInfo = CheckType.GetMethod("ProcessNotificationEngine", flags)

            Dim ParamsObject(6) As Object
            ParamsObject(0) = Hostname
            ParamsObject(1) = _Name
            ParamsObject(2) = Result
            ParamsObject(3) = LastResult
            ParamsObject(4) = LastTime
            ParamsObject(5) = MessageString
            ParamsObject(6) = False

            NotifyMethod.Invoke(Nothing, ParamsObject)

        Catch ex As Exception
            Log(ex.ToString)
        End Try

    End Function

    Public Function Log2DB(ByVal Result As Integer, ByVal MessageString As String)

        Try
            ' Suppresses repeated OK entries. A 0 after 0 or 3 writes nothing. A 0 after a failure
            ' (1 or 2) is logged as 3, so a run that goes 2 then 0 stores 2 then 3.
            If Result = 0 And (LastResult = 0 Or LastResult = 3) Then
                Exit Function
            ElseIf Result = 0 And (LastResult = 1 Or LastResult = 2) Then
                Result = 3
            End If

            Dim flags As BindingFlags = BindingFlags.Public Or BindingFlags.Static
            Dim LoggingType As Type = [Assembly].GetEntryAssembly.GetType(CallerNamespace & ".Logging")
            Dim Log2DBMethod As MethodInfo = LoggingType.GetMethod("Log2DB", flags)

            Dim ParamsObject(4) As Object

            ' Each row holds field name, type tag and value for one extra column. The values are
            ' the module-level ServiceName and ServiceStatus, which a recovery call still has from
            ' the last failing service.
            Dim Logging_Fields(1, 2) As String
            Logging_Fields(0, 0) = "ServiceName"
            Logging_Fields(0, 1) = "String255"
            Logging_Fields(0, 2) = ServiceName
            Logging_Fields(1, 0) = "ServiceStatus"
            Logging_Fields(1, 1) = "String255"
            Logging_Fields(1, 2) = ServiceStatus

            ParamsObject(0) = Hostname
            ParamsObject(1) = _Name
            ParamsObject(2) = Result
            ParamsObject(3) = MessageString
            ParamsObject(4) = Logging_Fields

            Log2DBMethod.Invoke(Nothing, ParamsObject)

        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Prefixes the message with the check name and writes it through Logging.TextFileLogging.
    ''' There is no handler here, so a lookup or invoke failure goes up to the caller, even from
    ''' inside another method's Catch.
    ''' </summary>
    Public Function Log(ByVal messagestring As String)

        Dim flags As BindingFlags = BindingFlags.Public Or BindingFlags.Static
        Dim LoggingType As Type = [Assembly].GetEntryAssembly.GetType(CallerNamespace & ".Logging")
        Dim TextFileLogging As MethodInfo = LoggingType.GetMethod("TextFileLogging", flags)

        Dim ParamsObject(0) As Object
        ParamsObject(0) = "[" & _Name & "] " & messagestring
        TextFileLogging.Invoke(Nothing, ParamsObject)


    End Function


    ''' <summary>
    ''' Must already be created before TimerStart or TimerStop; a Nothing timer makes Change throw.
    ''' </summary>
    Friend CheckTimer As System.Threading.Timer

    Sub TimerStart()

        Try
            ReadValues()
            If CheckEnabled = True Then
                ' CheckSeconds is converted to milliseconds for both the first delay and the
                ' period. For example, 600 gives a first run after 600000 ms and then one run
                ' every 600000 ms. When the check is disabled, the timer is left as it was.
                CheckTimer.Change(CheckSeconds * 1000, CheckSeconds * 1000)
            End If
        Catch ex As Exception
            Log(ex.ToString)
        End Try

    End Sub

    Sub TimerStop()
        ' Timeout.Infinite for both arguments stops the timer without disposing it.
        CheckTimer.Change(Timeout.Infinite, Timeout.Infinite)
    End Sub

    ''' <summary>
    ''' Has the TimerCallback signature. System.Threading.Timer runs it on a thread-pool thread, so
    ''' if a check outlasts the period, two runs can overlap on the shared module state.
    ''' </summary>
    Sub TimerFire(ByVal udtObject As Object)
        If _VerboseLogging = True Then
            Log("Run Check")
        End If
        RunCheck()
    End Sub

    ''' <summary>
    ''' Takes a full path with a hive prefix such as HKLM\. Any failure, including a missing value,
    ''' is logged and returns False with KeyValue unchanged. Callers pass Integer and Boolean fields
    ''' ByRef, and VB converts the string when copying it back.
    ''' </summary>
    Public Function ReadValue(ByVal KeyName As String, ByRef KeyValue As String) As Boolean

        ReadValue = False

        Dim wsh As Object
        Try
            wsh = CreateObject("Wscript.Shell")
            KeyValue = wsh.RegRead(KeyName)
            ReadValue = True
        Catch
            Log("Failed to Read registry value: " & KeyName)
        End Try

    End Function

    Public Function WriteStringValue(ByVal KeyName As String, ByVal KeyValue As String) As Boolean

        WriteStringValue = True

        Dim wsh As Object
        Try
            wsh = CreateObject("Wscript.Shell")
            ' Every value is stored as REG_SZ, so Booleans become "True"/"False" and numbers
            ' become their text form.
            wsh.RegWrite(KeyName, KeyValue, "REG_SZ")

        Catch
            WriteStringValue = False
            Log("Failed to Write registry value: " & KeyName)
        End Try

    End Function


    'registry management function
    Public Function CountSubKey(ByVal KeyName As String) As Integer

        ' Takes a path relative to HKLM, without the hive prefix. Counts the values under the key,
        ' not its subkeys, and gives 0 when the key cannot be opened.
        CountSubKey = 0

        Try
            Dim myKey As RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(KeyName, False)
            CountSubKey = myKey.ValueCount
            myKey.Close()
        Catch
            CountSubKey = 0
        End Try

    End Function

    Private Function SearchParameter(ByVal Doc As XmlDocument, ByVal ParameterName As String) As String
        Try
            ' Finds the first <ParameterName> child of any <_Name> element anywhere in the
            ' document. A missing node throws on InnerText, and the catch turns that into the
            ' "**Error**" marker that Import tests for.
            Dim node As XmlNode = Doc.SelectSingleNode("//" & _Name & "/" & ParameterName)
            Return node.InnerText
        Catch ex As Exception
            If _VerboseLogging Then Log("Error importing parameter:" & ParameterName)
            Return "**Error**"
        End Try
    End Function

    Private Function SearchParameterArray(ByVal Doc As XmlDocument, ByVal ParameterName As String) As String()
        Try
            Dim node As XmlNode
            Dim nodelist As XmlNodeList
            Dim result As String = ""

            nodelist = Doc.SelectNodes("//" & _Name & "/" & ParameterName)

            For Each node In nodelist

                ' Joins all matches with ";" and later splits them again. Nodes "a" and "b" give
                ' "a;b;", then "a;b", then {"a","b"}. A value containing ";" is split into more
                ' items. On an exception the function returns Nothing.
                result = result & node.InnerText & ";"

            Next

            If result <> "" Then
                result = result.Remove(result.Length - 1, 1)
                SearchParameterArray = result.Split(";")
                Exit Function
            End If
            'sets what to return if nodes do not exist
            Return New String() {}
        Catch ex As Exception
            If _VerboseLogging Then Log("Error importing parameter:" & ParameterName)
        End Try

    End Function

    Public Function CreateAppendElement(ByVal parentNode As XmlNode, ByVal name As String, Optional ByVal innerText As String = Nothing) As XmlElement

        ' The element is created in the parent's own document, which AppendChild requires. With
        ' innerText Nothing the element stays empty.
        Dim node As XmlElement = parentNode.OwnerDocument.CreateElement(name)

        If innerText IsNot Nothing Then
            node.InnerText = innerText
        End If

        parentNode.AppendChild(node)

        Return node

    End Function

    Public Sub GetServiceList()

        Try
            Dim objServiceList, objService
            NumOfService = 0
            ' Lists every service on Hostname, so Hostname must be set first. Services with
            ' StartMode Auto are flagged "1", all others "0".
            objServiceList = GetObject("winmgmts:{impersonationLevel=impersonate,(Backup)}!\\" & Hostname & "\root\cimv2").ExecQuery("SELECT * FROM Win32_Service")
            For Each objService In objServiceList
                ' Only the last dimension of a VB array can change under ReDim Preserve, which is
                ' why services are the second index. The array grows one column at a time.
                If NumOfService > UBound(ServiceArray, 2) Then ReDim Preserve ServiceArray(1, NumOfService)
                If objService.StartMode = "Auto" Then
                    ServiceArray(0, NumOfService) = "1"
                Else
                    ServiceArray(0, NumOfService) = "0"
                End If
                ServiceArray(1, NumOfService) = objService.DisplayName
                NumOfService = NumOfService + 1
            Next
            ' Converts the count into the last index, so an empty result leaves -1.
            NumOfService = NumOfService - 1
        Catch ex As Exception
            Log(ex.ToString)
        End Try

    End Sub


    ''' <summary>
    ''' Set only when ReadValues finishes without an exception.
    ''' </summary>
    Friend LoadedParameters As Boolean

    Public Sub ReadValues()
        Try
            Dim AllParamsRead As Boolean = True

            If _VerboseLogging Then Log("Reading Values")

            ' Each missing value gets a default and clears AllParamsRead: 600 seconds, enabled,
            ' logging off, and the WMI hostname.
            If ReadValue("HKLM\SOFTWARE\HealthMonitor\Check\" & _Name & "\CheckSeconds", CheckSeconds) = False Then
                CheckSeconds = 600
                AllParamsRead = False
            End If
            If ReadValue("HKLM\SOFTWARE\HealthMonitor\Check\" & _Name & "\CheckEnabled", CheckEnabled) = False Then
                CheckEnabled = True
                AllParamsRead = False
            End If
            If ReadValue("HKLM\SOFTWARE\HealthMonitor\Check\" & _Name & "\LoggingEnabled", LoggingEnabled) = False Then
                LoggingEnabled = False
                AllParamsRead = False
            End If
            If ReadValue("HKLM\SOFTWARE\HealthMonitor\Check\" & _Name & "\Hostname", Hostname) = False Then
                GetHostname()
                AllParamsRead = False
            End If

            ' Holds a count here. The branch below replaces it with the last index once the values
            ' are read.
            NumOfService = CountSubKey("SOFTWARE\HealthMonitor\Check\" & _Name & "\ServiceList")
            Dim ServiceCount As Integer = 0

            If NumOfService > 0 Then
                Dim myKey As RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\HealthMonitor\Check\" & _Name & "\ServiceList", False)
                Dim s As String
                ' Each value name under ServiceList is a service display name, and its data is the
                ' "1"/"0" flag.
                For Each s In myKey.GetValueNames
                    If ServiceCount > UBound(ServiceArray, 2) Then ReDim Preserve ServiceArray(1, ServiceCount)
                    ServiceArray(1, ServiceCount) = s
                    ServiceArray(0, ServiceCount) = CStr(myKey.GetValue(s))
                    ServiceCount = ServiceCount + 1
                Next
                myKey.Close()
                NumOfService = ServiceCount - 1
            ElseIf NumOfService = 0 Then
                ' With no stored list, the flags come from start modes. This list is saved only if
                ' WriteValues runs below.
                GetServiceList()
            End If

            If AllParamsRead = False Then
                If _VerboseLogging Then Log("Some parameters weren't readed correctly, I set it to the default values and saved")
                ' Runs only when one of the four settings was missing, and writes every setting
                ' and service flag, defaults included.
                WriteValues()
            End If
            LoadedParameters = True
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub

    Public Sub WriteValues()
        Try
            If _VerboseLogging Then Log("Writing Values")

            WriteStringValue("HKLM\SOFTWARE\HealthMonitor\Check\" & _Name & "\CheckSeconds", CheckSeconds)
            WriteStringValue("HKLM\SOFTWARE\HealthMonitor\Check\" & _Name & "\CheckEnabled", CheckEnabled)
            WriteStringValue("HKLM\SOFTWARE\HealthMonitor\Check\" & _Name & "\LoggingEnabled", LoggingEnabled)
            WriteStringValue("HKLM\SOFTWARE\HealthMonitor\Check\" & _Name & "\Hostname", Hostname)

            For c As Integer = 0 To NumOfService
                ' Each service becomes a value named by its display name under ServiceList, the
                ' same layout ReadValues reads back.
                WriteStringValue("HKLM\SOFTWARE\HealthMonitor\Check\" & _Name & "\ServiceList\" & ServiceArray(1, c), ServiceArray(0, c))
            Next

        Catch ex As Exception
            Log(ex.ToString)
        End Try

    End Sub

    Public Sub RunCheck(Optional ByVal interactive As Boolean = False)
        Dim ResultMessage As String = ""
        Dim result As Integer = 0

        Try

            If _VerboseLogging Then
                Log("Starting check routine")
            End If

            Dim objService As Object, servec As Integer, objSWbemServices As Object, QueryString As String, InsertOr As Integer
            InsertOr = 0

            ' Builds one WQL filter from the flagged services. With A=1, B=0, C=1 it becomes "...
            ' WHERE DisplayName ='A' OR DisplayName='C'". With no flagged service the string ends
            ' at WHERE.
            QueryString = "Select * from Win32_Service WHERE"

            For servec = 0 To NumOfService
                If ServiceArray(0, servec) = "1" And InsertOr = 1 Then
                    ' Backslashes are doubled before quotes are escaped, so the backslash added
                    ' before a quote is not itself doubled.
                    QueryString = QueryString & " OR DisplayName='" & ServiceArray(1, servec).Replace("\", "\\").Replace("'", "\'") & "'"
                Else
                    If ServiceArray(0, servec) = "1" And InsertOr = 0 Then
                        QueryString = QueryString & " DisplayName ='" & ServiceArray(1, servec).Replace("\", "\\").Replace("'", "\'") & "'"
                        InsertOr = 1
                    End If
                End If

            Next

            If _VerboseLogging Then Log("QueryString = " & QueryString)

            objSWbemServices = GetObject("winmgmts:{impersonationLevel=impersonate,(Security,Backup)}!\\" & Hostname & "\root\cimv2").ExecQuery(QueryString)

            For Each objService In objSWbemServices

                If _VerboseLogging Then Log("objService.displayname = " & objService.State)

                ' Any state other than Running sets the result to 2 and adds one "name: state"
                ' line to the message.
                If objService.State <> "Running" Then

                    result = 2

                    ResultMessage = ResultMessage & objService.displayname & ": " & objService.State & vbCrLf

                    ' Interactive runs neither log nor notify. They only update LastResult and the
                    ' stored status below.
                    If interactive = False And LoggingEnabled = True Then

                        ServiceName = objService.displayname
                        ServiceStatus = objService.State
                        Log2DB(result, "SERVICE " & objService.displayname & " STATUS IS " & objService.State)

                    End If

                End If

            Next

            If result = 0 Then
                ResultMessage = "OK"
            End If

            If interactive = False Then
                Call Notify(result, ResultMessage)
                ' Logs the recovery; Log2DB turns this 0 into 3 because LastResult is still the
                ' previous value here.
                If LoggingEnabled = True And result = 0 And (LastResult = 1 Or LastResult = 2) Then
                    Call Log2DB(result, ResultMessage)
                End If
            End If

            ' Updated only after Notify and Log2DB have read the old values.
            LastTime = Now
            LastResult = result

            WriteStringValue("HKLM\SOFTWARE\HealthMonitor\Check\" & _Name & "\GetLastStatus", CStr(result))
            WriteStringValue("HKLM\SOFTWARE\HealthMonitor\Check\" & _Name & "\GetLastStatusDetails", ResultMessage)
            ' Written with myDTFI so GetLastCheckTime can parse it back with the same provider.
            WriteStringValue("HKLM\SOFTWARE\HealthMonitor\Check\" & _Name & "\GetLastCheckTime", Now.ToString(myDTFI))

        Catch ex As Exception

            ' Any exception in the check counts as a failure (2) with a fixed message, and is
            ' stored the same way as a normal result.
            result = 2
            ResultMessage = "Error performing check"
            Log(ex.ToString)
            If interactive = False Then Call Notify(result, ResultMessage)
            LastTime = Now
            LastResult = result
            WriteStringValue("HKLM\SOFTWARE\HealthMonitor\Check\" & _Name & "\GetLastStatus", CStr(result))
            WriteStringValue("HKLM\SOFTWARE\HealthMonitor\Check\" & _Name & "\GetLastStatusDetails", ResultMessage)
            WriteStringValue("HKLM\SOFTWARE\HealthMonitor\Check\" & _Name & "\GetLastCheckTime", Now.ToString(myDTFI))
        End Try

    End Sub


    ''' <summary>
    ''' Validates in one pass and, unless Simulate is True, applies the values in a second. It
    ''' returns True only if every parameter was found, and returns False after showing a message
    ''' box on an exception.
    ''' </summary>
    Public Function Import(ByVal FileName As String, Optional ByVal Simulate As Boolean = False) As Boolean
        Try
            If _VerboseLogging Then Log("Starting Import")
            Dim X As Integer
            Dim myDoc As XmlDocument = New XmlDocument()
            myDoc.Load(FileName)
            Dim Stringa As String
            Dim ImportError As Boolean = False

            'verifies if every paramter is available on the file

            Stringa = SearchParameter(myDoc, "CheckSeconds")
            If Stringa = "**Error**" Then
                ImportError = True
            End If
            Stringa = SearchParameter(myDoc, "CheckEnabled")
            If Stringa = "**Error**" Then
                ImportError = True
            End If
            Stringa = SearchParameter(myDoc, "LoggingEnabled")
            If Stringa = "**Error**" Then
                ImportError = True
            End If
            Stringa = SearchParameter(myDoc, "Hostname")
            If Stringa = "**Error**" Then
                ImportError = True
            End If
            Stringa = SearchParameter(myDoc, "NumOfService")
            If Stringa = "**Error**" Then
                ImportError = True
            Else
                ' If NumOfService is missing, X stays 0 and only index 0 is still checked. With
                ' "2", indices 2, 1 and 0 are checked.
                X = CInt(Stringa)
            End If

            While X >= 0
                Stringa = SearchParameter(myDoc, "ServiceArray_0_" & CStr(X))
                If Stringa = "**Error**" Then
                    ImportError = True
                End If
                Stringa = SearchParameter(myDoc, "ServiceArray_1_" & CStr(X))
                If Stringa = "**Error**" Then
                    ImportError = True
                End If
                X = X - 1
            End While

            ' Values are converted during assignment, so one that fails CInt or CBool stops the
            ' import with the earlier fields already changed.
            If Simulate = False And ImportError = False Then
                'saves params that are available in the config file
                CheckSeconds = CInt(SearchParameter(myDoc, "CheckSeconds"))
                CheckEnabled = CBool(SearchParameter(myDoc, "CheckEnabled"))
                LoggingEnabled = CBool(SearchParameter(myDoc, "LoggingEnabled"))
                Hostname = SearchParameter(myDoc, "Hostname")
                NumOfService = CInt(SearchParameter(myDoc, "NumOfService"))
                ' The array is only grown, never shrunk. Columns above the new NumOfService keep
                ' old data, but the loops ignore them.
                If NumOfService > UBound(ServiceArray, 2) Then ReDim Preserve ServiceArray(1, NumOfService)
                X = NumOfService
                While X >= 0
                    ServiceArray(1, X) = SearchParameter(myDoc, "ServiceArray_1_" & CStr(X))
                    ServiceArray(0, X) = SearchParameter(myDoc, "ServiceArray_0_" & CStr(X))
                    X = X - 1
                End While
            End If

            Return Not ImportError

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Writes the same element names Import reads, with Booleans as "True"/"False" for CBool. The
    ''' returned element belongs to a new XmlDocument and is not appended to it, so a caller has to
    ''' import it into another document first.
    ''' </summary>
    Public Function Export() As XmlElement
        Try
            If _VerboseLogging Then Log("Starting Export")
            Dim X As Integer
            Dim myDoc As New XmlDocument()
            Dim parentnode As XmlElement

            parentnode = myDoc.CreateElement(_Name)
            CreateAppendElement(parentnode, "CheckSeconds", CStr(CheckSeconds))
            CreateAppendElement(parentnode, "CheckEnabled", CStr(CheckEnabled))
            CreateAppendElement(parentnode, "LoggingEnabled", CStr(LoggingEnabled))
            CreateAppendElement(parentnode, "Hostname", CStr(Hostname))

            For X = 0 To NumOfService
                CreateAppendElement(parentnode, "ServiceArray_0_" & CStr(X), ServiceArray(0, X))
                CreateAppendElement(parentnode, "ServiceArray_1_" & CStr(X), ServiceArray(1, X))
            Next
            ' Element order does not matter to Import, because SearchParameter finds each name by
            ' XPath.
            CreateAppendElement(parentnode, "NumOfService", CStr(NumOfService))
            Return parentnode
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Function

    Public Function GetFieldsList() As String(,)

        Try
            ' Rows list the type tag first and the field name second, the reverse of the
            ' name-then-type rows Log2DB sends.
            Dim Logging_Fields(1, 1) As String
            Logging_Fields(0, 0) = "String255"
            Logging_Fields(0, 1) = "ServiceName"
            Logging_Fields(1, 0) = "String255"
            Logging_Fields(1, 1) = "ServiceStatus"

            Return Logging_Fields
        Catch ex As Exception
            Log(ex.ToString)
        End Try

    End Function


    ''' <summary>
    ''' Declared without a type, so it is an Object. Its text names the registry key, the root XML
    ''' element and the log prefix.
    ''' </summary>
    Public _Name = "CheckServices"
    Friend _VerboseLogging As Boolean
    Friend Hostname As String

    'services variables

    Friend CheckSeconds As Integer
    Friend CheckEnabled As Boolean
    Friend LoggingEnabled As Boolean
    ''' <summary>
    ''' Used to write and parse the last check time. It must be assigned before RunCheck or
    ''' GetLastCheckTime runs.
    ''' </summary>
    Friend myDTFI As System.Globalization.DateTimeFormatInfo

End Module
