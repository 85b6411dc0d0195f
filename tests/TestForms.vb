''' <summary>
''' A form as the Windows Forms designer writes it: every control is a Friend WithEvents field.
''' </summary>
Public Class TestForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' ToolTip and HelpProvider are components rather than controls, so the tests read tooltips and
    ''' help settings through these fields.
    ''' </summary>
    Friend WithEvents ToolTip1 As New ToolTip()
    Friend WithEvents HelpProvider1 As New HelpProvider()
    ''' <summary>
    ''' AutoSize with location (1, 2) is the designer layout that the autosize test expects an entry
    ''' to leave alone.
    ''' </summary>
    Friend WithEvents Label1 As New Label With {.Text = "Label1", .AutoSize = True, .Location = New Point(1, 2)}
    Friend WithEvents Panel1 As New Panel()
    Friend WithEvents Button1 As New Button With {.Text = "Button1"}
    Friend WithEvents Button2 As New Button With {.Text = "Button2"}
    Friend WithEvents ComboBox1 As New ComboBox()
    Friend WithEvents RichTextBox1 As New RichTextBox()
    Friend WithEvents ToolStrip1 As New ToolStrip()
    ''' <summary>
    ''' This button sits only in ToolStrip1's Items, and Column1 only in DataGridView1's Columns, so
    ''' neither is in any Controls collection.
    ''' </summary>
    Friend WithEvents ToolStripButton1 As New ToolStripButton("Save")
    Friend WithEvents DataGridView1 As New DataGridView()
    Friend WithEvents Column1 As New DataGridViewTextBoxColumn With {.HeaderText = "Column1"}

    Public Sub New()
        Me.Name = "TestForm"
        Me.Text = "TestForm"
        Me.ComboBox1.Items.AddRange(New Object() {"One", "Two", "Three"})
        ' Index 1 selects "Two"; the tests expect the same index to show "Zwei" once the items are
        ' translated.
        Me.ComboBox1.SelectedIndex = 1
        Me.ToolStrip1.Items.Add(Me.ToolStripButton1)
        Me.DataGridView1.Columns.Add(Me.Column1)
        ' Button1 is nested in Panel1, just as its entry is nested in the Panel1 entry of the
        ' sample file.
        Me.Panel1.Controls.Add(Me.Button1)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.Panel1, Me.Button2, Me.ComboBox1, Me.RichTextBox1, Me.ToolStrip1, Me.DataGridView1})
    End Sub
End Class

''' <summary>
''' A user control that an application creates later and translates with SetLanguageForControl.
''' </summary>
Public Class TestUserControl
    Inherits UserControl

    Friend WithEvents Label1 As New Label With {.Text = "Label1"}

    Public Sub New()
        ' This name matches the TestUserControl entry in the sample's Parts form.
        Me.Name = "TestUserControl"
        Me.Controls.Add(Me.Label1)
    End Sub
End Class
