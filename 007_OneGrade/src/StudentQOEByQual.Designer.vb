<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StudentQOEByQual
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ExtendedDataGridView1 = New OneGrade.ExtendedDataGridView()
        Me.chkShowUnmapped = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.BackColor = System.Drawing.SystemColors.Control
        Me.ContextMenuStrip1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ContextMenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(61, 4)
        '
        'ExtendedDataGridView1
        '
        Me.ExtendedDataGridView1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ExtendedDataGridView1.ColumnArrayList = Nothing
        Me.ExtendedDataGridView1.DataSource = Nothing
        Me.ExtendedDataGridView1.DataSourceType = ""
        Me.ExtendedDataGridView1.DefaultSortOrder = ""
        Me.ExtendedDataGridView1.DetailsForm = Nothing
        Me.ExtendedDataGridView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExtendedDataGridView1.FooterFields = ""
        Me.ExtendedDataGridView1.FrozenColumns = 0
        Me.ExtendedDataGridView1.Location = New System.Drawing.Point(0, 40)
        Me.ExtendedDataGridView1.Margin = New System.Windows.Forms.Padding(2)
        Me.ExtendedDataGridView1.Name = "ExtendedDataGridView1"
        Me.ExtendedDataGridView1.ParentGridForm = Nothing
        Me.ExtendedDataGridView1.ReplacementHeaderTextColumnArrayList = Nothing
        Me.ExtendedDataGridView1.ShowFooter = False
        Me.ExtendedDataGridView1.Size = New System.Drawing.Size(655, 222)
        Me.ExtendedDataGridView1.TabIndex = 1
        Me.ExtendedDataGridView1.WhereClause = ""
        '
        'chkShowUnmapped
        '
        Me.chkShowUnmapped.AutoSize = True
        Me.chkShowUnmapped.Location = New System.Drawing.Point(5, 10)
        Me.chkShowUnmapped.Name = "chkShowUnmapped"
        Me.chkShowUnmapped.Size = New System.Drawing.Size(168, 17)
        Me.chkShowUnmapped.TabIndex = 4
        Me.chkShowUnmapped.Text = "Show Unmapped records only"
        Me.chkShowUnmapped.UseVisualStyleBackColor = True
        '
        'StudentQOEByQual
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(655, 282)
        Me.Controls.Add(Me.chkShowUnmapped)
        Me.Controls.Add(Me.ExtendedDataGridView1)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "StudentQOEByQual"
        Me.Padding = New System.Windows.Forms.Padding(0, 40, 0, 20)
        Me.Text = "StudentQOEByQual"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents ExtendedDataGridView1 As ExtendedDataGridView
    Friend WithEvents chkShowUnmapped As CheckBox
End Class
