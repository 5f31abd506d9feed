' Two forms at once crash Mono's Windows Forms, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Shows the real form in a fresh temp folder, as the program writes to the current folder, and
''' clicks its buttons as a user does.
''' </summary>
Public MustInherit Class FormDriver
    Implements IDisposable

    Protected ReadOnly Form As CreateGUPpolicy
    Protected ReadOnly Folder As String
    Private ReadOnly oldFolder As String = Environment.CurrentDirectory

    Protected Sub New()
        Folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & Path.DirectorySeparatorChar
        Directory.CreateDirectory(Folder)
        Environment.CurrentDirectory = Folder
        Form = New CreateGUPpolicy()
        Form.Show()
    End Sub

    ''' <summary>
    ''' Clicks the button and returns the text of each message box it shows, closing each one.
    ''' </summary>
    Protected Function Click(ByVal button As Button) As List(Of String)
        Dim messages As New List(Of String)
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick, Sub()
                                       For Each box As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                                           If box IsNot Form Then
                                               ' Mono's message box paints its text from this field.
                                               messages.Add(CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)))
                                               box.Close()
                                           End If
                                       Next
                                   End Sub
            timer.Start()
            button.PerformClick()
        End Using
        Return messages
    End Function

    ''' <summary>
    ''' Fills in the name and the input file, picks the mode and clicks Create Policy.
    ''' </summary>
    Protected Function CreatePolicy(ByVal name As String, ByVal explicit As Boolean, ByVal second As Boolean, ByVal ParamArray lines() As String) As List(Of String)
        Form.txtName.Text = name
        Form.chkExplicit.Checked = explicit
        Form.chkMultiple.Checked = Not explicit
        If explicit Then Form.chkByIP.Checked = second Else Form.chkByIPaddrs.Checked = second
        File.WriteAllLines("entries.txt", lines)
        Form.txtCSVPath.Text = Folder & "entries.txt"
        Return Click(Form.cmdSavePolicy)
    End Function

    ''' <summary>
    ''' Writes a .dat holding the given files, each a name followed by its text.
    ''' </summary>
    Protected Shared Sub WriteDat(ByVal datFile As String, ByVal ParamArray files() As String)
        Using zip As ZipArchive = ZipFile.Open(datFile, ZipArchiveMode.Create)
            For i As Integer = 0 To files.Length - 1 Step 2
                Using writer As New StreamWriter(zip.CreateEntry(files(i)).Open())
                    writer.Write(files(i + 1))
                End Using
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Reads main.xml back out of name.dat.
    ''' </summary>
    Protected Shared Function ReadPolicy(ByVal name As String) As XDocument
        Using zip As ZipArchive = ZipFile.OpenRead(name & ".dat")
            Using stream As Stream = zip.GetEntry("main.xml").Open()
                Return XDocument.Load(stream)
            End Using
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Dispose()
        Environment.CurrentDirectory = oldFolder
        Directory.Delete(Folder, True)
    End Sub
End Class
