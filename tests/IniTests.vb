Imports System.IO

''' <summary>
''' Each test gets its own random folder under the temp path, so INI files from different tests
''' never meet, and Dispose deletes that folder with everything in it.
''' </summary>
Public Class IniTests
    Implements IDisposable

    Private ReadOnly Folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    ' The path as a Windows program passes it, with a backslash.
    Private ReadOnly IniFile As String = Folder & "\settings.ini"

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Folder, True)
    End Sub

    ''' <summary>
    ''' The fourth write rewrites Dialer/Port, so it reads back as COM4. Speed in the same section
    ''' and Port in the Log section keep their values. The empty list from Run shows that no message
    ''' box opened.
    ''' </summary>
    <Fact>
    Public Sub WriteINIKeepsEachKeyOfEachSectionAndReplacesARewrittenOne()
        Dim values As New List(Of Object)
        Assert.Empty(Run(Sub()
                             WriteINI("Dialer", "Port", "COM3", IniFile)
                             WriteINI("Dialer", "Speed", "9600", IniFile)
                             WriteINI("Log", "Port", "on", IniFile)
                             WriteINI("Dialer", "Port", "COM4", IniFile)
                             values.AddRange({ReadINI("Dialer", "Port", IniFile), ReadINI("Dialer", "Speed", IniFile), ReadINI("Log", "Port", IniFile)})
                         End Sub))
        Assert.Equal({"COM4", "9600", "on"}, values)
    End Sub

    ''' <summary>
    ''' The first read runs before anything is written, so it covers a missing file. The other two
    ''' reads run after one write, so they cover a missing key and a missing section. All three give
    ''' an empty string.
    ''' </summary>
    <Fact>
    Public Sub ReadINIGivesEmptyForAMissingFileSectionOrKey()
        Dim values As New List(Of Object)
        Assert.Empty(Run(Sub()
                             values.Add(ReadINI("Dialer", "Port", IniFile))
                             WriteINI("Dialer", "Port", "COM3", IniFile)
                             values.AddRange({ReadINI("Dialer", "Speed", IniFile), ReadINI("Log", "Port", IniFile)})
                         End Sub))
        Assert.Equal({"", "", ""}, values)
    End Sub

    <Fact>
    Public Sub CheckIniIsTrueOnceTheFileIsWritten()
        ' This check runs when the folder exists but the INI file inside it does not.
        Assert.False(CheckIni(IniFile))
        Assert.Empty(Run(Sub() WriteINI("Dialer", "Port", "COM3", IniFile)))
        Assert.True(CheckIni(IniFile))
    End Sub
End Class
