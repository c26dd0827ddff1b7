Imports System.IO

Public Class LoadSaveTests
    Implements IDisposable

    ' Each test's files have a name of their own: in a folder of their own for the dialogs, and
    ' where the jobs look for Name & ".txt" (backslashes resolved through MONO_IOMAP).
    Private ReadOnly Name As String = Path.GetFileNameWithoutExtension(Path.GetRandomFileName())
    ''' <summary>
    ''' Files chosen through dialogs go in this folder. It is named after Name, so its path differs
    ''' from test to test.
    ''' </summary>
    Private ReadOnly Folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Name)).FullName
    Private ReadOnly Placed As New List(Of String)

    ''' <summary>
    ''' Place creates the folder if needed and records the path of Name &amp; ".txt" inside it.
    ''' Dispose can then delete each such file, even one that lies next to the program rather than
    ''' under Folder.
    ''' </summary>
    Private Function Place(folder As String) As String
        Directory.CreateDirectory(folder)
        Placed.Add(Path.Combine(folder, Name & ".txt"))
        Return Placed.Last()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Folder, True)
        ' Only the recorded files are deleted; the folders that Place created stay.
        Placed.ForEach(AddressOf File.Delete)
    End Sub

    ''' <summary>
    ''' The file holds " a ", "b" and a trailing line break, and the list already holds "x". The
    ''' expected "x", "a", "b" shows that lines are appended rather than replacing the items, that
    ''' spaces are trimmed and that the trailing break adds no empty item.
    ''' </summary>
    <Theory>
    <InlineData("c:/powerdialer/bin")>
    <InlineData("c:/powerdialer/logs")>
    Public Sub LoadListBoxAndLoadListBoxLogAddTrimmedLinesFromTheirFolder(folder As String)
        File.WriteAllText(Place(folder), " a " & vbLf & "b" & vbLf)
        Dim list As New ListBox
        list.Items.Add("x")
        Assert.Empty(Run(Sub()
                             If folder.EndsWith("bin") Then LoadListBox(list, Name, ".txt") Else LoadListBoxLog(list, Name, ".txt")
                         End Sub))
        Assert.Equal({"x", "a", "b"}, list.Items.Cast(Of String)())
    End Sub

    ''' <summary>
    ''' The second call names a file that was never placed. Run returning no texts shows that no
    ''' message box opened. The combo keeps only the two trimmed lines from the first file.
    ''' </summary>
    <Fact>
    Public Sub LoadComboBoxReadsBinAndPassesOverAMissingFileSilently()
        File.WriteAllText(Place("c:/powerdialer/bin"), "Yes" & vbLf & " No" & vbLf)
        Dim combo As New ComboBox
        Assert.Empty(Run(Sub()
                             LoadComboBox(combo, Name, ".txt")
                             LoadComboBox(combo, Name & "-missing", ".txt")
                         End Sub))
        Assert.Equal({"Yes", "No"}, combo.Items.Cast(Of String)())
    End Sub

    ''' <summary>
    ''' The file starts as "old". The False call replaces it with a and b, and the True call appends
    ''' a and b again, giving four lines.
    ''' </summary>
    <Fact>
    Public Sub SaveListBoxReplacesThenAppendsNextToTheProgram()
        Dim file = Place(Application.StartupPath)
        IO.File.WriteAllText(file, "old" & vbLf)
        Dim list As New ListBox
        list.Items.AddRange({"a", "b"})
        Assert.Empty(Run(Sub()
                             SaveListBox(list, Name, ".txt", False)
                             SaveListBox(list, Name, ".txt", True)
                         End Sub))
        Assert.Equal({"a", "b", "a", "b"}, IO.File.ReadAllLines(file))
    End Sub

    ''' <summary>
    ''' The first call runs before the file exists: exactly one message box with "No File Found",
    ''' and the text stays "old". Once the file holds "new", a second call replaces the text rather
    ''' than adding to it.
    ''' </summary>
    <Fact>
    Public Sub LoadTextBoxReplacesTheTextOrReportsAMissingFile()
        Dim box As New TextBox With {.Text = "old"}
        Assert.Equal({"No File Found"}, Run(Sub() LoadTextBox(box, Name, ".txt")))
        Assert.Equal("old", box.Text)
        File.WriteAllText(Place(Application.StartupPath), "new")
        Assert.Empty(Run(Sub() LoadTextBox(box, Name, ".txt")))
        Assert.Equal("new", box.Text)
    End Sub

    ''' <summary>
    ''' The file starts as "old". The False call replaces it with "ab", and the True call appends
    ''' "ab" with no line break, giving "abab".
    ''' </summary>
    <Fact>
    Public Sub SaveTextBoxReplacesThenAppendsNextToTheProgram()
        Dim file = Place(Application.StartupPath)
        IO.File.WriteAllText(file, "old")
        Dim box As New TextBox With {.Text = "ab"}
        Assert.Empty(Run(Sub()
                             SaveTextBox(box, Name, ".txt", False)
                             SaveTextBox(box, Name, ".txt", True)
                         End Sub))
        Assert.Equal("abab", IO.File.ReadAllText(file))
    End Sub

    <Fact>
    Public Sub FileExistLooksNextToTheProgram()
        Assert.False(FileExist(Name, ".txt"))
        File.WriteAllText(Place(Application.StartupPath), "")
        Assert.True(FileExist(Name, ".txt"))
    End Sub

    ''' <summary>
    ''' FileName answers the save dialog by typing the full path under Folder, and the file gets one
    ''' item per line.
    ''' </summary>
    <Fact>
    Public Sub SFDSaveListBoxWritesAnItemALine()
        Dim file = Path.Combine(Folder, "list.txt")
        Dim list As New ListBox
        list.Items.AddRange({"a", "b"})
        Assert.Empty(Run(Sub() SFDSaveListBox(list, False), FileName(file)))
        Assert.Equal({"a", "b"}, IO.File.ReadAllLines(file))
    End Sub

    <Fact>
    Public Sub OFDLoadListBoxAddsTrimmedLines()
        Dim file = Path.Combine(Folder, "list.txt")
        IO.File.WriteAllText(file, " a " & vbLf & "b" & vbLf)
        Dim list As New ListBox
        list.Items.Add("x")
        Assert.Empty(Run(Sub() OFDLoadListBox(list), FileName(file)))
        Assert.Equal({"x", "a", "b"}, list.Items.Cast(Of String)())
    End Sub

    ''' <summary>
    ''' Unlike SaveTextBox, this save ends the text with a new line.
    ''' </summary>
    <Fact>
    Public Sub SFDSaveTextBoxWritesTheTextAndANewLine()
        Dim file = Path.Combine(Folder, "text.txt")
        Dim box As New TextBox With {.Text = "hello"}
        Assert.Empty(Run(Sub() SFDSaveTextBox(box, False), FileName(file)))
        Assert.Equal("hello" & vbNewLine, IO.File.ReadAllText(file))
    End Sub

    ''' <summary>
    ''' The box starts as "x", so "xhello" shows that the file's text is appended.
    ''' </summary>
    <Fact>
    Public Sub OFDLoadTextBoxAddsTheFileToTheText()
        Dim file = Path.Combine(Folder, "text.txt")
        IO.File.WriteAllText(file, "hello")
        Dim box As New TextBox With {.Text = "x"}
        Assert.Empty(Run(Sub() OFDLoadTextBox(box), FileName(file)))
        Assert.Equal("xhello", box.Text)
    End Sub

    ''' <summary>
    ''' The file holds only the plain text "hello".
    ''' </summary>
    <Fact>
    Public Sub SaveRTBWritesPlainText()
        Dim file = Path.Combine(Folder, "rich.txt")
        Dim rich As New RichTextBox With {.Text = "hello"}
        Assert.Empty(Run(Sub() SaveRTB(rich), FileName(file)))
        Assert.Equal("hello", IO.File.ReadAllText(file))
    End Sub

    <Fact>
    Public Sub GetFilePathPutsTheChosenPathInTheBox()
        Dim file = Path.Combine(Folder, "message.wav")
        IO.File.WriteAllText(file, "")
        Dim box As New TextBox
        Assert.Empty(Run(Sub() GetFilePath(box), FileName(file)))
        Assert.Equal(file, box.Text)
    End Sub

    ''' <summary>
    ''' Dialogs.Folder walks the dialog's tree down to Folder. Only a.txt matches "*.txt", and it is
    ''' added after "x" as a full path.
    ''' </summary>
    <Fact>
    Public Sub LoadFolderAddsTheFilesThatMatch()
        File.WriteAllText(Path.Combine(Folder, "a.txt"), "")
        File.WriteAllText(Path.Combine(Folder, "b.log"), "")
        Dim list As New ListBox
        list.Items.Add("x")
        Assert.Empty(Run(Sub() LoadFolder(list, "*.txt"), Dialogs.Folder(Folder)))
        Assert.Equal({"x", Path.Combine(Folder, "a.txt")}, list.Items.Cast(Of String)())
    End Sub

    ''' <summary>
    ''' The six items hold 555-0101 three times, plus abc and ABC. Case-sensitive, four stay and two
    ''' go; case-insensitive, ABC also goes, so three stay and three go. Each first occurrence stays
    ''' in order. One message box reports both counts, with a blank line between them.
    ''' </summary>
    <Theory>
    <InlineData(True, "555-0101|555-0102|abc|ABC")>
    <InlineData(False, "555-0101|555-0102|abc")>
    Public Sub RemoveDupesKeepsOneOfEachAndSaysHowManyWent(caseSensitive As Boolean, kept As String)
        Dim list As New ListBox
        list.Items.AddRange({"555-0101", "555-0102", "555-0101", "abc", "ABC", "555-0101"})
        Dim left = kept.Split("|"c)
        Assert.Equal({"Dupes Removed: " & 6 - left.Length & vbNewLine & vbNewLine & "Total List Count: " & left.Length},
                     Run(Sub() RemoveDupes(list, caseSensitive)))
        Assert.Equal(left, list.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub RemoveDupesScansPastTheTwoHundredFiftySixthItem()
        Dim list As New ListBox
        ' Items n001 to n300 are all distinct, and a second n300 is appended at index 300. The
        ' only duplicate lies past item 256, so a count of 1 shows the scan reaches it.
        list.Items.AddRange(Enumerable.Range(1, 300).Select(Function(n) "n" & n.ToString("000")).Append("n300").ToArray())
        Assert.Equal({"Dupes Removed: 1" & vbNewLine & vbNewLine & "Total List Count: 300"}, Run(Sub() RemoveDupes(list, True)))
    End Sub

    ''' <summary>
    ''' An empty list opens no message box at all.
    ''' </summary>
    <Fact>
    Public Sub RemoveDupesOfAnEmptyListShowsNoSummary()
        Assert.Empty(Run(Sub() RemoveDupes(New ListBox, True)))
    End Sub
End Class
