<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.c1fgGLLines = New C1.Win.C1FlexGrid.C1FlexGrid()
        CType(Me.c1fgGLLines, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'c1fgGLLines
        '
        Me.c1fgGLLines.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.c1fgGLLines.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.c1fgGLLines.Location = New System.Drawing.Point(94, 105)
        Me.c1fgGLLines.Name = "c1fgGLLines"
        Me.c1fgGLLines.Rows.DefaultSize = 20
        Me.c1fgGLLines.Size = New System.Drawing.Size(613, 241)
        Me.c1fgGLLines.StyleInfo = resources.GetString("c1fgGLLines.StyleInfo")
        Me.c1fgGLLines.TabIndex = 9
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 450)
        Me.Controls.Add(Me.c1fgGLLines)
        Me.Name = "Form1"
        Me.Text = "Form1"
        CType(Me.c1fgGLLines, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents c1fgGLLines As C1.Win.C1FlexGrid.C1FlexGrid

End Class
