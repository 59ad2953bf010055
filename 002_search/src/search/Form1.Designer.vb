Namespace Search
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.ТаблицаТовараBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.База_данных9DataSet = New Search.База_данных9DataSet()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Таблица_товараTableAdapter = New Search.База_данных9DataSetTableAdapters.таблица_товараTableAdapter()
        CType(Me.ТаблицаТовараBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.База_данных9DataSet, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 31)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(84, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Ключове слово"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(12, 47)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(187, 20)
        Me.TextBox1.TabIndex = 1
        '
        'ListBox1
        '
        Me.ListBox1.DataSource = Me.ТаблицаТовараBindingSource
        Me.ListBox1.DisplayMember = "Найменування товару"
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.Location = New System.Drawing.Point(15, 86)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(191, 134)
        Me.ListBox1.Sorted = True
        Me.ListBox1.TabIndex = 2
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
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 70)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(121, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Результати пошуку"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(53, 250)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(127, 32)
        Me.Button1.TabIndex = 4
        Me.Button1.Text = "Вихід"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Таблица_товараTableAdapter
        '
        Me.Таблица_товараTableAdapter.ClearBeforeFill = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(253, 302)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Label1)
        Me.Name = "Form1"
        Me.Text = "Пошук"
        CType(Me.ТаблицаТовараBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.База_данных9DataSet, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents База_данных9DataSet As Search.База_данных9DataSet
    Friend WithEvents ТаблицаТовараBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents Таблица_товараTableAdapter As Search.База_данных9DataSetTableAdapters.таблица_товараTableAdapter
    Public WithEvents ListBox1 As System.Windows.Forms.ListBox

End Class
End Namespace
