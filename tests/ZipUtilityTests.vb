''' <summary>
''' Round-trips files through ZipUtility.Compress and Uncompress in FormDriver's temp folder. Random
''' bytes must come back unchanged, and a ../ entry must throw without writing outside the target.
''' An entry in a subfolder must get its folder created, and two same-named files must both survive.
''' </summary>
Public Class ZipUtilityTests
    Inherits FormDriver

    <Fact>
    Public Sub CompressThenUncompressGivesTheSameBytes()
        Dim data(4999) As Byte
        ' Seed 1 makes the 5000 bytes the same on every run.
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
    <Fact>
    Public Sub UncompressCreatesTheFolderOfAnEntry()
        WriteDat("sub.zip", "sub/a.txt", "x")
        Directory.CreateDirectory("out")

        Assert.True(ZipUtility.Uncompress("sub.zip", "out/"))
        Assert.Equal("x", File.ReadAllText("out/sub/a.txt"))
    End Sub

    <Fact>
    Public Sub CompressKeepsTwoFilesOfTheSameName()
        Directory.CreateDirectory("a")
        Directory.CreateDirectory("b")
        File.WriteAllText("a/x.txt", "first")
        File.WriteAllText("b/x.txt", "second")

        Assert.True(ZipUtility.Compress({Folder & "a/x.txt", Folder & "b/x.txt"}, "x.zip"))
        Directory.CreateDirectory("out")
        Assert.True(ZipUtility.Uncompress("x.zip", "out/"))
        Assert.Equal({"first", "second"}, Directory.GetFiles("out").Select(Function(f) File.ReadAllText(f)).OrderBy(Function(t) t))
    End Sub
End Class
