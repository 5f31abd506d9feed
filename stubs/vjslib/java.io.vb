' Stand-in for the J# run-time library (vjslib): the java.io file streams that ZipUtility calls,
' reading and writing J#'s signed-byte (SByte) arrays over the framework's FileStream.
Namespace java.io

    Public Class FileInputStream
        Friend ReadOnly Stream As System.IO.FileStream

        Public Sub New(ByVal name As String)
            Stream = New System.IO.FileStream(name, System.IO.FileMode.Open, System.IO.FileAccess.Read)
        End Sub

        ' Like Java, returns -1 at the end of the file rather than 0.
        Public Function read(ByVal buf() As SByte, ByVal off As Integer, ByVal len As Integer) As Integer
            Return ReadSigned(Stream, buf, off, len)
        End Function

        Public Sub close()
            Stream.Dispose()
        End Sub

        Friend Shared Function ReadSigned(ByVal source As System.IO.Stream, ByVal buf() As SByte, ByVal off As Integer, ByVal len As Integer) As Integer
            Dim bytes(len - 1) As Byte
            Dim count As Integer = source.Read(bytes, 0, len)
            ' A len of 0 makes Read return 0, so this stub gives -1 where Java's read returns 0
            ' for a zero-length request.
            If count <= 0 Then Return -1
            System.Buffer.BlockCopy(bytes, 0, buf, off, count)
            Return count
        End Function
    End Class

    Public Class FileOutputStream
        Friend ReadOnly Stream As System.IO.FileStream

        Public Sub New(ByVal name As String)
            Stream = New System.IO.FileStream(name, System.IO.FileMode.Create, System.IO.FileAccess.Write)
        End Sub

        Public Sub write(ByVal buf() As SByte, ByVal off As Integer, ByVal len As Integer)
            WriteSigned(Stream, buf, off, len)
        End Sub

        Public Sub close()
            Stream.Dispose()
        End Sub

        Friend Shared Sub WriteSigned(ByVal target As System.IO.Stream, ByVal buf() As SByte, ByVal off As Integer, ByVal len As Integer)
            Dim bytes(len - 1) As Byte
            System.Buffer.BlockCopy(buf, off, bytes, 0, len)
            target.Write(bytes, 0, len)
        End Sub
    End Class

End Namespace
