Partial Public Class FrmConfigure
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region " Custom Code "

    ' Radio button click event each button sets the CheckTime Textbox value.
    Private Sub Radio10minutes_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Radio10minutes.CheckedChanged
        ' CheckedChanged fires on both the newly checked and the unchecked button, so only the
        ' checked one writes the interval. 600 seconds is 10 minutes.
        If Radio10minutes.Checked = True Then
            CheckTime.Text = "600"
        End If
    End Sub

    ' Radio button click event each button sets the CheckTime Textbox value.
    Private Sub Radio30minutes_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Radio30minutes.CheckedChanged
        If Radio30minutes.Checked = True Then
            CheckTime.Text = "1800"
        End If
    End Sub

    ' Radio button click event each button sets the CheckTime Textbox value.
    Private Sub Radio1hour_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Radio1hour.CheckedChanged
        If Radio1hour.Checked = True Then
            CheckTime.Text = "3600"
        End If
    End Sub

    ' Radio button click event each button sets the CheckTime Textbox value.
    Private Sub Radio2hours_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Radio2hours.CheckedChanged
        If Radio2hours.Checked = True Then
            CheckTime.Text = "7200"
        End If
    End Sub

    ' Radio button click event each button sets the CheckTime Textbox value.
    Private Sub Radio6hours_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Radio6hours.CheckedChanged
        If Radio6hours.Checked = True Then
            CheckTime.Text = "21600"
        End If
    End Sub

    ' Radio button click event each button sets the CheckTime Textbox value.
    Private Sub Radio1day_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Radio1day.CheckedChanged
        If Radio1day.Checked = True Then
            CheckTime.Text = "86400"
        End If
    End Sub

    ' If time is customized variable check if input value is correct or
    ' force user to correct values
    Private Sub CheckTime_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckTime.LostFocus
        ' IsNumeric accepts decimals and signs, so "59.9" passes here and is then rejected by the
        ' 60-second minimum below.
        If Not IsNumeric(CheckTime.Text) Then
            MsgBox("The value is incorrect", vbExclamation, "Healthmonitor Interface")
            ' Focus is sent back so the user cannot leave the box with an unusable interval.
            CheckTime.Focus()
        Else
            If CDbl(CheckTime.Text) < 60 Then
                MsgBox("The value is incorrect, minimum time is 60 seconds", vbExclamation, "Healthmonitor Interface")
                CheckTime.Focus()
            Else
                ' Any valid value selects Custom, even one equal to a preset such as 3600.
                ' Selecting Custom leaves the text unchanged.
                RadioCustomSeconds.Checked = True
            End If
        End If
    End Sub

    ' When form loads call module procedure ReadValues() which returns registry values.
    ' Registry values are set by calling SetValues() procedure.
    Private Sub FrmConfigure_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' If ReadValues throws, SetValues is skipped and the designer defaults stay on screen.
            ReadValues()
            SetValues()
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub

    ' When form closes subroutine prompts user if values need to be saved.
    ' If yes then user entered values are saved by calling RetrieveValues() then WriteValues.
    Private Sub FrmConfigure_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim iAnswer As Integer
        iAnswer = MsgBox("Do you want to save parameters ?", vbQuestion + vbYesNo, "Healthmonitor")
        Select Case iAnswer
            Case vbYes
                ' An interval that CInt can't convert makes RetrieveValues return False, so nothing
                ' is written and the form stays open for the user to correct it.
                If RetrieveValues() Then
                    WriteValues()
                Else
                    MsgBox("The value is incorrect", vbExclamation, "Healthmonitor Interface")
                    e.Cancel = True
                End If
            Case vbNo
        End Select
    End Sub

    ' Retrieve user entered values before closing form. Values are saved by calling
    ' WriteValues procedure on the module.
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Nothing is written when RetrieveValues fails. Me.Close then raises Closing, which asks
        ' again whether to save.
        If RetrieveValues() Then WriteValues()
        Me.Close()
    End Sub

    ' Select all services of the treeview control 
    Private Sub EnableAll_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles EnableAll.LinkClicked
        Try
            Dim ChildNode As TreeNode
            ' Only top-level nodes are visited. Every service node is added at the top level.
            For Each ChildNode In TreeView1.Nodes
                ChildNode.Checked = True
            Next
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ' Set all services checkbox property to false
    Private Sub DisableAll_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles DisableAll.LinkClicked
        Try
            Dim ChildNode As TreeNode
            For Each ChildNode In TreeView1.Nodes
                ChildNode.Checked = False
            Next
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ' Reload service list. Clears treeview control and adds checked properties back
    Private Sub Reload_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles Reload.LinkClicked
        TreeView1.Nodes.Clear()
        GetServiceList()
        Dim iLoop As Integer
        ' NumOfService is the last index, not a count, so the loop runs NumOfService + 1 times.
        For iLoop = 0 To NumOfService
            Dim TreeNode As New TreeNode(ServiceArray(1, iLoop))
            ' A flag of "1" in row 0 marks a watched service. Row 1 holds its name.
            If ServiceArray(0, iLoop) = "1" Then
                TreeNode.Checked = True
            End If
            TreeView1.Nodes.Add(TreeNode)
        Next
    End Sub

    ' Make sure user entered values are valid. If values are ok return TRUE.
    Private Function RetrieveValues() As Boolean
        Try
            ' Store values on array
            Hostname = TextBox1.Text
            ' CInt rounds half to even, so "90.5" is stored as 90.
            CheckSeconds = CInt(CheckTime.Text)
            CheckEnabled = CheckBox1.Checked
            LoggingEnabled = CheckBox2.Checked
            Dim ChildNode As TreeNode
            Dim xLoop As Integer = 0
            ' TreeView1 is Sorted, so the array is rewritten in alphabetical order, not WMI order.
            ' Entries past the last node keep their old values. If the array is too small, the
            ' exception makes this return False.
            For Each ChildNode In TreeView1.Nodes
                ServiceArray(1, xLoop) = ChildNode.Text
                If ChildNode.Checked Then
                    ServiceArray(0, xLoop) = "1"
                Else
                    ServiceArray(0, xLoop) = "0"
                End If
                xLoop += 1
            Next
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ' Set values that where retrieved from registry.
    Private Sub SetValues()
        Dim objWmiService As Object
        Dim colServices As Object
        Try
            ' Setting a radio fires its CheckedChanged handler, which overwrites CheckTime. The
            ' text is set after this block so the stored value wins, including custom values.
            Select Case CheckSeconds
                Case 600
                    Radio10minutes.Checked = True
                Case 1800
                    Radio30minutes.Checked = True
                Case 3600
                    Radio1hour.Checked = True
                Case 7200
                    Radio2hours.Checked = True
                Case 21600
                    Radio6hours.Checked = True
                Case 86400
                    Radio1day.Checked = True
                Case Else
                    RadioCustomSeconds.Checked = True
            End Select
            CheckTime.Text = CheckSeconds
            CheckBox1.Checked = CheckEnabled
            CheckBox2.Checked = LoggingEnabled
            TextBox1.Text = Hostname
            TreeView1.Nodes.Clear()
            objWmiService = GetObject("winmgmts:\\.")
            colServices = objWmiService.InstancesOf("Win32_Service")
            ' Read services array and loop add treeview adding values to checked property
            Dim i As Integer
            ' This is inclusive of NumOfService, matching the Reload loop.
            For i = 0 To NumOfService
                Dim TreeNode As New TreeNode(ServiceArray(1, i))
                If ServiceArray(0, i) = "1" Then
                    TreeNode.Checked = True
                End If
                TreeView1.Nodes.Add(TreeNode)
            Next
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub

#End Region

End Class
