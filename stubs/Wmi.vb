' Stand-in for WMI, which this machine lacks: GetObject("winmgmts:...") gives a services object
' that answers the plug-in's queries from a services table, a text file with one service a line,
' DisplayName<TAB>StartMode<TAB>State, read at each query from the file that the environment
' variable WMI_SERVICES names, else services.txt in the working directory.

Public Module WmiMoniker

    ' In the global namespace it binds ahead of Microsoft.VisualBasic's GetObject, which fails
    ' for any moniker here. Anything but a winmgmts: moniker is handed on to that one.
    Public Function GetObject(Optional ByVal PathName As String = Nothing, Optional ByVal [Class] As String = Nothing) As Object
        If PathName IsNot Nothing AndAlso PathName.StartsWith("winmgmts:", StringComparison.OrdinalIgnoreCase) Then
            Return New WmiServices()
        End If
        Return Microsoft.VisualBasic.Interaction.GetObject(PathName, [Class])
    End Function

End Module

Public Class WmiServices

    Private Shared ReadOnly QueryPattern As New Regex("^\s*SELECT\s+\*\s+FROM\s+(\w+)(?:\s+WHERE\s+(.*\S))?\s*$", RegexOptions.IgnoreCase)
    Private Shared ReadOnly ConditionPattern As New Regex("\G\s*(\w+)\s*=\s*'((?:\\.|[^'\\])*)'\s*(?:OR\s+(?=\w)|$)", RegexOptions.IgnoreCase)

    Public Function InstancesOf(ByVal ClassName As String) As List(Of WmiObject)
        Return ExecQuery("SELECT * FROM " & ClassName)
    End Function

    ' Gives the instances of the class that meet any one of the WHERE clause's Property='literal'
    ' conditions, joined by OR. A query it cannot parse throws, as WMI does.
    Public Function ExecQuery(ByVal Query As String) As List(Of WmiObject)
        Dim QueryMatch As Match = QueryPattern.Match(Query)
        If Not QueryMatch.Success Then Throw New ArgumentException("Invalid query: " & Query)

        Dim Conditions As New List(Of KeyValuePair(Of String, String))
        If QueryMatch.Groups(2).Success Then
            Dim Where As String = QueryMatch.Groups(2).Value
            Dim Position As Integer = 0
            Do
                Dim Condition As Match = ConditionPattern.Match(Where, Position)
                If Not Condition.Success Then Throw New ArgumentException("Invalid query: " & Query)
                Conditions.Add(New KeyValuePair(Of String, String)(Condition.Groups(1).Value, Regex.Replace(Condition.Groups(2).Value, "\\(.)", "$1")))
                Position = Condition.Index + Condition.Length
            Loop While Position < Where.Length
        End If

        Dim Result As New List(Of WmiObject)
        For Each Item As WmiObject In Instances(QueryMatch.Groups(1).Value)
            If Conditions.Count = 0 OrElse Conditions.Exists(Function(c) String.Equals(CStr(CallByName(Item, c.Key, CallType.Get)), c.Value, StringComparison.OrdinalIgnoreCase)) Then
                Result.Add(Item)
            End If
        Next
        Return Result
    End Function

    Private Function Instances(ByVal ClassName As String) As List(Of WmiObject)
        Dim Items As New List(Of WmiObject)
        Select Case ClassName.ToLowerInvariant()
            Case "win32_computersystem"
                Items.Add(New WmiObject With {.Name = Environment.MachineName})
            Case "win32_service"
                Dim Table As String = Environment.GetEnvironmentVariable("WMI_SERVICES")
                If String.IsNullOrEmpty(Table) Then Table = "services.txt"
                For Each Line As String In System.IO.File.ReadAllLines(Table)
                    If Line.Trim() = "" Then Continue For
                    Dim Columns() As String = Line.Split(ControlChars.Tab)
                    Items.Add(New WmiObject With {.Name = Columns(0), .DisplayName = Columns(0), .StartMode = Columns(1), .State = Columns(2)})
                Next
            Case Else
                Throw New ArgumentException("Invalid class: " & ClassName)
        End Select
        Return Items
    End Function

End Class

Public Class WmiObject
    Public Property Name As String
    Public Property DisplayName As String
    Public Property StartMode As String
    Public Property State As String
End Class
