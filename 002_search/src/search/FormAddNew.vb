' Inserts a typed product name into the product table over OleDb and refreshes the owning search
' form's dataset. Empty names are rejected before any connection is opened.
Imports System.Data.OleDb

Namespace Search
Public Class FormAddNew

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAdd.Click

        If (TextBoxName.Text = "") Then
            MsgBox("Всі  обовязкові поля повинні бути заполнені", MsgBoxStyle.Exclamation, "Повідомлення")
            Return
        End If

        Using Con As New OleDbConnection()

            Con.ConnectionString = My.Settings.База_данных9ConnectionString
            Con.Open()

            Using cmd As OleDbCommand = Con.CreateCommand()

                cmd.CommandText = "INSERT INTO `таблица товара` (`Найменування товару`) VALUES (@t)"

                cmd.Parameters.AddWithValue("@t", TextBoxName.Text)
                cmd.ExecuteNonQuery()

            End Using
        End Using

        ' Requires the dialog to have a FormSearch owner, as ShowDialog(Me) in the search form
        ' provides.
        Dim FormSearch_ As FormSearch = Me.Owner
        FormSearch_.Таблица_товараTableAdapter.Fill(FormSearch_.База_данных9DataSet.таблица_товара)

        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClose.Click
        ' Returning OK makes the search form clear and refill its product table itself.
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
End Namespace
