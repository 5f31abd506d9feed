''' <summary>
''' Builds a policy XML document from a CSV list of group update providers and packages it as a
''' zipped .dat file named after the policy. The save button runs a fixed sequence: check the input,
''' optionally unpack a template .dat and load its main.xml into TemplateXML, then fill PolicyXML
''' through BuildHeader, BuildGUPList and BuildFooter, write it to main.xml, compress it and rename
''' the archive. Every output line goes through AddPolicyLine, which grows the shared buffer and
''' sets the explicit or dynamic selection flag. The header and footer come either from fixed XML
''' text or from the template, split at its closing LuContentSourceInfo tag so the new list lands
''' inside that element.
''' </summary>
Public Class CreateGUPpolicy

    ''' <summary>
    ''' Set once per save, so the _t attributes built from it in one run share a single timestamp.
    ''' </summary>
    Dim mTime As String
    Dim PolicyFile As String
    Dim CSVFile As String
    Dim ZipFile As String
    Dim DatFile As String
    ''' <summary>
    ''' Output buffer: LineNum is both the next free index and the count of lines written, and
    ''' MaxLineNum is the highest valid index, so the array holds MaxLineNum + 1 slots.
    ''' </summary>
    Dim PolicyXML() As String
    Dim LineNum As Integer
    Dim MaxLineNum As Integer
    ''' <summary>
    ''' Template buffer, sized and counted the same way as PolicyXML, filled only when a template is
    ''' used.
    ''' </summary>
    Dim TemplateXML() As String
    Dim TemplateLineNum As Integer
    Dim TemplateMaxLineNum As Integer
    ''' <summary>
    ''' These options are copied from the check boxes at the start of each save and read by
    ''' AddPolicyLine and BuildGUPList.
    ''' </summary>
    Dim ExplicitGUP As Boolean
    Dim ExplicitBySubnet As Boolean
    Dim MultipleIP As Boolean
    ''' <summary>
    ''' One shared generator, so successive genHex calls continue one random sequence instead of
    ''' reseeding.
    ''' </summary>
    Dim randObj As New Random()

    Private Sub cmdSavePolicy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSavePolicy.Click

        ' Taken before anything is built, so header, list and footer elements all carry the same
        ' time.
        mTime = GetTime()

        PolicyFile = "main.xml"
        CSVFile = txtCSVPath.Text
        ZipFile = txtName.Text + ".zip"
        DatFile = txtName.Text + ".dat"
        ExplicitGUP = chkExplicit.Checked
        ExplicitBySubnet = chkBySubnet.Checked
        ' Plain IP-address entries need both boxes checked. Otherwise a non-explicit run treats
        ' each CSV line as a host name.
        MultipleIP = chkMultiple.Checked And chkByIPaddrs.Checked

        ' The name is checked before any file is touched, because it becomes both the output file
        ' name and the Name attribute.
        If CheckString(txtName.Text) = False Then
            Exit Sub
        End If

        If Not System.IO.File.Exists(txtCSVPath.Text) Then
            MsgBox("Please specify a valid CSV file.", MsgBoxStyle.Critical)
            Exit Sub
        End If

        If chkUseTemplate.Checked Then
            If Not System.IO.File.Exists(txtTemplate.Text) Then
                MsgBox("Please specify a valid template file.", MsgBoxStyle.Critical)
                Exit Sub
            End If
            ' A name shorter than five characters cannot hold ".dat" plus at least one more
            ' character.
            If Len(txtTemplate.Text) < 5 Then
                MsgBox("The template file must be a 'dat' file.", MsgBoxStyle.Critical)
                Exit Sub
            End If
            ' Compares only the last four characters, lower-cased, so "x.DAT" passes and
            ' "x.dat.bak" does not.
            If InStr(LCase(Strings.Right(txtTemplate.Text, 4)), ".dat") = 0 Then
                MsgBox("The template file must be a 'dat' file.", MsgBoxStyle.Critical)
                Exit Sub
            End If

            ' Form fields persist between clicks, so the template buffer is reset on every run too.
            TemplateLineNum = 0
            TemplateMaxLineNum = 100
            ReDim TemplateXML(TemplateMaxLineNum)

            ' The template must be read before main.xml is deleted below, because unpacking it
            ' writes main.xml into the current directory.
            If GetTemplateFile(txtTemplate.Text) = False Then
                Exit Sub
            End If
        End If

        ' Removes any leftover main.xml (including the one just read from a template) so
        ' WritePolicy starts from an empty file.
        If System.IO.File.Exists(PolicyFile) Then
            My.Computer.FileSystem.DeleteFile(PolicyFile)
        End If

        LineNum = 0
        MaxLineNum = 100
        ' Resets the buffer on each run so lines from an earlier click are not written again.
        ReDim PolicyXML(MaxLineNum)
        ' The three build steps must run in this order because each one appends to PolicyXML where
        ' the previous one stopped.
        If Not BuildHeader(chkUseTemplate.Checked) Then
            MsgBox("Unable to build the header for the main.xml file.", MsgBoxStyle.Critical)
            Exit Sub
        End If

        If Not BuildGUPList() Then
            MsgBox("Unable to build the GUP list in the main.xml file.", MsgBoxStyle.Critical)
            Exit Sub
        End If

        If Not BuildFooter(chkUseTemplate.Checked) Then
            MsgBox("Unable to build the footer for the main.xml file.", MsgBoxStyle.Critical)
            Exit Sub
        End If

        If Not WritePolicy() Then
            MsgBox("Unable to create the main.xml file.", MsgBoxStyle.Critical)
            Exit Sub
        End If

        If System.IO.File.Exists(ZipFile) Then
            My.Computer.FileSystem.DeleteFile(ZipFile)
        End If

        ' A one-element list, because only main.xml goes into the archive.
        Dim strFileList(0) As String
        strFileList(0) = PolicyFile
        Try
            ZipUtility.Compress(strFileList, ZipFile)
        Catch
            MsgBox("Could not compress policy file.  Make sure that 'Microsoft Visual J#® 2.0 Redistributable' is installed.", MsgBoxStyle.Critical)
            Exit Sub
        End Try

        If System.IO.File.Exists(DatFile) Then
            My.Computer.FileSystem.DeleteFile(DatFile)
        End If
        ' The archive keeps its contents and only gets the .dat extension. Any older .dat with the
        ' same name is removed first so the rename cannot collide.
        My.Computer.FileSystem.RenameFile(ZipFile, DatFile)
        ' The uncompressed main.xml is removed, so only the .dat is left on a successful run.
        My.Computer.FileSystem.DeleteFile(PolicyFile)

        MsgBox("Successfully built the policy file.", MsgBoxStyle.Information)

    End Sub

    ''' <summary>
    ''' Returns 2 * num uppercase hex characters. Each pass appends two digits of a 0-15 value,
    ''' which are one character each, so genHex(16) yields 32 characters.
    ''' </summary>
    Private Function genHex(ByVal num As Integer) As String
        Dim hexstring As String = ""
        For i As Integer = 1 To num
            hexstring += Hex(randObj.Next(0, 16)) & Hex(randObj.Next(0, 16))
        Next
        If Len(hexstring) > num * 2 Then
            hexstring = Strings.Left(hexstring, num * 2)
        End If
        genHex = hexstring
    End Function

    ''' <summary>
    ''' Milliseconds between the Epoch value and the current UTC time, counted in whole seconds and
    ''' multiplied by 1000. The result therefore always ends in "000".
    ''' </summary>
    Private Function GetTime() As String
        Dim Epoch As Date = "01/01/1970"
        Dim CurrentDateTime As DateTime = DateTime.UtcNow
        GetTime = (DateDiff(DateInterval.Second, Epoch, CurrentDateTime) * 1000).ToString()
    End Function

    Private Sub GetSubnetText(ByVal sText As String, ByRef ClientSubnet As String, ByRef GUPSubnet As String)
        ClientSubnet = ""
        GUPSubnet = ""

        If InStr(sText, ",") > 0 Then
            Dim Parts() As String = sText.Split(New Char() {","c})
            If Parts.Length = 2 Then
                ClientSubnet = Trim(Parts(0))
                GUPSubnet = Trim(Parts(1))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rejects only text that contains a double quote or a space, because the value is placed
    ''' inside an XML element and a quote would break the surrounding text.
    ''' </summary>
    Private Function CheckHostname(ByVal MyString As String) As Boolean
        If MyString.Contains("""") Or MyString.Contains(" ") Then
            CheckHostname = False
        Else
            CheckHostname = True
        End If
    End Function

    Private Function CheckIP(ByVal IPAddress As String) As Boolean

        If InStr(IPAddress, ".") > 0 Then
            Dim Octets() As String = IPAddress.Split(New Char() {"."c})
            If Octets.Length = 4 Then
                Dim x As Integer
                For x = 0 To 3
                    If IsNumeric(Octets(x)) Then
                        If CInt(Octets(x)) >= 0 And CInt(Octets(x)) <= 255 Then
                            'Good!
                        Else
                            CheckIP = False
                            Exit Function
                        End If
                    Else
                        CheckIP = False
                        Exit Function
                    End If
                Next
            Else
                CheckIP = False
                Exit Function
            End If
        Else
            CheckIP = False
            Exit Function
        End If
        CheckIP = True

    End Function

    ''' <summary>
    ''' Returns False after showing a message for the first rule broken: the name is empty, the
    ''' first character is not a letter, or a character is not a letter, digit or whitespace.
    ''' </summary>
    Private Function CheckString(ByVal MyString As String) As Boolean

        Dim x As Integer

        If Len(MyString) < 1 Then
            MsgBox("You must have a policy name.", MsgBoxStyle.Critical)
            Return False
        End If

        If Not Char.IsLetter(MyString, 0) Then
            MsgBox("The first character of the policy name must start with a letter.", MsgBoxStyle.Critical)
            Return False
        End If

        For x = 0 To Len(MyString) - 1
            If Not (Char.IsLetterOrDigit(MyString, x) Or Char.IsWhiteSpace(MyString, x)) Then
                MsgBox("You can only use letters and numbers in the policy name.", MsgBoxStyle.Critical)
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' The flag replacement is applied to every line, template lines included. The line carrying
    ''' DynamicGupSelected="0" is written with "1" in a dynamic run, and the ExplicitGupSelected
    ''' flag is switched instead in an explicit run.
    ''' </summary>
    Private Sub AddPolicyLine(ByVal MyString As String)

        If ExplicitGUP Then
            MyString = Replace(MyString, "ExplicitGupSelected=""0""", "ExplicitGupSelected=""1""")
        Else
            MyString = Replace(MyString, "DynamicGupSelected=""0""", "DynamicGupSelected=""1""")
        End If
        ' Grows in steps of 100. The loop runs once when LineNum reaches MaxLineNum + 1, just past
        ' the last slot.
        Do While LineNum > MaxLineNum
            MaxLineNum = MaxLineNum + 100
            ReDim Preserve PolicyXML(MaxLineNum)
        Loop

        PolicyXML(LineNum) = MyString
        LineNum = LineNum + 1

    End Sub

    Private Function WritePolicy()
        Dim PolicyObj As System.IO.StreamWriter
        Dim x As Integer

        Try
            PolicyObj = System.IO.File.CreateText(PolicyFile)
            ' Only the first LineNum slots hold lines. The slots above them are spare capacity.
            For x = 0 To LineNum - 1
                PolicyObj.WriteLine(PolicyXML(x))
            Next
            PolicyObj.Flush()
            PolicyObj.Close()
        Catch
            ' Any open or write failure is reported as False, and the caller shows the message.
            Return False
        End Try

        Return True

    End Function

    Private Sub AddTemplateLine(ByVal MyString As String)

        Do While TemplateLineNum > TemplateMaxLineNum
            TemplateMaxLineNum = TemplateMaxLineNum + 100
            ReDim Preserve TemplateXML(TemplateMaxLineNum)
        Loop

        TemplateXML(TemplateLineNum) = MyString
        TemplateLineNum = TemplateLineNum + 1

    End Sub

    ''' <summary>
    ''' Copies a template line, putting the form's policy name in place of the old Name value on the
    ''' LuPolicy line. For `&lt;LuPolicy Name="Old"&gt;`, name=" starts at 11, Left keeps 16
    ''' characters up to the opening quote, and Mid resumes at the closing quote found from 17,
    ''' giving `&lt;LuPolicy Name="New"&gt;`.
    ''' </summary>
    Private Sub AddTemplateRawLine(ByVal MyString As String)
        Dim x As Integer
        If InStr(LCase(MyString), "<lupolicy") > 0 And InStr(LCase(MyString), "name=""") > 0 Then
            MyString = Strings.Left(MyString, InStr(LCase(MyString), "name=""") + 5) + txtName.Text + Mid(MyString, InStr(InStr(LCase(MyString), "name=""") + 6, MyString, """"))
        End If

        ' A line holding two or more tags is split into one line per tag, with the text before the
        ' first '<' kept as its own line. The header and footer filters can then keep or drop
        ' single elements.
        If InStr(MyString, "<") > 0 Then
            Dim Parts() As String = MyString.Split(New Char() {"<"c})
            ' One '<' gives two parts, which is already a single tag, so the line is kept whole.
            If Parts.Length > 2 Then
                Call AddTemplateLine(Parts(0))
                For x = 1 To Parts.Length - 1
                    Call AddTemplateLine("<" + Parts(x))
                Next
            Else
                Call AddTemplateLine(MyString)
            End If
        Else
            Call AddTemplateLine(MyString)
        End If

    End Sub

    ''' <summary>
    ''' Unpacks the template into the current directory, then reads its main.xml line by line into
    ''' TemplateXML. It succeeds only if some line opens a LuContentSourceInfo element.
    ''' </summary>
    Private Function GetTemplateFile(ByVal TemplateFile As String) As Boolean
        Dim PolicyObj As System.IO.StreamReader = Nothing
        Dim LineString As String
        Dim FoundContentSource As Boolean

        FoundContentSource = False
        Try
            ZipUtility.Uncompress(TemplateFile, "./")
        Catch
            MsgBox("Could not decompress policy file.  Make sure that 'Microsoft Visual J#® 2.0 Redistributable' is installed.", MsgBoxStyle.Critical)
            Return False
        End Try

        If Not System.IO.File.Exists("main.xml") Then
            MsgBox("Could not find 'main.xml' in this dat file.", MsgBoxStyle.Critical)
            Return False
        End If

        Try
            PolicyObj = System.IO.File.OpenText("main.xml")
            While PolicyObj.Peek() >= 0
                LineString = PolicyObj.ReadLine()
                If InStr(LCase(LineString), "<lucontentsourceinfo") > 0 Then
                    FoundContentSource = True
                End If
                Call AddTemplateRawLine(LineString)
            End While
            PolicyObj.Close()
        Catch
            ' The reader may still be open if ReadLine failed partway, so it is closed before
            ' returning.
            If PolicyObj IsNot Nothing Then PolicyObj.Close()
            MsgBox("Unknown error.  Cannot create policy file.", MsgBoxStyle.Critical)
            Return False
        End Try

        If FoundContentSource = True Then
            Return True
        Else
            MsgBox("This does not appear to be a valid LiveUpdate policy file.", MsgBoxStyle.Critical)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Without a template it writes fixed XML up to the open LuContentSourceInfo element and its
    ''' proxy children. With a template it copies template lines until the closing
    ''' LuContentSourceInfo line, which it does not copy. It returns False if that line is never
    ''' found.
    ''' </summary>
    Private Function BuildHeader(ByVal UseTemplate As Boolean)
        Dim Done As Boolean
        Dim x As Integer

        Done = False
        If Not UseTemplate Then
            Done = True
            AddPolicyLine("<?xml version=""1.0"" encoding=""UTF-8"" standalone=""no""?>")
            AddPolicyLine("<SchemaContainer NameSpace="""">")
            AddPolicyLine("  <LuPolicy Creator=""admin"" Description="""" Enable=""1"" Id=""" & genHex(16) & """ Name=""" & txtName.Text & """ NameSpace=""schema"" _d=""false"" _i=""" & genHex(16) & """ _t=""" & mTime & """ _v=""5"">")
            AddPolicyLine("    <LuContentSourceInfo DynamicGupSelected=""0"" Enabled3rdPartyManagement=""0"" ExplicitGupSelected=""0"" FTPMode=""PASSIVE"" LegacyLuaSupport=""0"" MasterClientBypassTime=""-1"" MasterClientDeleteUnusedContentsTime=""259200"" MasterClientMaxDiskCache=""500"" MasterClientPort=""2967"" MasterClientThreadCount=""10"" MasterClientThrottling=""-1"" StaticGupSelected=""0"" UseLiveUpdateServer=""1"" UseMasterClient=""1"" _d=""false"" _i=""" & genHex(16) & """ _t=""" & mTime & """ _v=""17"">")
            AddPolicyLine("      <LuHttpProxy Host="""" Mode=""SYSTEM"" Port="""" _d=""false"" _i=""" & genHex(16) & """ _t=""" & mTime & """ _v=""2""/>")
            AddPolicyLine("      <LuFtpProxy Mode=""SYSTEM"" _d=""false"" _i=""" & genHex(16) & """ _t=""" & mTime & """ _v=""2""/>")
        Else
            x = 0
            ' In explicit mode the template's existing ExplicitGupMapping and ExplicitGupEntry
            ' lines are dropped, so only the entries from the CSV appear.
            If ExplicitGUP Then
                While Done = False
                    If Not (InStr(LCase(TemplateXML(x)), "<explicitgupmapping") > 0 Or InStr(LCase(TemplateXML(x)), "</explicitgupmapping") > 0 Or InStr(LCase(TemplateXML(x)), "<explicitgupentry") > 0) Then
                        If InStr(LCase(TemplateXML(x)), "</lucontentsourceinfo") > 0 Then
                            Done = True
                        Else
                            Call AddPolicyLine(TemplateXML(x))
                        End If
                    End If
                    x = x + 1
                    If x >= TemplateLineNum Then
                        Exit While
                    End If
                End While
            Else
                ' In rule-set mode every line belonging to the template's GUP rule sets
                ' (addresses, host names, registry and OS conditions) is dropped, so BuildGUPList
                ' can write a fresh rule set in its place.
                While Done = False
                    If Not (InStr(LCase(TemplateXML(x)), "<gupruleset") > 0 Or InStr(LCase(TemplateXML(x)), "</gupruleset") > 0 Or _
                    InStr(LCase(TemplateXML(x)), "<ipaddress") > 0 Or InStr(LCase(TemplateXML(x)), "</ipaddress") > 0 Or _
                    InStr(LCase(TemplateXML(x)), "<obsoleteitem") > 0 Or InStr(LCase(TemplateXML(x)), "<hostname") > 0 Or _
                    InStr(LCase(TemplateXML(x)), "</hostname") > 0 Or InStr(LCase(TemplateXML(x)), "<operatingsystems") > 0 Or _
                    InStr(LCase(TemplateXML(x)), "<registry") > 0 Or InStr(LCase(TemplateXML(x)), "</registry") > 0) Then

                        ' The split in AddTemplateRawLine can leave blank lines, and this branch
                        ' skips them.
                        If Trim(TemplateXML(x)) = "" Then
                            GoTo next_temp_check
                        End If

                        If InStr(LCase(TemplateXML(x)), "</lucontentsourceinfo") > 0 Then
                            Done = True
                        Else
                            Call AddPolicyLine(TemplateXML(x))
                        End If
                    End If
' Skipped lines jump here so the index still moves forward.
next_temp_check:
                    x = x + 1
                    ' Stops at the end of the template even if the closing tag never appeared.
                    ' Done then stays False.
                    If x >= TemplateLineNum Then
                        Exit While
                    End If
                End While
            End If
        End If

        Return Done
    End Function

    ''' <summary>
    ''' Opens the wrapper elements, adds one entry per valid CSV line, then closes them. The order
    ''' of these calls keeps the XML nested correctly inside LuContentSourceInfo.
    ''' </summary>
    Private Function BuildGUPList()
        Dim ClientSubnet As String
        Dim GupSubnet As String
        Dim LineString As String
        Dim x As Integer
        Dim CSVObj As System.IO.StreamReader = Nothing

        ClientSubnet = ""
        GupSubnet = ""
        x = 0
        Try
            CSVObj = System.IO.File.OpenText(CSVFile)

            If ExplicitGUP Then
                AddPolicyLine("      <ExplicitGupMapping _d=""false"" _i=""" & genHex(16) & """ _t=""" & mTime & """ _v=""8"">")
            Else
                AddPolicyLine("      <GupRuleSets _d=""false"" _i=""" & genHex(16) & """ _t=""" & mTime & """ _v=""4"">")
                AddPolicyLine("        <GupRuleSet _d=""false"" _i=""" & genHex(16) & """ _t=""" & mTime & """ _v=""5"">")
                AddPolicyLine("          <IPAddressesHostNames _d=""false"" _i=""" & genHex(16) & """ _t=""" & mTime & """ _v=""7"">")
            End If

            While CSVObj.Peek() >= 0
                ' Counted before the blank and comment checks, so the line number in the message
                ' matches the physical line in the CSV file.
                x = x + 1
                LineString = Trim(CSVObj.ReadLine())
                If LineString <> "" Then       'Skips blank lines and lines beginning with "#".
                    ' Safe to index because the empty case was excluded just above and the text
                    ' was trimmed, so "   # note" is also skipped.
                    If Not LineString(0) = "#" Then

                        If ExplicitGUP Then
                            Call GetSubnetText(LineString, ClientSubnet, GupSubnet)
                            If CheckIP(ClientSubnet) = True And CheckIP(GupSubnet) = True Then
                                ' By-subnet entries map to a GUP subnet. Otherwise the second
                                ' value is a GUP address with a fixed port attribute, and the two
                                ' forms use different _v values.
                                If ExplicitBySubnet Then
                                    AddPolicyLine("        <ExplicitGupEntry ClientSubnet=""" & ClientSubnet & """ GupMappingType=""GUP_SUBNET"" GupMappingValue=""" & GupSubnet & """ _d=""false"" _i=""" & genHex(16) & """ _t=""" & mTime & """ _v=""5""/>")
                                Else
                                    AddPolicyLine("        <ExplicitGupEntry ClientSubnet=""" & ClientSubnet & """ GupMappingType=""GUP_IPADDRESS"" Port=""2967"" GupMappingValue=""" & GupSubnet & """ _d=""false"" _i=""" & genHex(16) & """ _t=""" & mTime & """ _v=""6""/>")
                                End If
                            Else
                                ' An invalid line shows one message and is skipped. Processing
                                ' goes on, so one bad line does not abort the save.
                                MsgBox("The CSV file has an invalid line.  Rejecting the line and continuing on." & vbCrLf & vbCrLf & "Line " & CStr(x) & ":  " + LineString, MsgBoxStyle.Critical)
                            End If

                        ElseIf MultipleIP Then
                            If CheckIP(LineString) = True Then
                                AddPolicyLine("            <IpAddress _d=""false"" _i=""" & genHex(16) & """ _t=""" & mTime & """ _v=""4"">" & LineString & "</IpAddress>")
                            Else
                                MsgBox("The CSV file has an invalid line.  Rejecting the line and continuing on." & vbCrLf & vbCrLf & "Line " & CStr(x) & ":  " + LineString, MsgBoxStyle.Critical)
                            End If

                        Else
                            If CheckHostname(LineString) = True Then
                                AddPolicyLine("            <HostName _d=""false"" _i=""" & genHex(16) & """ _t=""" & mTime & """ _v=""3"">" & LineString & "</HostName>")
                            Else
                                MsgBox("The CSV file has an invalid line.  Rejecting the line and continuing on." & vbCrLf & vbCrLf & "Line " & CStr(x) & ":  " + LineString, MsgBoxStyle.Critical)
                            End If

                        End If

                    End If
                End If
            End While
            If ExplicitGUP Then
                AddPolicyLine("      </ExplicitGupMapping>")
            Else
                AddPolicyLine("          </IPAddressesHostNames>")
                AddPolicyLine("        </GupRuleSet>")
                AddPolicyLine("      </GupRuleSets>")
            End If
            CSVObj.Close()
        Catch
            If CSVObj IsNot Nothing Then CSVObj.Close()
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Without a template it closes LuContentSourceInfo and appends fixed schedule, general and Mac
    ''' settings, then closes the root. With a template it copies everything from the closing
    ''' LuContentSourceInfo line to the end, which is the part BuildHeader left out.
    ''' </summary>
    Private Function BuildFooter(ByVal UseTemplate As Boolean)
        Dim Done As Boolean
        Dim x As Integer

        Done = False
        If Not UseTemplate Then
            Done = True
            AddPolicyLine("    </LuContentSourceInfo>")
            AddPolicyLine("    <LuDownloadSchedule AllowRetry=""1"" DayOfWeek=""SUNDAY"" Enabled=""1"" Frequency=""HOURLY"" FrequencyInterval=""240"" IdleDetection=""1"" RetryWindow=""120"" StartTime=""78900"" _d=""false"" _i=""" & genHex(16) & """ _t=""" & mTime & """ _v=""11"">")
            AddPolicyLine("      <LuDownloadRandomness Enabled=""0"" RandomizeTime=""120"" _d=""false"" _i=""" & genHex(16) & """ _t=""" & mTime & """ _v=""4""/>")
            AddPolicyLine("      <LUScheduleAdditionalOptions _d=""false"" _i=""" & genHex(16) & """ _t=""1356043157817"" _v=""2"">")
            AddPolicyLine("        <LUAvDefinitionCheck AvDefinitionAge=""2"" Enabled=""1"" Frequency=""DAYS"" _d=""false"" _i=""" & genHex(16) & """ _t=""" & mTime & """ _v=""5""/>")
            AddPolicyLine("        <LUChannelFailoverMode DisconnectDuration=""8"" Enabled=""1"" Frequency=""HOURS"" _d=""false"" _i=""" & genHex(16) & """ _t=""" & mTime & """ _v=""5""/>")
            AddPolicyLine("      </LUScheduleAdditionalOptions>")
            AddPolicyLine("    </LuDownloadSchedule>")
            AddPolicyLine("    <LuGeneralConfig AllowLocalProxySettingChange=""1"" AllowLocalScheduleChange=""0"" AllowManualLiveUpdate=""1"" AllowPatchByLiveUpdate=""0"" StandardHttpHeaders=""0"" _d=""false"" _i=""" & genHex(16) & """ _t=""" & mTime & """ _v=""7""/>")
            AddPolicyLine("    <MacLuPolicy Enable=""1"" _d=""false"" _i=""" & genHex(16) & """ _t=""1356043157817"" _v=""2"">")
            AddPolicyLine("      <LuContentSourceInfo Enabled3rdPartyManagement=""0"" UseLiveUpdateServer=""1"" UseManagementServer=""0"" _d=""false"" _i=""" & genHex(16) & """ _t=""" & mTime & """ _v=""5""/>")
            AddPolicyLine("      <LuDownloadSchedule AllowRetry=""1"" DayOfWeek=""SUNDAY"" Enabled=""1"" Frequency=""HOURLY"" FrequencyInterval=""240"" RetryWindow=""240"" StartTime=""78900"" _d=""false"" _i=""" & genHex(16) & """ _t=""" & mTime & """ _v=""5"">")
            AddPolicyLine("        <LuDownloadRandomness Enabled=""0"" RandomizeTime=""120"" _d=""false"" _i=""" & genHex(16) & """ _t=""1356043157817"" _v=""2""/>")
            AddPolicyLine("      </LuDownloadSchedule>")
            AddPolicyLine("      <LuGeneralConfig AllowLocalScheduleChange=""0"" AllowManualLiveUpdate=""0"" AllowPatchByLiveUpdate=""0"" _d=""false"" _i=""" & genHex(16) & """ _t=""" & mTime & """ _v=""3""/>")
            AddPolicyLine("    </MacLuPolicy>")
            AddPolicyLine("  </LuPolicy>")
            AddPolicyLine("</SchemaContainer>")
        Else
            x = 0
            ' The body runs at least once. With an empty template, slot 0 is still read, and it
            ' exists because the template buffer was sized to 100.
            Do
                If InStr(LCase(TemplateXML(x)), "</lucontentsourceinfo") > 0 Then
                    Done = True
                End If
                If (Done = True) Then
                    ' Lines matching the metadata marker, spelled exactly as in this string, are
                    ' left out of the output.
                    If InStr(LCase(TemplateXML(x)), "<metadata chechsum=") <= 0 Then
                        Call AddPolicyLine(TemplateXML(x))
                    End If
                End If

                x = x + 1
            Loop While x < TemplateLineNum
        End If

        ' False when the template has no closing LuContentSourceInfo line, and the caller then
        ' reports the footer failure.
        BuildFooter = Done

    End Function

    ''' <summary>
    ''' End stops the whole application at once, without further form events.
    ''' </summary>
    Private Sub cmdQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdQuit.Click
        End
    End Sub

    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Using ofd As New OpenFileDialog()
            If ofd.ShowDialog() <> DialogResult.OK Then Exit Sub
            txtCSVPath.Text = ofd.FileName
        End Using
    End Sub

    ''' <summary>
    ''' The browse button is only usable with the option on, and txtTemplate is only checked on save
    ''' when the box is ticked.
    ''' </summary>
    Private Sub chkUseTemplate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseTemplate.CheckedChanged
        If chkUseTemplate.Checked Then
            cmdBrowseTemplate.Enabled = True
        Else
            cmdBrowseTemplate.Enabled = False
        End If
    End Sub

    Private Sub cmdBrowseTemplate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowseTemplate.Click
        Using ofd As New OpenFileDialog()
            If ofd.ShowDialog() <> DialogResult.OK Then Exit Sub
            txtTemplate.Text = ofd.FileName
        End Using
    End Sub

    ''' <summary>
    ''' The result depends only on chkExplicit: explicit mode offers the subnet or address mapping
    ''' choices, and the other mode offers the host name or address list choices.
    ''' </summary>
    Private Sub SetRadioButtons()
        If chkExplicit.Checked Then
            chkBySubnet.Enabled = True
            chkByIP.Enabled = True
            chkByHostname.Enabled = False
            chkByIPaddrs.Enabled = False
        Else
            chkBySubnet.Enabled = False
            chkByIP.Enabled = False
            chkByHostname.Enabled = True
            chkByIPaddrs.Enabled = True
        End If
    End Sub
    Private Sub chkExplicit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkExplicit.CheckedChanged
        Call SetRadioButtons()
    End Sub

    ''' <summary>
    ''' Reuses the same refresh. Its result does not depend on chkMultiple, which is read only when
    ''' saving.
    ''' </summary>
    Private Sub chkMultiple_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMultiple.CheckedChanged
        Call SetRadioButtons()
    End Sub
End Class
