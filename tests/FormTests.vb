''' <summary>
''' Drives the Create Policy button with one bad field at a time and checks that exactly the
''' expected message box appears and that no .dat file is made. A second test checks which options
''' each mode and the template switch enable. Each test gets a fresh folder and form from
''' FormDriver.
''' </summary>
Public Class FormTests
    Inherits FormDriver

    <Theory>
    <InlineData("", True, Nothing, "You must have a policy name.")>
    <InlineData("1Policy", True, Nothing, "The first character of the policy name must start with a letter.")>
    <InlineData("My-Policy", True, Nothing, "You can only use letters and numbers in the policy name.")>
    <InlineData("My Policy", False, Nothing, "Please specify a valid CSV file.")>
    <InlineData("My Policy", True, "missing.dat", "Please specify a valid template file.")>
    <InlineData("My Policy", True, "template.zip", "The template file must be a 'dat' file.")>
    Public Sub CreatePolicyRejectsBadFields(ByVal name As String, ByVal withInput As Boolean, ByVal template As String, ByVal message As String)
        ' Written for every row, so the template.zip row names a file that exists, unlike
        ' missing.dat; its contents are empty because only its name matters.
        File.WriteAllText("template.zip", "")
        Form.txtName.Text = name
        If withInput Then
            File.WriteAllText("entries.txt", "10.0.0.0, 10.0.0.1")
            Form.txtCSVPath.Text = Folder & "entries.txt"
        End If
        If template IsNot Nothing Then
            Form.chkUseTemplate.Checked = True
            Form.txtTemplate.Text = Folder & template
        End If

        ' Click collects every message box shown, so equality with a one-item array also proves
        ' that no second box appeared, such as the success message.
        Assert.Equal({message}, Click(Form.cmdSavePolicy))
        Assert.Empty(Directory.GetFiles(Folder, "*.dat"))
    End Sub

    <Fact>
    Public Sub ModeSwitchesEnableTheirOwnOptions()
        Form.chkMultiple.Checked = True
        Assert.False(Form.chkBySubnet.Enabled Or Form.chkByIP.Enabled)
        Assert.True(Form.chkByHostname.Enabled And Form.chkByIPaddrs.Enabled)

        Form.chkExplicit.Checked = True
        Assert.True(Form.chkBySubnet.Enabled And Form.chkByIP.Enabled)
        Assert.False(Form.chkByHostname.Enabled Or Form.chkByIPaddrs.Enabled)

        Form.chkUseTemplate.Checked = True
        Assert.True(Form.cmdBrowseTemplate.Enabled)
        Form.chkUseTemplate.Checked = False
        Assert.False(Form.cmdBrowseTemplate.Enabled)
    End Sub
End Class
