''' <summary>
''' Checks the .dat policy the form builds from each kind of input. Explicit lines become
''' ExplicitGupEntry elements of the chosen mapping type, and multiple-GUP lines become rule-set
''' entries. With a template, its other settings are kept, its name and GUP list are replaced, and
''' its metadata is dropped. Bad input lines are named in a message box shown before the success
''' box, while a faulty template stops the build with one message and no file.
''' </summary>
Public Class PolicyTests
    Inherits FormDriver

    Private Const Saved As String = "Successfully built the policy file."

    <Theory>
    <InlineData(False, "GUP_SUBNET")>
    <InlineData(True, "GUP_IPADDRESS")>
    Public Sub ExplicitGupsBecomeEntriesOfTheirMappingType(ByVal byIP As Boolean, ByVal mappingType As String)
        Dim messages As List(Of String) = CreatePolicy("Explicit", True, byIP,
            "10.0.1.0, 10.0.1.5", "", "# a comment", "10.0.2.0, 10.0.300.5", "10.0.3.0,10.0.3.5")

        Assert.Equal(2, messages.Count)
        Assert.Contains("Line 4:  10.0.2.0, 10.0.300.5", messages(0))
        Assert.Equal(Saved, messages(1))
        Dim policy As XDocument = ReadPolicy("Explicit")
        Assert.Equal("1", policy...<LuContentSourceInfo>.First().@ExplicitGupSelected)
        ' The first column of each line becomes ClientSubnet and the second becomes
        ' GupMappingValue, in file order.
        Dim entries = policy...<ExplicitGupMapping>.<ExplicitGupEntry>
        Assert.Equal({"10.0.1.0", "10.0.3.0"}, entries.Select(Function(e) e.@ClientSubnet))
        Assert.Equal({"10.0.1.5", "10.0.3.5"}, entries.Select(Function(e) e.@GupMappingValue))
        Assert.All(entries, Sub(e) Assert.Equal(mappingType, e.@GupMappingType))
        ' Neither main.xml nor a .zip with the policy's name may be left in the folder next to the
        ' .dat.
        Assert.False(File.Exists("main.xml") Or File.Exists("Explicit.zip"))
    End Sub

    <Theory>
    <InlineData(False, "gup1.example.com", "bad host", "gup2", "HostName")>
    <InlineData(True, "10.0.0.1", "10.0.0", "10.0.0.2", "IpAddress")>
    Public Sub MultipleGupsBecomeRuleSetEntries(ByVal byIP As Boolean, ByVal first As String, ByVal bad As String, ByVal second As String, ByVal element As String)
        ' In each row the middle line is the bad one: a host name containing a space, or an
        ' address with only three octets.
        Dim messages As List(Of String) = CreatePolicy("Multiple", False, byIP, first, bad, second)

        Assert.Equal(2, messages.Count)
        Assert.Contains("Line 2:  " & bad, messages(0))
        Assert.Equal(Saved, messages(1))
        Dim policy As XDocument = ReadPolicy("Multiple")
        Assert.Equal("1", policy...<LuContentSourceInfo>.First().@DynamicGupSelected)
        Assert.Equal({first, second}, policy...<GupRuleSet>.<IPAddressesHostNames>.Elements(element).Select(Function(e) e.Value))
    End Sub

    ''' <summary>
    ''' Old values sit both where the build must replace them (name, explicit entry, hostname rule,
    ''' metadata) and where it must keep them (FTPMode, proxy Mode, AllowManualLiveUpdate).
    ''' </summary>
    Private Const Template As String =
        "<?xml version=""1.0"" encoding=""UTF-8""?>" & vbLf &
        "<SchemaContainer>" & vbLf &
        "  <LuPolicy Creator=""admin"" Name=""Old Policy"" NameSpace=""schema"">" & vbLf &
        "    <LuContentSourceInfo DynamicGupSelected=""0"" ExplicitGupSelected=""0"" FTPMode=""PASSIVE"">" & vbLf &
        "      <LuHttpProxy Host="""" Mode=""SYSTEM""/>" & vbLf &
        "      <ExplicitGupMapping>" & vbLf &
        "        <ExplicitGupEntry ClientSubnet=""192.168.9.0"" GupMappingType=""GUP_SUBNET"" GupMappingValue=""192.168.9.9""/>" & vbLf &
        "      </ExplicitGupMapping>" & vbLf &
        "      <GupRuleSets><GupRuleSet><IPAddressesHostNames><HostName>oldhost</HostName></IPAddressesHostNames></GupRuleSet></GupRuleSets>" & vbLf &
        "    </LuContentSourceInfo>" & vbLf &
        "    <metadata chechsum=""1234""/>" & vbLf &
        "    <LuGeneralConfig AllowManualLiveUpdate=""1""/>" & vbLf &
        "  </LuPolicy>" & vbLf &
        "</SchemaContainer>"

    <Theory>
    <InlineData(True, "10.0.1.0, 10.0.1.5", "ExplicitGupEntry", "ClientSubnet", "10.0.1.0")>
    <InlineData(False, "gup1", "HostName", Nothing, "gup1")>
    Public Sub TemplateKeepsAllButNameAndGupList(ByVal explicit As Boolean, ByVal line As String, ByVal element As String, ByVal attribute As String, ByVal value As String)
        WriteDat("template.dat", "main.xml", Template)
        Form.chkUseTemplate.Checked = True
        Form.txtTemplate.Text = Folder & "template.dat"

        Assert.Equal({Saved}, CreatePolicy("New Policy", explicit, False, line))
        Dim policy As XDocument = ReadPolicy("New Policy")
        Assert.Equal("New Policy", policy.Root.<LuPolicy>.@Name)
        Dim source As XElement = policy.Root.<LuPolicy>.<LuContentSourceInfo>.Single()
        Assert.Equal("1", source.Attribute(If(explicit, "ExplicitGupSelected", "DynamicGupSelected")).Value)
        Assert.Equal("PASSIVE", source.@FTPMode)
        Assert.Equal("SYSTEM", source.<LuHttpProxy>.@Mode)
        Assert.Equal({value}, source.Descendants(element).Select(Function(e) If(attribute Is Nothing, e.Value, e.Attribute(attribute).Value)))
        Assert.Equal("1", policy.Root.<LuPolicy>.<LuGeneralConfig>.@AllowManualLiveUpdate)
        Assert.Empty(policy...<metadata>)
    End Sub

    <Theory>
    <InlineData("other.xml", "Could not find 'main.xml' in this dat file.")>
    <InlineData("main.xml", "This does not appear to be a valid LiveUpdate policy file.", "<LuContentSourceInfo", "")>
    <InlineData("main.xml", "Unable to build the header for the main.xml file.", "</LuContentSourceInfo>", "")>
    Public Sub TemplateErrorsStopThePolicy(ByVal entry As String, ByVal message As String, Optional ByVal cut As String = "", Optional ByVal replacement As String = "")
        ' Each row breaks the template one way: it stores it under another entry name, cuts the
        ' opening tag name of LuContentSourceInfo, or cuts its closing tag.
        WriteDat("template.dat", entry, If(cut = "", Template, Template.Replace(cut, replacement)))
        Form.chkUseTemplate.Checked = True
        Form.txtTemplate.Text = Folder & "template.dat"

        Assert.Equal({message}, CreatePolicy("New Policy", True, False, "10.0.1.0, 10.0.1.5"))
        Assert.False(File.Exists("New Policy.dat"))
    End Sub
End Class
