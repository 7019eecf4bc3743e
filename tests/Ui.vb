Imports System.Reflection

' Drives a shown Form1 as a user does: clicks a button and answers the dialogs it opens.
Module Ui

    Function Find(ByVal form As Form, ByVal name As String) As Control
        Return form.Controls.Find(name, True)(0)
    End Function

    ''' <summary>
    ''' Clicks the named button. Each message box that opens is read and confirmed; a file dialog
    ''' gets file typed into its file name box, then is confirmed, or cancelled when confirm is False.
    ''' Returns what the message boxes said.
    ''' </summary>
    Function Click(ByVal form As Form, ByVal name As String, Optional ByVal file As String = Nothing, Optional ByVal confirm As Boolean = True) As List(Of String)
        Dim said As New List(Of String)
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                For Each dialog As Form In Application.OpenForms
                    If dialog Is form OrElse Not dialog.Visible Then Continue For
                    Dim text = dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                    If text IsNot Nothing Then
                        said.Add(text.GetValue(dialog))
                    Else
                        Dim box = dialog.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                        box.Text = file
                    End If
                    dialog.Controls.OfType(Of Button).First(Function(b) If(confirm, b.Text <> "Cancel", b.Text = "Cancel")).PerformClick()
                    Exit For
                Next
            End Sub
        timer.Start()
        CType(Find(form, name), Button).PerformClick()
        timer.Stop()
        Return said
    End Function

End Module
