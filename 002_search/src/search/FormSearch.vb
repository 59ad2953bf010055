' Loads the product table into a list box and autocompletes the search box from it. Each edit
' selects the first item starting with the typed text and highlights the completed tail. When
' nothing matches, it offers to add the text as a new product through FormAddNew. Closing always
' asks for confirmation.
Namespace Search
Public Class FormSearch

    ''' <summary>
    ''' Caret position after the previous edit. Completion is skipped when the caret has not moved,
    ''' as after Backspace removes the highlighted tail.
    ''' </summary>
    Private SavedSelectionStart As Integer

    Private Sub FormSearch_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Таблица_товараTableAdapter.Fill(Me.База_данных9DataSet.таблица_товара)

        SavedSelectionStart = 0

    End Sub


    Private Sub TextBoxSearch_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxSearchWord.TextChanged
        Me.SuspendLayout()

        Dim TextBoxSearchWordText As String = TextBoxSearchWord.Text

        If TextBoxSearchWordText = String.Empty Then
            ListBoxDataBase.ClearSelected()
        Else
            ' FindString returns the first item that begins with the text, ignoring case, or
            ' NoMatches.
            Dim IndexString = ListBoxDataBase.FindString(TextBoxSearchWordText)

            If IndexString = ListBox.NoMatches Then
                If MsgBox("Товар відсутній в базі даних !" & vbLf & "Додати?", _
                          MsgBoxStyle.YesNo + MsgBoxStyle.Information + MsgBoxStyle.DefaultButton2, "Повідомлення") = MsgBoxResult.Yes Then
                    Dim FormAddNew_ As New FormAddNew()
                    FormAddNew_.TextBoxName.Text = TextBoxSearchWord.Text
                    FormAddNew_.TextBoxName.SelectionStart = FormAddNew_.TextBoxName.Text.Length

                    If FormAddNew_.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                        Me.База_данных9DataSet.таблица_товара.Clear()
                        Таблица_товараTableAdapter.Fill(Me.База_данных9DataSet.таблица_товара)
                    End If
                    FormAddNew_.Dispose()
                End If
                ListBoxDataBase.ClearSelected()
            Else
                ' Example: item "abcd" exists and "a" has already completed with the caret saved
                ' at 1. Typing "b" moves the caret to 2, so the text becomes "abcd" with "cd"
                ' selected (start 2, length 2).
                If SavedSelectionStart <> TextBoxSearchWord.SelectionStart Then
                    ListBoxDataBase.SelectedIndex = IndexString
                    TextBoxSearchWord.Text = ListBoxDataBase.GetItemText(ListBoxDataBase.SelectedItem)
                    TextBoxSearchWord.SelectionStart = TextBoxSearchWordText.Length
                    TextBoxSearchWord.SelectionLength = TextBoxSearchWord.Text.Length - TextBoxSearchWordText.Length
                End If
            End If
        End If

        SavedSelectionStart = TextBoxSearchWord.SelectionStart
        Me.ResumeLayout(False)
    End Sub

    Private Sub ButtonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClose.Click
        Me.Close()
    End Sub

    Private Sub FormSearch_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        ' Runs on every close, including ButtonClose. Answering No cancels it.
        Dim CloseMsg = MsgBox("Вийти ?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "Вихід")

        If CloseMsg = MsgBoxResult.No Then
            e.Cancel = True
        End If

    End Sub

End Class
End Namespace
