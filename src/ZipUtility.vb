' Packs a list of files into one flat zip archive and unpacks a zip archive into a folder, using
' the java.io and java.util.zip stream classes with fixed-size buffers. Compress writes one
' deflated entry for each input file that exists. If it fails, it closes its streams and deletes
' the partial archive before rethrowing. Uncompress reads entries in archive order and either
' creates a directory or copies the entry's bytes. Before writing, it checks each target path with
' IsInsideLocation and throws an IOException for any entry that resolves outside the destination.
Imports System
Imports java.io
Imports java.util.zip
Public Class ZipUtility

    ''' <summary>
    ''' 压缩文件成zip格式
    ''' </summary>
    ''' <param name="FileNames">需要压缩的文件列表</param>
    ''' <param name="ZipFileName">生成的zip文件的名称</param>
    ''' <returns>成功返回true</returns>
    Public Shared Function Compress(ByVal FileNames() As String, ByVal ZipFileName As String) As Boolean
        ' Any file already at the target path is deleted before writing starts.
        If System.IO.File.Exists(ZipFileName) Then My.Computer.FileSystem.DeleteFile(ZipFileName)

        Dim zStream As ZipOutputStream = Nothing
        Dim fis As FileInputStream = Nothing
        Try

            zStream = New ZipOutputStream(New FileOutputStream(ZipFileName))
            Dim zEntry As ZipEntry
            ' Names are compared ignoring case, so "A.txt" and "a.TXT" from different folders
            ' count as the same name and the second one is renumbered.
            Dim EntryNames As New System.Collections.Generic.HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            Dim buf(1023) As SByte
            ' Paths that do not exist are skipped without error. If none exist, an archive with no
            ' entries is still written and True is returned.
            For Each f As String In FileNames
                If System.IO.File.Exists(f) Then
                    ' Only the file name is stored, so folders are dropped; a name already taken gets
                    ' a number, as in "x (2).txt".
                    Dim EntryName As String = New System.IO.FileInfo(f).Name
                    Dim n As Integer = 1
                    ' Add returns False for a taken name, so n keeps rising until a free name is
                    ' found. For example, three files named x.txt in different folders become
                    ' x.txt, x (2).txt and x (3).txt.
                    While Not EntryNames.Add(EntryName)
                        n = n + 1
                        EntryName = System.IO.Path.GetFileNameWithoutExtension(f) + " (" + CStr(n) + ")" + System.IO.Path.GetExtension(f)
                    End While
                    zEntry = New ZipEntry(EntryName)
                    zEntry.setMethod(ZipEntry.DEFLATED)
                    zStream.putNextEntry(zEntry)
                    fis = New FileInputStream(f)
                    Dim len As Integer = 0
                    ' read returns -1 at end of file, which ends the loop. Each chunk is at most
                    ' 1024 bytes, because the array's upper bound is 1023.
                    len = fis.read(buf, 0, buf.Length)
                    While len > 0
                        zStream.write(buf, 0, len)
                        len = fis.read(buf, 0, buf.Length)
                    End While
                    fis.close()
                    zStream.closeEntry()
                End If
            Next
            ' Closing the zip stream finishes the archive, so the file is only a complete zip
            ' after this line.
            zStream.close()
            Return True
        Catch ex As Exception
            ' Closes what is open and removes the unfinished zip.
            If fis IsNot Nothing Then fis.close()
            If zStream IsNot Nothing Then zStream.close()
            If System.IO.File.Exists(ZipFileName) Then My.Computer.FileSystem.DeleteFile(ZipFileName)
            ' Failures propagate as exceptions, so this function never returns False.
            Throw ex
        End Try
    End Function
