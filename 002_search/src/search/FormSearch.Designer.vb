Namespace Search
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSearch
    Inherits System.Windows.Forms.Form

    'Форма переопределяет dispose для очистки списка компонентов.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.LabelBeforeTextBoxSearchWord = New System.Windows.Forms.Label()
        Me.TextBoxSearchWord = New System.Windows.Forms.TextBox()
        Me.ListBoxDataBase = New System.Windows.Forms.ListBox()
        Me.ТаблицаТовараBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.База_данных9DataSet = New Search.База_данных9DataSet()
        Me.LabelBeforeListBoxDataBase = New System.Windows.Forms.Label()
        Me.ButtonClose = New System.Windows.Forms.Button()
        Me.Таблица_товараTableAdapter = New Search.База_данных9DataSetTableAdapters.таблица_товараTableAdapter()
        CType(Me.ТаблицаТовараBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.База_данных9DataSet, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelBeforeTextBoxSearchWord
        '
        Me.LabelBeforeTextBoxSearchWord.AutoSize = True
        Me.LabelBeforeTextBoxSearchWord.Location = New System.Drawing.Point(12, 15)
        Me.LabelBeforeTextBoxSearchWord.Name = "LabelBeforeTextBoxSearchWord"
        Me.LabelBeforeTextBoxSearchWord.Size = New System.Drawing.Size(84, 13)
        Me.LabelBeforeTextBoxSearchWord.TabIndex = 0
        Me.LabelBeforeTextBoxSearchWord.Text = "Ключове слово"
        '
        'TextBoxSearchWord
        '
        Me.TextBoxSearchWord.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxSearchWord.Location = New System.Drawing.Point(12, 31)
        Me.TextBoxSearchWord.Name = "TextBoxSearchWord"
        Me.TextBoxSearchWord.Size = New System.Drawing.Size(229, 20)
        Me.TextBoxSearchWord.TabIndex = 1
        '
        'ListBoxDataBase
        '
        Me.ListBoxDataBase.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListBoxDataBase.DataSource = Me.ТаблицаТовараBindingSource
        Me.ListBoxDataBase.DisplayMember = "Найменування товару"
        Me.ListBoxDataBase.FormattingEnabled = True
        Me.ListBoxDataBase.Location = New System.Drawing.Point(12, 86)
        Me.ListBoxDataBase.Name = "ListBoxDataBase"
        Me.ListBoxDataBase.Size = New System.Drawing.Size(229, 121)
        Me.ListBoxDataBase.Sorted = True
        Me.ListBoxDataBase.TabIndex = 3
        '
        'ТаблицаТовараBindingSource
        '
        Me.ТаблицаТовараBindingSource.DataMember = "таблица товара"
        Me.ТаблицаТовараBindingSource.DataSource = Me.База_данных9DataSet
        '
        'База_данных9DataSet
        '
        Me.База_данных9DataSet.DataSetName = "База_данных9DataSet"
        Me.База_данных9DataSet.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        '
        'LabelBeforeListBoxDataBase
        '
        Me.LabelBeforeListBoxDataBase.AutoSize = True
        Me.LabelBeforeListBoxDataBase.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.LabelBeforeListBoxDataBase.Location = New System.Drawing.Point(12, 70)
        Me.LabelBeforeListBoxDataBase.Name = "LabelBeforeListBoxDataBase"
        Me.LabelBeforeListBoxDataBase.Size = New System.Drawing.Size(121, 13)
        Me.LabelBeforeListBoxDataBase.TabIndex = 2
        Me.LabelBeforeListBoxDataBase.Text = "Результати пошуку"
        '
        'ButtonClose
        '
        Me.ButtonClose.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonClose.Location = New System.Drawing.Point(12, 222)
        Me.ButtonClose.Name = "ButtonClose"
        Me.ButtonClose.Size = New System.Drawing.Size(229, 32)
        Me.ButtonClose.TabIndex = 4
        Me.ButtonClose.Text = "Вихід"
        Me.ButtonClose.UseVisualStyleBackColor = True
        '
        'Таблица_товараTableAdapter
        '
        Me.Таблица_товараTableAdapter.ClearBeforeFill = True
        '
        'FormSearch
        '
        Me.AcceptButton = Me.ButtonClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(253, 266)
        Me.Controls.Add(Me.ButtonClose)
        Me.Controls.Add(Me.LabelBeforeListBoxDataBase)
        Me.Controls.Add(Me.ListBoxDataBase)
        Me.Controls.Add(Me.TextBoxSearchWord)
        Me.Controls.Add(Me.LabelBeforeTextBoxSearchWord)
        Me.Name = "FormSearch"
        Me.Text = "Пошук"
        CType(Me.ТаблицаТовараBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.База_данных9DataSet, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelBeforeTextBoxSearchWord As System.Windows.Forms.Label
    Friend WithEvents TextBoxSearchWord As System.Windows.Forms.TextBox
    Friend WithEvents LabelBeforeListBoxDataBase As System.Windows.Forms.Label
    Friend WithEvents ButtonClose As System.Windows.Forms.Button
    Friend WithEvents База_данных9DataSet As Search.База_данных9DataSet
    Friend WithEvents ТаблицаТовараBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents Таблица_товараTableAdapter As Search.База_данных9DataSetTableAdapters.таблица_товараTableAdapter
    Public WithEvents ListBoxDataBase As System.Windows.Forms.ListBox

End Class
End Namespace
