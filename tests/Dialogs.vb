Imports System.Reflection

' Mono's Windows Forms is used from one thread at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Answers the dialogs that a job opens, as a user would: a timer finds them in Application.OpenForms.
''' </summary>
Friend Module Dialogs

    ''' <summary>Runs job; each dialog it opens gets the next of answers, and each message box is
    ''' closed. Returns the texts of the message boxes.</summary>
    Function Run(job As Action, ParamArray answers As Action(Of Form)()) As List(Of String)
        Dim messages As New List(Of String), seen As New List(Of Form), answered As Integer = 0
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                For Each dialog As Form In Application.OpenForms
                    If seen.Contains(dialog) OrElse Not dialog.Visible Then Continue For
                    seen.Add(dialog)
                    If dialog.GetType().Name = "MessageBoxForm" Then
                        messages.Add(dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog))
                        dialog.Close()
                    Else
                        answered += 1
                        answers(answered - 1)(dialog)
                    End If
                    Exit For
                Next
            End Sub
        timer.Start()
        Try
            job()
        Finally
            timer.Dispose()
        End Try
        Return messages
    End Function

    ''' <summary>Types path into a file dialog and accepts it.</summary>
    Function FileName(path As String) As Action(Of Form)
        Return Sub(dialog)
                   dialog.ActiveControl.Text = path
                   dialog.AcceptButton.PerformClick()
               End Sub
    End Function

    ''' <summary>Selects the folder at path in a folder dialog, below "My Computer" and the disk, and accepts it.</summary>
    Function Folder(path As String) As Action(Of Form)
        Return Sub(dialog)
                   Dim tree As TreeView = dialog.Controls.OfType(Of TreeView)().Single()
                   Dim node As TreeNode = tree.Nodes(0)
                   node.Expand()
                   node = node.Nodes(0)
                   For Each name In path.Split({"/"c}, StringSplitOptions.RemoveEmptyEntries)
                       node.Expand()
                       node = node.Nodes.Cast(Of TreeNode)().Single(Function(child) child.Text = name)
                   Next
                   tree.SelectedNode = node
                   dialog.AcceptButton.PerformClick()
               End Sub
    End Function
End Module
