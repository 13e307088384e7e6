<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class check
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(check))
        Me.wb = New System.Windows.Forms.WebBrowser
        Me.ListView = New System.Windows.Forms.ListView
        Me.Product = New System.Windows.Forms.ColumnHeader
        Me.edate = New System.Windows.Forms.ColumnHeader
        Me.avalabel = New System.Windows.Forms.ColumnHeader
        Me.id = New System.Windows.Forms.ColumnHeader
        Me.solution = New System.Windows.Forms.ColumnHeader
        Me.btn_remove = New System.Windows.Forms.Button
        Me.btn_done = New System.Windows.Forms.Button
        Me.btn_view = New System.Windows.Forms.Button
        Me.ProgressBar = New System.Windows.Forms.ProgressBar
        Me.btn_check = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'wb
        '
        Me.wb.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.wb.Location = New System.Drawing.Point(0, 427)
        Me.wb.MinimumSize = New System.Drawing.Size(20, 20)
        Me.wb.Name = "wb"
        Me.wb.Size = New System.Drawing.Size(20, 20)
        Me.wb.TabIndex = 0
        Me.wb.Visible = False
        '
        'ListView
        '
        Me.ListView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Product, Me.edate, Me.avalabel, Me.id, Me.solution})
        Me.ListView.FullRowSelect = True
        Me.ListView.HoverSelection = True
        Me.ListView.LabelEdit = True
        Me.ListView.Location = New System.Drawing.Point(0, 0)
        Me.ListView.MultiSelect = False
        Me.ListView.Name = "ListView"
        Me.ListView.Size = New System.Drawing.Size(742, 403)
        Me.ListView.TabIndex = 1
        Me.ListView.UseCompatibleStateImageBehavior = False
        Me.ListView.View = System.Windows.Forms.View.Details
        '
        'Product
        '
        Me.Product.Text = "Product"
        Me.Product.Width = 143
        '
        'edate
        '
        Me.edate.Text = "Date"
        Me.edate.Width = 101
        '
        'avalabel
        '
        Me.avalabel.Text = "Solution"
        Me.avalabel.Width = 491
        '
        'id
        '
        Me.id.Text = "id"
        Me.id.Width = 0
        '
        'solution
        '
        Me.solution.Text = "Solution"
        Me.solution.Width = 0
        '
        'btn_remove
        '
        Me.btn_remove.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btn_remove.Location = New System.Drawing.Point(26, 410)
        Me.btn_remove.Name = "btn_remove"
        Me.btn_remove.Size = New System.Drawing.Size(110, 29)
        Me.btn_remove.TabIndex = 2
        Me.btn_remove.Text = "Remove Solution"
        Me.btn_remove.UseVisualStyleBackColor = True
        '
        'btn_done
        '
        Me.btn_done.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btn_done.Location = New System.Drawing.Point(374, 410)
        Me.btn_done.Name = "btn_done"
        Me.btn_done.Size = New System.Drawing.Size(110, 29)
        Me.btn_done.TabIndex = 3
        Me.btn_done.Text = "Done"
        Me.btn_done.UseVisualStyleBackColor = True
        '
        'btn_view
        '
        Me.btn_view.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btn_view.Location = New System.Drawing.Point(142, 410)
        Me.btn_view.Name = "btn_view"
        Me.btn_view.Size = New System.Drawing.Size(110, 29)
        Me.btn_view.TabIndex = 4
        Me.btn_view.Text = "View Solution"
        Me.btn_view.UseVisualStyleBackColor = True
        '
        'ProgressBar
        '
        Me.ProgressBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar.Location = New System.Drawing.Point(0, 385)
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(741, 18)
        Me.ProgressBar.TabIndex = 5
        Me.ProgressBar.Visible = False
        '
        'btn_check
        '
        Me.btn_check.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btn_check.Location = New System.Drawing.Point(258, 410)
        Me.btn_check.Name = "btn_check"
        Me.btn_check.Size = New System.Drawing.Size(110, 29)
        Me.btn_check.TabIndex = 6
        Me.btn_check.Text = "Check"
        Me.btn_check.UseVisualStyleBackColor = True
        '
        'check
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(742, 446)
        Me.Controls.Add(Me.btn_check)
        Me.Controls.Add(Me.ProgressBar)
        Me.Controls.Add(Me.btn_view)
        Me.Controls.Add(Me.btn_done)
        Me.Controls.Add(Me.btn_remove)
        Me.Controls.Add(Me.ListView)
        Me.Controls.Add(Me.wb)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "check"
        Me.Text = "Check For Solutions"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents wb As System.Windows.Forms.WebBrowser
    Friend WithEvents ListView As System.Windows.Forms.ListView
    Friend WithEvents Product As System.Windows.Forms.ColumnHeader
    Friend WithEvents edate As System.Windows.Forms.ColumnHeader
    Friend WithEvents avalabel As System.Windows.Forms.ColumnHeader
    Friend WithEvents id As System.Windows.Forms.ColumnHeader
    Friend WithEvents btn_remove As System.Windows.Forms.Button
    Friend WithEvents btn_done As System.Windows.Forms.Button
    Friend WithEvents solution As System.Windows.Forms.ColumnHeader
    Friend WithEvents btn_view As System.Windows.Forms.Button
    Friend WithEvents ProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents btn_check As System.Windows.Forms.Button
End Class
