Imports System.IO
Imports WindowsApplication1
Imports Xunit

''' <summary>
''' Each test builds its own package folder, runs the built helper as a separate process, and then
''' checks the files and exit code that the helper leaves behind.
''' </summary>
Public Class HelperTests

    ' A package folder holding source\a.txt and source\sub\b.txt.
    Private Function NewPackage() As String
        ' A random name under the temp folder gives each test a fresh package, so no test sees
        ' files that another test left behind.
        Dim package As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        ' Creating source\sub also creates source, so the two files below have folders to go into.
        Directory.CreateDirectory(Path.Combine(package, "source", "sub"))
        File.WriteAllText(Path.Combine(package, "source", "a.txt"), "a")
        File.WriteAllText(Path.Combine(package, "source", "sub", "b.txt"), "b")
        Return package
    End Function

    ' Starts the built helper from the package folder, as a user does, and gives its exit code.
    Private Function RunHelper(ByVal package As String) As Integer
        Dim helperExe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "WindowsApplication1.exe")
        ' The executable path is quoted so that the argument still holds together if the path
        ' contains spaces.
        Dim info As New ProcessStartInfo("mono", """" & helperExe & """")
        ' Relative paths such as setup.ini and source resolve against this working directory.
        info.WorkingDirectory = package
        info.UseShellExecute = False
        Using helper As Process = Process.Start(info)
            ' The helper gets up to 60000 ms to exit. ExitCode can only be read once the process
            ' has exited, so the assert has to come first.
            Assert.True(helper.WaitForExit(60000), "the helper did not exit")
            Return helper.ExitCode
        End Using
    End Function

    <Fact>
    Public Sub CopyModeEmptiesTheDestinationAndCopiesSource()
        Dim package As String = NewPackage()
        Dim destination As String = Path.Combine(package, "dest")
        Directory.CreateDirectory(destination)
        ' This file only exists beforehand, so its absence afterwards shows the destination was
        ' emptied.
        File.WriteAllText(Path.Combine(destination, "old.txt"), "old")
        writeIni(Path.Combine(package, "setup.ini"), "setup", "isCopy", "true")
        writeIni(Path.Combine(package, "setup.ini"), "setup", "destination", destination)

        Assert.Equal(0, RunHelper(package))

        Assert.False(File.Exists(Path.Combine(destination, "old.txt")))
        Assert.True(File.Exists(Path.Combine(destination, "a.txt")))
        Assert.True(File.Exists(Path.Combine(destination, "sub", "b.txt")))
    End Sub

    <Fact>
    Public Sub SetupModeWaitsForTheSetupProgram()
        Dim package As String = NewPackage()
        Dim script As String = Path.Combine(package, "source", "setup.sh")
        ' The script sleeps 2 seconds before creating mark, so mark only exists at the check below
        ' if the helper waited for the script to finish.
        File.WriteAllText(script, "#!/bin/sh" & vbLf & "sleep 2" & vbLf & "touch mark" & vbLf)
        ' Without the execute bit, the script could not be started directly as a program.
        Process.Start("chmod", "+x """ & script & """").WaitForExit()
        writeIni(Path.Combine(package, "setup.ini"), "setup", "setupFile", "setup.sh")

        Assert.Equal(0, RunHelper(package))

        Assert.True(File.Exists(Path.Combine(package, "mark")))
    End Sub

    <Fact>
    Public Sub ReadIniGivesTheDefaultWhenMissingAndCutsLongValues()
        Dim ini As String = Path.Combine(NewPackage(), "setup.ini")
        writeIni(ini, "setup", "long", New String("x"c, 1500))

        Assert.Equal("none", ReadIni(ini, "setup", "missing", "none"))
        ' A missing ini file gives the default, just as a missing key does.
        Assert.Equal("none", ReadIni(ini & ".missing", "setup", "long", "none"))
        ' 1500 characters are written, but only the first 1023 are expected back.
        Assert.Equal(New String("x"c, 1023), ReadIni(ini, "setup", "long", "none"))
    End Sub

    <Fact>
    Public Sub AddIconCopiesArtworkAndRunsTheHostTool()
        Dim package As String = NewPackage()
        Directory.CreateDirectory(Path.Combine(package, "artwork"))
        File.WriteAllText(Path.Combine(package, "artwork", "one.bmp"), "1")
        File.WriteAllText(Path.Combine(package, "artwork", "two.bmp"), "2")
        ' Upper case TRUE here, together with lower case true in the copy test, covers both
        ' spellings.
        writeIni(Path.Combine(package, "setup.ini"), "setup", "isCopy", "TRUE")
        writeIni(Path.Combine(package, "setup.ini"), "setup", "destination", Path.Combine(package, "dest"))
        writeIni(Path.Combine(package, "setup.ini"), "setup", "addIcon", "TRUE")

        Assert.Equal(0, RunHelper(package))

        ' Mono keeps the drive letter of C:\fp\swdir as a folder in the current directory.
        Dim artwork As String = Path.Combine(package, "C:", "fp", "swdir", "Content", "Toolbar Artwork")
        Assert.True(File.Exists(Path.Combine(artwork, "one.bmp")))
        Assert.True(File.Exists(Path.Combine(artwork, "two.bmp")))
        Assert.Contains(package & "\xml\icon.xml", File.ReadAllText(Path.Combine(package, "XmlJustify.log")))
    End Sub

End Class
