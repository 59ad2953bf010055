' Adds a product name to the database table through a direct OleDb insert, then refills the owning
' Form1's dataset. A second button closes the dialog reporting OK.
Namespace Search
Public Class Form2

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        If TextBox1.Text = [String].Empty Then

            MsgBox("Всі  обовязкові поля повинні бути заполнені", MsgBoxStyle.Exclamation, "Повідомлення")
        Else
            Using Connection As New OleDb.OleDbConnection
                Connection.ConnectionString = My.Settings.База_данных9ConnectionString
                Connection.Open()
                Using Command As OleDb.OleDbCommand = Connection.CreateCommand()
                    Command.CommandText = "INSERT INTO `таблица товара` (`Найменування товару`) VALUES (@t)"
                    Command.Parameters.AddWithValue("@t", TextBox1.Text)
                    Command.ExecuteNonQuery()
                End Using
            End Using
            ' Requires being shown with a Form1 owner, as Form1 does, so the refill reaches that
            ' form's dataset.
            Dim Form As Form1 = DirectCast(Owner, Form1)
            Form.Таблица_товараTableAdapter.Fill(Form.База_данных9DataSet.таблица_товара)
            Me.Close()
        End If
    End Sub

    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        ' Returning OK is what makes Form1 clear and reload its table after ShowDialog.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
End Namespace
