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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.btnIf = New System.Windows.Forms.Button()
        Me.btnFor = New System.Windows.Forms.Button()
        Me.btnWhile = New System.Windows.Forms.Button()
        Me.btnDrive = New System.Windows.Forms.Button()
        Me.btnTurn = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnElse = New System.Windows.Forms.Button()
        Me.btnElseIf = New System.Windows.Forms.Button()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.btnVar = New System.Windows.Forms.Button()
        Me.btnFeelwall = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.chkIgnore = New System.Windows.Forms.CheckBox()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TextBox1
        '
        Me.TextBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TextBox1.BackColor = System.Drawing.Color.Black
        Me.TextBox1.Font = New System.Drawing.Font("Consolas", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox1.ForeColor = System.Drawing.Color.White
        Me.TextBox1.Location = New System.Drawing.Point(12, 12)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBox1.Size = New System.Drawing.Size(368, 433)
        Me.TextBox1.TabIndex = 0
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(386, 391)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(106, 54)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "Start CodeBot!"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.Location = New System.Drawing.Point(498, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(308, 264)
        Me.PictureBox1.TabIndex = 2
        Me.PictureBox1.TabStop = False
        '
        'btnIf
        '
        Me.btnIf.Location = New System.Drawing.Point(442, 78)
        Me.btnIf.Name = "btnIf"
        Me.btnIf.Size = New System.Drawing.Size(50, 27)
        Me.btnIf.TabIndex = 3
        Me.btnIf.Text = "IF"
        Me.ToolTip1.SetToolTip(Me.btnIf, "Create a logical if-then statement")
        Me.btnIf.UseVisualStyleBackColor = True
        '
        'btnFor
        '
        Me.btnFor.Location = New System.Drawing.Point(386, 78)
        Me.btnFor.Name = "btnFor"
        Me.btnFor.Size = New System.Drawing.Size(50, 27)
        Me.btnFor.TabIndex = 4
        Me.btnFor.Text = "FOR"
        Me.ToolTip1.SetToolTip(Me.btnFor, "Create a for loop")
        Me.btnFor.UseVisualStyleBackColor = True
        '
        'btnWhile
        '
        Me.btnWhile.Location = New System.Drawing.Point(386, 144)
        Me.btnWhile.Name = "btnWhile"
        Me.btnWhile.Size = New System.Drawing.Size(50, 27)
        Me.btnWhile.TabIndex = 5
        Me.btnWhile.Text = "WHILE"
        Me.ToolTip1.SetToolTip(Me.btnWhile, "Create a conditional while loop")
        Me.btnWhile.UseVisualStyleBackColor = True
        '
        'btnDrive
        '
        Me.btnDrive.Location = New System.Drawing.Point(386, 12)
        Me.btnDrive.Name = "btnDrive"
        Me.btnDrive.Size = New System.Drawing.Size(106, 27)
        Me.btnDrive.TabIndex = 6
        Me.btnDrive.Text = "DRIVE"
        Me.btnDrive.UseVisualStyleBackColor = True
        '
        'btnTurn
        '
        Me.btnTurn.Location = New System.Drawing.Point(386, 45)
        Me.btnTurn.Name = "btnTurn"
        Me.btnTurn.Size = New System.Drawing.Size(106, 27)
        Me.btnTurn.TabIndex = 7
        Me.btnTurn.Text = "TURN()"
        Me.btnTurn.UseVisualStyleBackColor = True
        '
        'btnElse
        '
        Me.btnElse.Location = New System.Drawing.Point(442, 111)
        Me.btnElse.Name = "btnElse"
        Me.btnElse.Size = New System.Drawing.Size(50, 27)
        Me.btnElse.TabIndex = 8
        Me.btnElse.Text = "ELSE"
        Me.ToolTip1.SetToolTip(Me.btnElse, "Create a logical if-else-then statement")
        Me.btnElse.UseVisualStyleBackColor = True
        '
        'btnElseIf
        '
        Me.btnElseIf.Location = New System.Drawing.Point(442, 144)
        Me.btnElseIf.Name = "btnElseIf"
        Me.btnElseIf.Size = New System.Drawing.Size(50, 27)
        Me.btnElseIf.TabIndex = 9
        Me.btnElseIf.Text = "EL/IF"
        Me.ToolTip1.SetToolTip(Me.btnElseIf, "Create a logical if-elseif-else-then statement")
        Me.btnElseIf.UseVisualStyleBackColor = True
        '
        'Button11
        '
        Me.Button11.Location = New System.Drawing.Point(386, 210)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(106, 27)
        Me.Button11.TabIndex = 12
        Me.Button11.Tag = "0"
        Me.Button11.Text = "Clear text"
        Me.ToolTip1.SetToolTip(Me.Button11, "Clear all text")
        Me.Button11.UseVisualStyleBackColor = True
        '
        'btnVar
        '
        Me.btnVar.Location = New System.Drawing.Point(386, 111)
        Me.btnVar.Name = "btnVar"
        Me.btnVar.Size = New System.Drawing.Size(50, 27)
        Me.btnVar.TabIndex = 13
        Me.btnVar.Text = "VAR"
        Me.ToolTip1.SetToolTip(Me.btnVar, "Create a variable")
        Me.btnVar.UseVisualStyleBackColor = True
        '
        'btnFeelwall
        '
        Me.btnFeelwall.Location = New System.Drawing.Point(386, 177)
        Me.btnFeelwall.Name = "btnFeelwall"
        Me.btnFeelwall.Size = New System.Drawing.Size(106, 27)
        Me.btnFeelwall.TabIndex = 14
        Me.btnFeelwall.Text = "FEEL()"
        Me.ToolTip1.SetToolTip(Me.btnFeelwall, "Returns TRUE if next to a wall." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Use L, R, F, B for left, right, front" &
        ", back")
        Me.btnFeelwall.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Interval = 30
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.NumericUpDown1.Location = New System.Drawing.Point(434, 362)
        Me.NumericUpDown1.Maximum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown1.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Size = New System.Drawing.Size(58, 23)
        Me.NumericUpDown1.TabIndex = 15
        Me.NumericUpDown1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.NumericUpDown1.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(509, 295)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(297, 153)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "Text goes here"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Consolas", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(386, 289)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(106, 13)
        Me.Label2.TabIndex = 17
        Me.Label2.Text = "Text line limit:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Consolas", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(387, 302)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(102, 57)
        Me.Label3.TabIndex = 18
        Me.Label3.Text = "0/0"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Consolas", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(388, 367)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(43, 13)
        Me.Label4.TabIndex = 19
        Me.Label4.Text = "Level:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TextBox2
        '
        Me.TextBox2.Font = New System.Drawing.Font("Consolas", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox2.Location = New System.Drawing.Point(12, 295)
        Me.TextBox2.Multiline = True
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBox2.Size = New System.Drawing.Size(368, 150)
        Me.TextBox2.TabIndex = 20
        '
        'chkIgnore
        '
        Me.chkIgnore.Location = New System.Drawing.Point(391, 243)
        Me.chkIgnore.Name = "chkIgnore"
        Me.chkIgnore.Size = New System.Drawing.Size(98, 43)
        Me.chkIgnore.TabIndex = 21
        Me.chkIgnore.Text = "Ignore line limit"
        Me.chkIgnore.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(818, 457)
        Me.Controls.Add(Me.chkIgnore)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.NumericUpDown1)
        Me.Controls.Add(Me.btnFeelwall)
        Me.Controls.Add(Me.btnVar)
        Me.Controls.Add(Me.Button11)
        Me.Controls.Add(Me.btnElseIf)
        Me.Controls.Add(Me.btnElse)
        Me.Controls.Add(Me.btnTurn)
        Me.Controls.Add(Me.btnDrive)
        Me.Controls.Add(Me.btnWhile)
        Me.Controls.Add(Me.btnFor)
        Me.Controls.Add(Me.btnIf)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.TextBox1)
        Me.Font = New System.Drawing.Font("Consolas", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form1"
        Me.Text = "CodeBot"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents Button1 As Button
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents btnIf As Button
    Friend WithEvents btnFor As Button
    Friend WithEvents btnWhile As Button
    Friend WithEvents btnDrive As Button
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents btnTurn As Button
    Friend WithEvents Timer1 As Timer
    Friend WithEvents btnElse As Button
    Friend WithEvents btnElseIf As Button
    Friend WithEvents Button11 As Button
    Friend WithEvents btnVar As Button
    Friend WithEvents btnFeelwall As Button
    Friend WithEvents NumericUpDown1 As NumericUpDown
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents chkIgnore As CheckBox
End Class
