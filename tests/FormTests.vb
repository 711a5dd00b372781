''' <summary>
''' The settings dialog, in this process under an X server. Every setting is stored first, so that
''' no Log call looks for a host here, and the handlers that would open a message box are left out.
''' </summary>
Public Class FormTests

    ''' <summary>
    ''' Searches nested controls too; a missing name throws at index 0.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(ByVal Frm As Form, ByVal Name As String) As T
        Return CType(Frm.Controls.Find(Name, True)(0), T)
    End Function

    ''' <summary>
    ''' The handlers are private instance methods, so they are called by name through reflection.
    ''' </summary>
    Private Shared Function Invoke(ByVal Frm As Form, ByVal Name As String, ParamArray Args() As Object) As Object
        Return Frm.GetType().GetMethod(Name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Frm, Args)
    End Function

    ''' <summary>
    ''' Gives each top-level node as Text=Checked, e.g. "Fax=False".
    ''' </summary>
    Private Shared Function Nodes(ByVal Tree As TreeView) As String()
        Return Tree.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text & "=" & n.Checked).ToArray()
    End Function

    <Fact>
    Public Sub DialogShowsChangesAndSavesTheSettings()
        Dim TheHost As New Host(HostTests.Spooler, HostTests.Fax)
        ' A status run stores the defaults and service list in the registry; the variable then
        ' points this process's WMI queries at the same table.
        TheHost.Run("status")
        Environment.SetEnvironmentVariable("WMI_SERVICES", TheHost.Table)

        Using Frm As New HM_Plugin.FrmConfigure()
            Frm.Show()
            Dim CheckTime = Find(Of TextBox)(Frm, "CheckTime")
            Dim Tree = Find(Of TreeView)(Frm, "TreeView1")
            Assert.Equal("600", CheckTime.Text)
            Assert.True(Find(Of RadioButton)(Frm, "Radio10minutes").Checked)
            Assert.Equal({"Fax=False", "Print Spooler=True"}, Nodes(Tree))

            Find(Of RadioButton)(Frm, "Radio1day").Checked = True
            Assert.Equal("86400", CheckTime.Text)
            CheckTime.Text = "90"
            ' 90 matches no preset, so losing focus selects the custom radio and keeps the text.
            Invoke(Frm, "CheckTime_LostFocus", CheckTime, EventArgs.Empty)
            Assert.True(Find(Of RadioButton)(Frm, "RadioCustomSeconds").Checked)
            Assert.Equal("90", CheckTime.Text)

            Invoke(Frm, "EnableAll_LinkClicked", Nothing, Nothing)
            Assert.Equal({"Fax=True", "Print Spooler=True"}, Nodes(Tree))
            Invoke(Frm, "DisableAll_LinkClicked", Nothing, Nothing)
            Assert.Equal({"Fax=False", "Print Spooler=False"}, Nodes(Tree))

            TheHost.WriteTable(HostTests.Spooler, HostTests.Fax, HostTests.Update)
            ' Reload rereads the table: the new Windows Update comes in checked, and the other
            ' services show the flags they had when the dialog opened, so the DisableAll changes
            ' are gone.
            Invoke(Frm, "Reload_LinkClicked", Nothing, Nothing)
            Assert.Equal({"Fax=False", "Print Spooler=True", "Windows Update=True"}, Nodes(Tree))

            Find(Of CheckBox)(Frm, "CheckBox2").Checked = True
            Find(Of TextBox)(Frm, "TextBox1").Text = "there"
            ' RetrieveValues must return True; WriteValues, reached by reflection on Module1, then
            ' stores the values that are read back below.
            Assert.True(CBool(Invoke(Frm, "RetrieveValues")))
            GetType(HM_Plugin.Plugin).Assembly.GetType("HM_Plugin.Module1").GetMethod("WriteValues").Invoke(Nothing, Nothing)
        End Using

        Assert.Equal("90", TheHost.Setting("CheckSeconds"))
        Assert.Equal("True", TheHost.Setting("LoggingEnabled"))
        Assert.Equal("there", TheHost.Setting("Hostname"))
        Assert.Equal("1", TheHost.ServiceFlag("Windows Update"))
    End Sub

End Class
