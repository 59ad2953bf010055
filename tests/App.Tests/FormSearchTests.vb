''' <summary>
''' FormSearch and FormAddNew on a database made from the shipped schema.
''' </summary>
Public Class FormSearchTests
    Implements IDisposable

    ''' <summary>
    ''' The constructor rebuilds this file for every test, because xunit creates a new instance of
    ''' the class for each one.
    ''' </summary>
    Private ReadOnly DataFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "База данных9.db")
    Private ReadOnly Dialogs As New DialogAnswers()
    Private ReadOnly Form As FormSearch

    Public Sub New()
        ' Deleting a file that does not exist does not throw, so this also works on the first run.
        File.Delete(DataFile)
        Execute(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "База данных9.sql")))
        ' The test expects абрикос ahead of Ананас, which means the list sorts without regard to
        ' case.
        Execute("INSERT INTO `таблица товара` VALUES (@p0), (@p1), (@p2)", "Яблуко", "абрикос", "Ананас")
        ' App-scoped settings come from the running program's config, which is xunit's here.
        My.Settings("База_данных9ConnectionString") = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & DataFile
        ' Show followed by DoEvents lets the form's load handlers fill the list before any test
        ' asserts.
        Form = New FormSearch()
        Form.Show()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closing the form opens the "Вихід" confirmation, so a Yes is queued first; otherwise
        ' Close would wait in that modal box.
        If Not Form.IsDisposed Then
            Dialogs.Answer("Вихід", Sub(Box) Box.DialogResult = DialogResult.Yes)
            Form.Close()
        End If
        Form.Dispose()
        Dialogs.Dispose()
    End Sub

    Private Sub Execute(ByVal Sql As String, ByVal ParamArray Values() As String)
        Using Connection As New SqliteConnection("Data Source=" & DataFile)
            Connection.Open()
            Using Command = Connection.CreateCommand()
                Command.CommandText = Sql
                For i = 0 To Values.Length - 1
                    Command.Parameters.AddWithValue("@p" & i, Values(i))
                Next
                Command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ' A key typed into the search box replaces the selection and leaves the caret after it.
    Private Sub Type(ByVal Text As String)
        ' Replacing the selection fires the text-change handling, and Type("") deletes the
        ' selected part as Backspace would; DoEvents lets the resulting events run.
        Form.TextBoxSearchWord.SelectedText = Text
        Application.DoEvents()
    End Sub

    Private Function Listed() As String()
        ' GetItemText gives the text shown for each bound item rather than the item object itself.
        Return Form.ListBoxDataBase.Items.Cast(Of Object)().Select(Function(Item) Form.ListBoxDataBase.GetItemText(Item)).ToArray()
    End Function

    <Fact>
    Public Sub Opens_WithProductsSorted()
        Assert.Equal({"абрикос", "Ананас", "Яблуко"}, Listed())
    End Sub

    <Fact>
    Public Sub Typing_CompletesFirstMatch_BackspaceDoesNot()
        ' Typing "а" and then "н" makes "ан". The first sorted match is Ананас, so the caret stays
        ' after the 2 typed letters and the remaining 4 ("анас") are selected.
        Type("а")
        Type("н")
        Assert.Equal("Ананас", Form.TextBoxSearchWord.Text)
        Assert.Equal("Ананас", Form.ListBoxDataBase.GetItemText(Form.ListBoxDataBase.SelectedItem))
        Assert.Equal(2, Form.TextBoxSearchWord.SelectionStart)
        Assert.Equal(4, Form.TextBoxSearchWord.SelectionLength)

        ' Deleting that selection leaves "Ан" without completing it again.
        Type("")
        Assert.Equal("Ан", Form.TextBoxSearchWord.Text)
    End Sub

    <Fact>
    Public Sub UnknownName_IsAddedThroughFormAddNew_EmptyNameIsRefused()
        Dim Offered As String = Nothing
        Dialogs.Answer("Повідомлення", Sub(Box) Box.DialogResult = DialogResult.Yes)
        ' Typing "Г" matches nothing, so the form asks, FormAddNew opens with "Г" already filled
        ' in, and this answer clears the name and clicks Add.
        Dialogs.Answer("Додати новий товар", Sub(AddNew)
                                                 Dim Name = DirectCast(AddNew, FormAddNew).TextBoxName
                                                 Offered = Name.Text
                                                 Name.Text = ""
                                                 DirectCast(AddNew, FormAddNew).ButtonAdd.PerformClick()
                                             End Sub)
        ' The refusal's OK, after which the same FormAddNew is still open for the next answer.
        Dialogs.Answer("Повідомлення", Sub(Box) Box.DialogResult = DialogResult.OK)
        Dialogs.Answer("Додати новий товар", Sub(AddNew)
                                                 DirectCast(AddNew, FormAddNew).TextBoxName.Text = "Груша"
                                                 DirectCast(AddNew, FormAddNew).ButtonAdd.PerformClick()
                                             End Sub)
        Type("Г")

        Assert.Equal("Г", Offered)
        ' Zero waiting answers shows that every expected window appeared, in the order it was
        ' queued.
        Assert.Equal(0, Dialogs.Waiting)
        Assert.Equal({"абрикос", "Ананас", "Груша", "Яблуко"}, Listed())
    End Sub

    <Fact>
    Public Sub FormAddNew_Close_ReloadsTheList()
        Dialogs.Answer("Повідомлення", Sub(Box) Box.DialogResult = DialogResult.Yes)
        Dialogs.Answer("Додати новий товар", Sub(AddNew)
                                                 ' The row is added behind the form's back, so Банан
                                                 ' appears only if closing FormAddNew reloads the
                                                 ' list from the database.
                                                 Execute("INSERT INTO `таблица товара` VALUES (@p0)", "Банан")
                                                 DirectCast(AddNew, FormAddNew).ButtonClose.PerformClick()
                                             End Sub)
        Type("Г")

        Assert.Equal(0, Dialogs.Waiting)
        Assert.Equal({"абрикос", "Ананас", "Банан", "Яблуко"}, Listed())
    End Sub

    <Fact>
    Public Sub Closing_Asks_NoKeepsItOpen()
        Dialogs.Answer("Вихід", Sub(Box) Box.DialogResult = DialogResult.No)
        Form.ButtonClose.PerformClick()
        ' Answering No keeps the form alive.
        Assert.False(Form.IsDisposed)

        Dialogs.Answer("Вихід", Sub(Box) Box.DialogResult = DialogResult.Yes)
        Form.Close()
        Assert.True(Form.IsDisposed)
    End Sub

    ''' <summary>
    ''' Answers the windows that open in turn: a timer, which runs inside their modal loops, hands
    ''' the first open window with the awaited caption to its answer.
    ''' </summary>
    Private Class DialogAnswers
        Implements IDisposable

        ''' <summary>
        ''' Only the head of the queue is ever matched, so answers must be queued in the order their
        ''' windows appear.
        ''' </summary>
        Private ReadOnly Answers As New Queue(Of KeyValuePair(Of String, Action(Of Form)))
        ''' <summary>
        ''' A WinForms timer ticks on the UI thread's message loop, which keeps running inside modal
        ''' dialogs, so answers still arrive while a dialog blocks the test.
        ''' </summary>
        Private WithEvents Clock As New Timer() With {.Interval = 100, .Enabled = True}

        Public Sub Answer(ByVal Caption As String, ByVal Action As Action(Of Form))
            Answers.Enqueue(New KeyValuePair(Of String, Action(Of Form))(Caption, Action))
        End Sub

        Public ReadOnly Property Waiting As Integer
            Get
                Return Answers.Count
            End Get
        End Property

        Private Sub Clock_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Clock.Tick
            If Answers.Count = 0 Then Return
            ' Takes the last visible form in OpenForms whose caption matches the head of the
            ' queue. The answer is dequeued only once such a form exists.
            Dim Open = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible AndAlso f.Text = Answers.Peek().Key)
            If Open Is Nothing Then Return
            Dim Action = Answers.Dequeue().Value
            ' BeginInvoke runs the answer after this tick returns, not inside the timer handler.
            Open.BeginInvoke(Sub() Action(Open))
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Clock.Dispose()
        End Sub
    End Class
End Class