#Region "解压缩文件"
    ''' <summary>
    ''' 解压缩文件.
    ''' </summary>
    ''' <param name="strZipFileName">欲解压的压缩包路径.</param>
    ''' <param name="strLocation">解压到的位置.</param>
    ''' <returns>解压成功时传回true，解压失败时传回false.</returns>
    Public Shared Function Uncompress(ByVal strZipFileName As String, ByVal strLocation As String) As Boolean


        Dim FilStreamOpen As FileInputStream = Nothing
        Dim ZpStream As ZipInputStream = Nothing
        Dim FilStreamOut As FileOutputStream = Nothing
        Try
            FilStreamOpen = New FileInputStream(strZipFileName)
            ZpStream = New ZipInputStream(FilStreamOpen)

            ' The upper bound 1024 gives a buffer of 1025 bytes.
            Dim btBuf(1024) As SByte

            ' 获取 zip 档数据流内的下一个 entry
            Dim entry As ZipEntry = ZpStream.getNextEntry()
            Do Until entry Is Nothing

                If entry.isDirectory Then
                    '若 entry 为目录
                    If Not IsInsideLocation(strLocation, strLocation + entry.getName()) Then
                        Throw New System.IO.IOException("Invalid entry path: " + entry.getName())
                    End If
                    If Not My.Computer.FileSystem.DirectoryExists(strLocation + entry.getName()) Then
                        My.Computer.FileSystem.CreateDirectory(strLocation + entry.getName())
                    End If
                Else
                    ' For example, strLocation "C:\out\" and entry "docs/a.txt" give
                    ' "C:/out/docs/a.txt", which GetFullPath normalises for the check.
                    Dim strEntryPath As String = strLocation.Replace("\", "/") + entry.getName()
                    If Not IsInsideLocation(strLocation, strEntryPath) Then
                        Throw New System.IO.IOException("Invalid entry path: " + entry.getName())
                    End If
                    ' The entry name is appended directly, so strLocation must end with its own
                    ' separator. The entry's folder is made when the archive holds no entry for it.
                    My.Computer.FileSystem.CreateDirectory(System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(strEntryPath)))
                    FilStreamOut = New FileOutputStream(strEntryPath)
                    Do
                        ' A result of -1 marks the end of the current entry, not of the archive.
                        ' getNextEntry then moves on to the next entry.
                        Dim nNumber As Integer = ZpStream.read(btBuf)
                        If (nNumber < 0) Then
                            Exit Do
                        End If
                        FilStreamOut.write(btBuf, 0, nNumber)
                    Loop
                    FilStreamOut.close()
                End If
                ' 获取 zip 档数据流内的下一个 entry
                entry = ZpStream.getNextEntry()
            Loop

            ZpStream.close()
            FilStreamOpen.close()
            ' Failures surface as exceptions.
            Return True
        Catch ex As Exception
            If FilStreamOut IsNot Nothing Then FilStreamOut.close()
            If ZpStream IsNot Nothing Then ZpStream.close()
            If FilStreamOpen IsNot Nothing Then FilStreamOpen.close()
            ' Callers receive a plain Exception that carries only the original message; the
            ' original exception type is lost.
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Resolves both paths to absolute form and tests, ignoring case, whether the path starts with
    ''' the base. For example, base "C:\out\" and path "C:\out\../x.txt" resolve to C:\x.txt, so the
    ''' result is False. An empty location falls back to the current directory, with a separator
    ''' appended.
    ''' </summary>
    Private Shared Function IsInsideLocation(ByVal strLocation As String, ByVal strPath As String) As Boolean
        Dim strBase As String
        If String.IsNullOrEmpty(strLocation) Then
            strBase = System.IO.Path.GetFullPath(".")
            If Not strBase.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()) Then
                strBase = strBase + System.IO.Path.DirectorySeparatorChar.ToString()
            End If
        Else
            strBase = System.IO.Path.GetFullPath(strLocation)
        End If
        Return System.IO.Path.GetFullPath(strPath).StartsWith(strBase, StringComparison.OrdinalIgnoreCase)
    End Function
#End Region
End Class
