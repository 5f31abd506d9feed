Public Class ZipUtilityTests
    Inherits FormDriver

    <Fact>
    Public Sub CompressThenUncompressGivesTheSameBytes()
        Dim data(4999) As Byte
        Call New Random(1).NextBytes(data)
        File.WriteAllBytes("data.bin", data)

        Assert.True(ZipUtility.Compress({Folder & "data.bin"}, "data.zip"))
        Directory.CreateDirectory("out")
        Assert.True(ZipUtility.Uncompress("data.zip", "out/"))
        Assert.Equal(data, File.ReadAllBytes("out/data.bin"))
    End Sub

    <Fact>
    Public Sub UncompressRefusesAnEntryOutsideTheTarget()
        WriteDat("evil.zip", "../evil.txt", "x")
        Directory.CreateDirectory("out")

        Assert.ThrowsAny(Of Exception)(Function() ZipUtility.Uncompress("evil.zip", "out/"))
        Assert.False(File.Exists("evil.txt"))
    End Sub
End Class
