''' <summary>
''' The class the host program creates. Each member hands on to Module1.
''' </summary>
Public Class Plugin

    Public Sub New(ByVal CallerNamespace As String, ByVal VerboseLogging As Boolean)
        Module1.CallerNamespace = CallerNamespace
        _VerboseLogging = VerboseLogging
        myDTFI = System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat
        CheckTimer = New System.Threading.Timer(AddressOf TimerFire, Nothing, System.Threading.Timeout.Infinite, System.Threading.Timeout.Infinite)
        ReadValues()
    End Sub

    Public Sub StartCheck()
        TimerStart()
    End Sub

    Public Sub StopCheck()
        TimerStop()
    End Sub

    Public Sub RunCheck()
        Module1.RunCheck(True)
    End Sub

    Public Sub Configure()
        Dim Frm As New FrmConfigure
        Frm.ShowDialog()
    End Sub

    ' Module1.CheckIcon looks for the icon in the assembly that calls it, which must be this one.
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Public Function CheckIcon() As System.Drawing.Image
        Return Module1.CheckIcon()
    End Function

    Public Function GetLastStatus() As Integer
        Return Module1.GetLastStatus()
    End Function

    Public Function GetLastStatusDetails() As String
        Return Module1.GetLastStatusDetails()
    End Function

    Public Function GetLastCheckTime() As Date
        Return Module1.GetLastCheckTime()
    End Function

    ' Settings imported for real are stored at once.
    Public Function Import(ByVal FileName As String, Optional ByVal Simulate As Boolean = False) As Boolean
        Import = Module1.Import(FileName, Simulate)
        If Import And Not Simulate Then WriteValues()
    End Function

    Public Function Export() As System.Xml.XmlElement
        Return Module1.Export()
    End Function

    Public Function GetFieldsList() As String(,)
        Return Module1.GetFieldsList()
    End Function

End Class
