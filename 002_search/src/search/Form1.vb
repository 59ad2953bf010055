' Fills the product table on load, then on each text change selects the first list item that
' starts with the typed text. When none does, it offers to open Form2 as a modal dialog owned by
' this form, and reloads the table only if that dialog returns OK.
Namespace Search
Public Class Form1

    Private Sub Form1_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Me.Таблица_товараTableAdapter.Fill(Me.База_данных9DataSet.таблица_товара)
    End Sub

    Private Sub TextBox1_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox1.TextChanged
        Dim Temp As String = TextBox1.Text
        If Temp <> String.Empty Then
            ' FindString is a case-insensitive prefix match returning the first hit, so typing
            ' "ab" selects an item beginning "Abc".
            Dim index As Integer = ListBox1.FindString(Temp)
            If index <> ListBox.NoMatches Then
                ListBox1.SelectedIndex = index

            Else
                If MsgBox("Товар відсутній в базі даних !" + vbLf + "Додати?", MsgBoxStyle.Information Or MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.YesNo, "Повідомлення") = MsgBoxResult.Yes Then
                    Dim Form As New Form2
                    If Form.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                        База_данных9DataSet.таблица_товара.Clear()
                        Таблица_товараTableAdapter.Fill(База_данных9DataSet.таблица_товара)
                    End If
                    Form.Dispose()
                End If
            End If
        End If
    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
End Class
End Namespace
