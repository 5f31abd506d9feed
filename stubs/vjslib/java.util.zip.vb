' Stand-in for the J# run-time library (vjslib): the java.util.zip classes that ZipUtility calls,
' handing the zip format to the framework's System.IO.Compression.
Imports java.io

Namespace java.util.zip

    Public Class ZipEntry
        Public Const DEFLATED As Integer = 8
        Private ReadOnly name As String
        Friend Method As Integer = DEFLATED

        Public Sub New(ByVal name As String)
            Me.name = name
        End Sub

        ''' <summary>
        ''' Any value is accepted here, while Java's setMethod throws for anything but STORED (0)
        ''' and DEFLATED (8).
        ''' </summary>
        Public Sub setMethod(ByVal method As Integer)
            Me.Method = method
        End Sub

        Public Function getName() As String
            Return name
        End Function

        Public Function isDirectory() As Boolean
            Return name.EndsWith("/")
        End Function
    End Class

    Public Class ZipOutputStream
        Private ReadOnly archive As System.IO.Compression.ZipArchive
        Private entryStream As System.IO.Stream

        Public Sub New(ByVal output As FileOutputStream)
            archive = New System.IO.Compression.ZipArchive(output.Stream, System.IO.Compression.ZipArchiveMode.Create)
        End Sub

        Public Sub putNextEntry(ByVal entry As ZipEntry)
            closeEntry()
            Dim level As System.IO.Compression.CompressionLevel = System.IO.Compression.CompressionLevel.NoCompression
            If entry.Method = ZipEntry.DEFLATED Then level = System.IO.Compression.CompressionLevel.Optimal
            ' A repeated name is added as a separate entry, unlike Java, which throws a
            ' ZipException for a duplicate entry.
            entryStream = archive.CreateEntry(entry.getName(), level).Open()
        End Sub

        Public Sub write(ByVal buf() As SByte, ByVal off As Integer, ByVal len As Integer)
            FileOutputStream.WriteSigned(entryStream, buf, off, len)
        End Sub

        Public Sub closeEntry()
            If entryStream IsNot Nothing Then entryStream.Dispose()
            entryStream = Nothing
        End Sub

        Public Sub close()
            closeEntry()
            archive.Dispose()
        End Sub
    End Class

    Public Class ZipInputStream
        Private ReadOnly archive As System.IO.Compression.ZipArchive
        Private index As Integer
        Private entryStream As System.IO.Stream

        Public Sub New(ByVal input As FileInputStream)
            archive = New System.IO.Compression.ZipArchive(input.Stream, System.IO.Compression.ZipArchiveMode.Read)
        End Sub

        ' Nothing after the last entry.
        Public Function getNextEntry() As ZipEntry
            If entryStream IsNot Nothing Then entryStream.Dispose()
            entryStream = Nothing
            If index >= archive.Entries.Count Then Return Nothing
            Dim current As System.IO.Compression.ZipArchiveEntry = archive.Entries(index)
            index += 1
            entryStream = current.Open()
            Return New ZipEntry(current.FullName)
        End Function

        ' -1 at the end of the current entry.
        Public Function read(ByVal buf() As SByte) As Integer
            ' Before the first getNextEntry, entryStream is Nothing and this throws, where Java's
            ' read returns -1 when there is no current entry.
            Return FileInputStream.ReadSigned(entryStream, buf, 0, buf.Length)
        End Function

        Public Sub close()
            If entryStream IsNot Nothing Then entryStream.Dispose()
            archive.Dispose()
        End Sub
    End Class

End Namespace
