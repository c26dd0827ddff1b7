''' <summary>
''' One form, built in code, whose buttons call the library as a program does: a list to open,
''' clear of duplicates and save, and a value kept in an INI file next to the program.
''' </summary>
Module Example

    ReadOnly IniFile As String = Application.StartupPath & "\example.ini"

    Sub Main()
        Dim list As New ListBox With {.Dock = DockStyle.Fill}
        Dim value As New TextBox With {.Dock = DockStyle.Top}
        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True}
        AddButton(buttons, "Open list", Sub() OFDLoadListBox(list))
        AddButton(buttons, "Remove duplicates", Sub() RemoveDupes(list, False))
        AddButton(buttons, "Save list", Sub() SFDSaveListBox(list, False))
        AddButton(buttons, "Save value", Sub() WriteINI("Example", "Value", value.Text, IniFile))
        AddButton(buttons, "Load value", Sub() If CheckIni(IniFile) Then value.Text = ReadINI("Example", "Value", IniFile))
        Dim form As New Form With {.Text = "movesoftware example", .Width = 480, .Height = 360}
        form.Controls.AddRange({list, value, buttons})
        Application.Run(form)
    End Sub

    Sub AddButton(panel As FlowLayoutPanel, text As String, click As Action)
        Dim button As New Button With {.Text = text, .AutoSize = True}
        AddHandler button.Click, Sub() click()
        panel.Controls.Add(button)
    End Sub
End Module
