Imports System.Globalization
Imports System.Threading

''' <summary>FileVersion, the repository type, the INI password format, the log's shrink and the language choice.</summary>
Public Class UnitTests
    <Fact>
    Public Sub AShellHeaderGivesTheVersionAndAnyOtherMarkerNone()
        Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".SBX")
        Try
            ' With the first pair of bytes changed, the same header gives no version. A three-byte
            ' file with the original pair gives none either.
            IO.File.WriteAllBytes(file, New Byte() {&HFF, &HFF, &H3, &H1, &H10, &H2A})
            Assert.Equal("1.3B(2576)", New FileVersion(file, True).ToRealString())

            IO.File.WriteAllBytes(file, New Byte() {&H12, &H34, &H3, &H1, &H10, &H2A})
            Assert.False(New FileVersion(file, True).HasVersion)

            IO.File.WriteAllBytes(file, New Byte() {&HFF, &HFF, &H3})
            Assert.False(New FileVersion(file, True).HasVersion)
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub CompareToGoesPartByPartAndIsUnknownWithoutAVersion()
        Dim v As FileVersion = FileVersion.FromString("a.dll", "1.2.3.4", False)
        Assert.Equal(FileVersion.CompareToResult.Newer, v.CompareTo(FileVersion.FromString("a.dll", "1.2.2.9", False)))
        Assert.Equal(FileVersion.CompareToResult.Older, v.CompareTo(FileVersion.FromString("a.dll", "1.10.0.0", False)))
        Assert.Equal(FileVersion.CompareToResult.Equal, v.CompareTo(FileVersion.FromString("a.dll", "1.2.3.4", False)))
        ' A three-part string has no version, and comparing against it gives Unknown rather than
        ' filling the missing part with zero.
        Dim threeParts As FileVersion = FileVersion.FromString("a.dll", "1.2.3", False)
        Assert.False(threeParts.HasVersion)
        Assert.Equal(FileVersion.CompareToResult.Unknown, v.CompareTo(threeParts))
    End Sub

    <Fact>
    Public Sub AnHttpsBaseUrlIsAnHttpRepository()
        Engine.BaseUrl = "https://repo.example/"
        Assert.Equal(Engine.RepositoryTypeEnum.HTTP, Engine.RepositoryType)
    End Sub

    <Fact>
    Public Sub PasswordsRoundTripAndBadTextDecodesToNothing()
        Assert.Equal("s3cret pass~", Engine.Decode(Engine.Encode("s3cret pass~")))
        ' Text that Decode cannot read gives an empty string instead of throwing.
        Assert.Equal("", Engine.Decode("12x456"))
    End Sub

    <Fact>
    Public Sub LogShrinksAFileOver40KbToItsLast20Kb()
        Dim file As String = Path.GetTempFileName()
        Try
            IO.File.WriteAllText(file, New String("x"c, 41000))
            Log.AddEntry(file, "kept")
            ' At 41000 characters the file is expected to stay whole and just grow by the new
            ' entry.
            Assert.True(New FileInfo(file).Length > 41000)

            ' The y's are the first 20000 of 42000 characters, all outside the last 20 KB, so none
            ' may survive. The shrink header must come first, the new entry last, and the total
            ' must stay under 21000.
            IO.File.WriteAllText(file, New String("y"c, 20000) & New String("x"c, 22000))
            Log.AddEntry(file, "shrunk")
            Dim text As String = IO.File.ReadAllText(file)
            Assert.StartsWith("---------------------- LOG SHRINK @ ", text)
            Assert.DoesNotContain("y", text)
            Assert.EndsWith("] shrunk" & Environment.NewLine, text)
            Assert.True(text.Length < 21000)
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub PortugueseIsChosenForPtPtAndPtBrOnly()
        ' Language.Init reads the thread's culture, so the original culture is restored in
        ' Finally. Otherwise the change would carry into later tests on this thread.
        Dim culture As CultureInfo = Thread.CurrentThread.CurrentCulture
        Try
            For Each name As String In {"pt-PT", "pt-BR"}
                Thread.CurrentThread.CurrentCulture = New CultureInfo(name)
                Language.Init()
                Assert.IsType(Of Language_Portuguese)(Language.Current)
            Next
            ' Any other culture, here French, falls back to English.
            Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
            Language.Init()
            Assert.IsType(Of Language_English)(Language.Current)
        Finally
            Thread.CurrentThread.CurrentCulture = culture
        End Try
        ' Each %n is replaced by the nth argument wherever it sits, so the template's order
        ' decides the result, not the order of the arguments.
        Assert.Equal("(b) a", Language.SetArgs("(%2) %1", "a", "b"))
    End Sub
End Class
