' Reads four settings from setup.ini in the current working directory when the form loads, then
' performs install steps in a fixed order and ends the process. It either copies the source folder
' to the configured destination or runs the configured setup program from that folder and waits
' for it to exit. If icons are enabled, it then copies artwork and runs a tool with an XML action
' file. The progress bar advances between these steps.
Imports System.IO

Public Class SelriLin
    Dim src As String
    Dim runProcess As Process
    Dim appPath As String = System.Environment.CurrentDirectory
    Dim isCopy, setupFile, destination, addIcon As String
    
    Private Sub SelriLin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Visible = True

        ' Each key defaults to an empty string, so a missing isCopy or addIcon never equals
        ' "TRUE": the setup program runs instead of the copy, and the icon step is skipped.
        isCopy = ReadIni(appPath & "\setup.ini", "setup", "isCopy", "")
        setupFile = ReadIni(appPath & "\setup.ini", "setup", "setupFile", "")
        destination = ReadIni(appPath & "\setup.ini", "setup", "destination", "")
        addIcon = ReadIni(appPath & "\setup.ini", "setup", "addIcon", "")


        pbar.Value = 20

        ' The comparison ignores case, so "true" and "True" both select the copy.
        If isCopy.ToUpper = "TRUE" Then
            copyPlugin()
        Else
            runProcess = Process.Start(appPath & "\source\" & setupFile)
            ' WaitForExit blocks here until the installer finishes, so the icon step always
            ' follows it.
            runProcess.WaitForExit()

        End If

        pbar.Value = 60

        If addIcon.ToUpper = "TRUE" Then
            FileIO.FileSystem.CopyDirectory(appPath & "\artwork\", "C:\fp\swdir\Content\Toolbar Artwork\", True)
            runProcess = Process.Start("C:\fp\swdir\XmlJustify.exe", "/actionfile:""" & appPath & "\xml\icon.xml""")
            runProcess.WaitForExit()
        End If

        pbar.Value = 100
        Environment.Exit(0)

    End Sub

    Private Sub copyPlugin()

        If Directory.Exists(destination) Then
            ' Deleting first removes files from an earlier copy that are absent from source; the
            ' overwrite flag then replaces files with the same name.
            FileIO.FileSystem.DeleteDirectory(destination, FileIO.DeleteDirectoryOption.DeleteAllContents)
        End If

        FileIO.FileSystem.CopyDirectory(appPath & "\source", destination, True)
    End Sub

End Class
