' Moves the contents of WinForms list, combo and text boxes to and from text files, one item per
' line. The files sit in fixed folders under c:\powerdialer, in the executable's startup folder,
' or at a path picked in a file dialog. Loaders add trimmed lines after a control's existing
' contents, and savers overwrite or append as the caller asks. Most routines catch any exception
' and show it in a message box, while LoadComboBox drops it silently. RemoveDupes sorts a list box
' and strips adjacent repeats, and GetFilePath and LoadFolder put dialog-chosen paths into
' controls.
Option Explicit On
Imports System.IO

Module modLoadSave

    ''' <summary>
    ''' Reads c:\powerdialer\bin\ plus FileName plus FileType, so FileType must carry its own dot:
    ''' ("list", ".dat") opens c:\powerdialer\bin\list.dat. Items are added after any already
    ''' present, so loading twice doubles the list.
    ''' </summary>
    Public Sub LoadListBox(ByVal Listbox As ListBox, ByVal FileName As String, ByVal FileType As String)
        Try
            Dim FilePath As String = "c:\powerdialer\bin"
            Dim objReader As System.IO.StreamReader
            objReader = My.Computer.FileSystem.OpenTextFileReader(FilePath & "\" & FileName & FileType)
            ' Peek returns -1 only at end of stream, so every line is read, and a blank line
            ' becomes an empty item after Trim.
            Do While objReader.Peek() > -1
                Listbox.Items.Add(Trim(objReader.ReadLine()))
            Loop
            objReader.Close()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Load Error")
        End Try
    End Sub

    ''' <summary>
    ''' Same as LoadListBox except it reads from c:\powerdialer\logs.
    ''' </summary>
    Public Sub LoadListBoxLog(ByVal Listbox As ListBox, ByVal FileName As String, ByVal FileType As String)
        Try
            Dim FilePath As String = "c:\powerdialer\logs"
            Dim objReader As System.IO.StreamReader
            objReader = My.Computer.FileSystem.OpenTextFileReader(FilePath & "\" & FileName & FileType)
            Do While objReader.Peek() > -1
                Listbox.Items.Add(Trim(objReader.ReadLine()))
            Loop
            objReader.Close()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Load Error")
        End Try
    End Sub

    ' The "Save" is handled by the IO Namespace
    Public Sub SaveListBox(ByVal Listbox As ListBox, ByVal FileName As String, ByVal FileType As String, ByVal AppendTo As Boolean)
        Try
            ' Saves beside the executable rather than in c:\powerdialer\bin, so LoadListBox reads
            ' the result back only when the program runs from that folder. AppendTo True adds to
            ' an existing file, while False replaces it, and the file is created if absent.
            Dim FilePath As String = System.Windows.Forms.Application.StartupPath
            Dim objOutput As System.IO.StreamWriter
            Dim index As Integer
            Dim temp As String
            objOutput = My.Computer.FileSystem.OpenTextFileWriter(FilePath & "\" & FileName & FileType, AppendTo)
            For index = 0 To Listbox.Items.Count - 1

                ' Convert List Box Items to Strings
                temp = Listbox.Items(index)
                objOutput.WriteLine(temp)             ' Write strings as lines to file
            Next
            objOutput.Close()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Save Error")
        End Try
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Saves and Load will always be handled by the System.IO Namespace
    ' Loads a save by the FileName.
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub LoadTextBox(ByVal TextBox As TextBox, ByVal FileName As String, ByVal FileType As String)
        Try
            ' Path is StartupPath\FileName+FileType; a missing file shows a message and returns
            ' with the box untouched.
            Dim TargetFile As String = System.Windows.Forms.Application.StartupPath & "\" & FileName & FileType
            If Not File.Exists(TargetFile) Then
                MsgBox("No File Found", MsgBoxStyle.Exclamation, "Load Error")
                Exit Sub
            End If
            Dim FileData As String
            FileData = File.ReadAllText(TargetFile)
            ' ReadAllText replaces the whole Text instead of appending, unlike the list loaders.
            TextBox.Text = FileData
            FileSystem.FileClose()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Load Error")
        End Try
    End Sub


    ' Loads Combobox With data from a flat file ".dat". This file is used for boxes with a simple
    ' yes/no type of list.



    Public Sub LoadComboBox(ByVal Combobox As ComboBox, ByVal FileName As String, ByVal FileType As String)
        ' Reads from the same c:\powerdialer\bin folder as LoadListBox, but the Catch is empty, so
        ' a missing or unreadable file leaves the box as it was and shows nothing.
        Try
            Dim FilePath As String = "c:\powerdialer\bin"
            Dim objReader As System.IO.StreamReader
            objReader = My.Computer.FileSystem.OpenTextFileReader(FilePath & "\" & FileName & FileType)
            Do While objReader.Peek() > -1
                Combobox.Items.Add(Trim(objReader.ReadLine()))

            Loop
            objReader.Close()
        Catch ex As Exception

        End Try
    End Sub

    ' Saves a textbox. This is handled by the System.IO Namespace. We pass the Textbox,
    ' Location as a String and a boolean value to see if we want to append to an existing 
    ' save.

    Public Sub SaveTextBox(ByVal TextBox As TextBox, ByVal FileName As String, ByVal FileType As String, ByVal Append As Boolean)
        ' Text is captured before the Try; WriteAllText creates the file if needed and, with
        ' Append False, overwrites it.
        Dim Message As String = TextBox.Text
        Dim FilePath As String
        Try
            FilePath = System.Windows.Forms.Application.StartupPath & "\" & FileName & FileType
            My.Computer.FileSystem.WriteAllText(FilePath, Message, Append)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Save Error")
        End Try
    End Sub

    Public Sub SaveRTB(ByVal RTB As RichTextBox) ' This only Saves As Text and Must be Loaded in the ReadOnly System.
        Dim SFD As New SaveFileDialog ' For the RichTextBox. This so no codes accidently get executed. LOL.
        Try
            SFD.Title = "Save RichText."
            SFD.Filter = "Text File | *.txt"
            ' Nothing is written unless the user confirms the dialog; Cancel leaves no file.
            If SFD.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dim FilePath As String = SFD.FileName
                RTB.SaveFile(FilePath, RichTextBoxStreamType.PlainText)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Save Error")
        End Try
    End Sub

    Public Sub SFDSaveTextBox(ByVal Textbox As TextBox, ByVal AppendTo As Boolean)
        Dim SFD As New SaveFileDialog
        Dim Message As String = Textbox.Text
        Try
            SFD.Title = "Save Text File"
            SFD.Filter = "Text File | *.txt"
            If SFD.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim writer As New StreamWriter(SFD.FileName, AppendTo)
                writer.Write(Message)
                ' The trailing newline keeps successive appended saves on separate lines.
                writer.Write(vbNewLine)
                writer.Flush()
                writer.Close()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Save Error")
        End Try
    End Sub

    Public Sub OFDLoadTextBox(ByVal Textbox As TextBox)
        Dim ofd As New OpenFileDialog
        Dim TF As StreamReader
        Try
            ofd.Title = "Load Text File"
            ofd.Filter = "Text Files | *.txt"
            If ofd.ShowDialog = Windows.Forms.DialogResult.OK Then
                TF = My.Computer.FileSystem.OpenTextFileReader(ofd.FileName)
                ' ReadToEnd consumes the rest of the stream on the first pass, so the loop body
                ' runs at most once, and the text is added after whatever the box already holds.
                Do Until TF.EndOfStream
                    Textbox.Text &= TF.ReadToEnd
                Loop
                TF.Close()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Load Error")
        End Try
    End Sub

    Public Sub SFDSaveListBox(ByVal Listbox As ListBox, ByVal AppendTo As Boolean)
        Dim SFD As New SaveFileDialog
        Try
            SFD.Title = "Save List"
            SFD.Filter = "Text File | *.txt"
            If SFD.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim writer As New StreamWriter(SFD.FileName, AppendTo)
                Dim x As Integer
                For x = 0 To Listbox.Items.Count - 1
                    ' Each item goes through WriteLine(Object), which writes its ToString form.
                    writer.WriteLine(Listbox.Items(x))
                Next
                writer.Close()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Save Error")
        End Try
    End Sub

    Public Sub OFDLoadListBox(ByVal Listbox As ListBox)
        Dim ofd As New OpenFileDialog
        Dim lf As StreamReader
        Try
            ofd.Title = "Load List"
            ofd.Filter = "Text Files | *.txt"
            If ofd.ShowDialog = Windows.Forms.DialogResult.OK Then
                lf = My.Computer.FileSystem.OpenTextFileReader(ofd.FileName)
                ' Same line-by-line, trimmed read as LoadListBox, from the file the user picks.
                Do While lf.Peek() > -1
                    Listbox.Items.Add(Trim(lf.ReadLine))
                Loop
                lf.Close()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Load Error")
        End Try
    End Sub

    Public Function FileExist(ByVal FileName As String, ByVal FileType As String) As Boolean
        Try
            ' Checks StartupPath\FileName+FileType, the folder the save routines use, and treats
            ' any exception as not found.
            Dim FilePath As String = System.Windows.Forms.Application.StartupPath & "\" & FileName & FileType
            If System.IO.File.Exists(FilePath) = True Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Sub RemoveDupes(ByVal listbox As ListBox, ByVal IsCaseSensitive As Boolean)
        ' An empty list beeps and returns without a summary message.
        If listbox.Items.Count = 0 Then
            Beep()
            Exit Sub
        End If
        ' Sorting puts equal items next to each other, so comparing each item only with its
        ' neighbour finds every repeat.
        If Not listbox.Sorted Then listbox.Sorted = True

        ' The scan ends here in practice: once i reaches the last item, reading Items(j) is out of
        ' range and the error jumps to RemEnd; any other error goes there too.
        On Error GoTo RemEnd

        Dim i As Integer = 0
        Dim j As Integer = 1
        Dim curr, nextt, DupesFound, LT As String

        ' Original count, stored as a String and converted back with CDbl for the summary.
        LT = listbox.Items.Count

        Do

            curr = listbox.Items(i)
            nextt = listbox.Items(j)

            If IsCaseSensitive = True Then

                ' On a match j stays put, so the item that slides into position j is compared with
                ' the same curr next; otherwise both indexes move on by one.
                If curr = nextt Then
                    listbox.Items.RemoveAt(j)
                Else
                    i = i + 1
                    j = i + 1
                End If

            ElseIf IsCaseSensitive = False Then

                ' LCase makes "Apple" and "apple" count as equal.
                If LCase(curr) = LCase(nextt) Then
                    listbox.Items.RemoveAt(j)
                Else
                    i = i + 1
                    j = i + 1
                End If
            End If
            listbox.Refresh()
        Loop Until i = listbox.Items.Count

RemEnd:
        ' Worked example: sorted a, a, b first removes index 1. It then compares a with b, moves i
        ' to 1 and faults on Items(2), and 3 - 2 gives 1 removed.
        DupesFound = CDbl(LT) - listbox.Items.Count
        ' Turning Sorted off stops automatic sorting of later additions; the items keep their
        ' current sorted order.
        listbox.Sorted = False
        MsgBox("Dupes Removed: " & DupesFound & vbNewLine & vbNewLine & _
               "Total List Count: " & listbox.Items.Count, _
                MsgBoxStyle.Information, "Removed Duplicates.")

    End Sub

    Public Sub GetFilePath(ByVal TextBox As TextBox)
        Dim OFD As New OpenFileDialog
        Try
            OFD.Title = "Get File Path"
            OFD.Filter = "File | *.*"
            OFD.FileName = ""
            OFD.InitialDirectory = "c:\powerdialer\messages\"
            OFD.Multiselect = False
            If OFD.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' GetFullPath returns the absolute form of the chosen file's path, which becomes
                ' the box's Text.
                Dim FilePath As String = IO.Path.GetFullPath(OFD.FileName)
                TextBox.Text = FilePath
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Load Error")
        End Try

    End Sub

    Public Sub LoadFolder(ByVal Listbox As ListBox, ByVal FileType As String)
        Dim FBD As New FolderBrowserDialog
        Try
            FBD.Description = "Select Folder to Load Contents"
            FBD.SelectedPath = "c:\"
            FBD.RootFolder = Environment.SpecialFolder.MyComputer
            If FBD.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim Folder As System.IO.DirectoryInfo
                Folder = New IO.DirectoryInfo(FBD.SelectedPath)
                ' FileType is a search pattern such as "*.txt", and GetFiles looks only in the
                ' chosen folder, not its subfolders; full paths are appended to the list.
                Dim files As IO.FileInfo() = Folder.GetFiles(FileType)
                For Each File As IO.FileInfo In files
                    Listbox.Items.Add(File.FullName)
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Save Error")
        End Try
    End Sub

End Module
