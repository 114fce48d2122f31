Partial Class MainForm
    Inherits System.Windows.Forms.Form
   
    Private button8 As System.Windows.Forms.Button
    Private button7 As System.Windows.Forms.Button
    Private button6 As System.Windows.Forms.Button
    Private BatchFileSave As System.Windows.Forms.OpenFileDialog
    Private AutoInstallerSave As System.Windows.Forms.OpenFileDialog
    Private button5 As System.Windows.Forms.Button
    Private button4 As System.Windows.Forms.Button
    Private button3 As System.Windows.Forms.Button
    Private button2 As System.Windows.Forms.Button
    Private loadlabel As System.Windows.Forms.Label
    Private label1 As System.Windows.Forms.Label
    Private loadingPanel As System.Windows.Forms.Panel
    Private button1 As System.Windows.Forms.Button
    Private textBox1 As System.Windows.Forms.TextBox
    Private panel1 As System.Windows.Forms.Panel
    Private listBox1 As System.Windows.Forms.ListBox
    
    Private components As System.ComponentModel.IContainer
    
    '''<summary>
    '''Clean up any resources being used.
    '''</summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso (components IsNot Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    
    '''<summary>
    '''Required method for Designer support - do not modify
    '''the contents of this method with the code editor.
    '''</summary>
    Private Sub InitializeComponent()
        Me.listBox1 = New System.Windows.Forms.ListBox()
        Me.panel1 = New System.Windows.Forms.Panel()
        Me.textBox1 = New System.Windows.Forms.TextBox()
        Me.button1 = New System.Windows.Forms.Button()
        Me.loadingPanel = New System.Windows.Forms.Panel()
        Me.label1 = New System.Windows.Forms.Label()
        Me.loadlabel = New System.Windows.Forms.Label()
        Me.button2 = New System.Windows.Forms.Button()
        Me.button3 = New System.Windows.Forms.Button()
        Me.button4 = New System.Windows.Forms.Button()
        Me.button5 = New System.Windows.Forms.Button()
        Me.AutoInstallerSave = New System.Windows.Forms.OpenFileDialog()
        Me.BatchFileSave = New System.Windows.Forms.OpenFileDialog()
        Me.button6 = New System.Windows.Forms.Button()
        Me.button7 = New System.Windows.Forms.Button()
        Me.button8 = New System.Windows.Forms.Button()
        Me.panel1.SuspendLayout
        Me.loadingPanel.SuspendLayout
        Me.SuspendLayout
        '
        'listBox1
        '
        Me.listBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top  _
                    Or System.Windows.Forms.AnchorStyles.Bottom)  _
                    Or System.Windows.Forms.AnchorStyles.Left)  _
                    Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.listBox1.AllowDrop = true
        Me.listBox1.FormattingEnabled = true
        Me.listBox1.Location = New System.Drawing.Point(0, 32)
        Me.listBox1.Name = "listBox1"
        Me.listBox1.Size = New System.Drawing.Size(373, 238)
        Me.listBox1.TabIndex = 0
        AddHandler Me.listBox1.DragDrop, AddressOf Me.ListBox1DragDrop
        AddHandler Me.listBox1.DragOver, AddressOf Me.ListBox1DragOver
        AddHandler Me.listBox1.DragLeave, AddressOf Me.ListBox1DragLeave
        AddHandler Me.listBox1.MouseDown, AddressOf Me.ListBox1MouseDown
        '
        'panel1
        '
        Me.panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom  _
                    Or System.Windows.Forms.AnchorStyles.Left)  _
                    Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.panel1.Controls.Add(Me.textBox1)
        Me.panel1.Controls.Add(Me.button1)
        Me.panel1.Location = New System.Drawing.Point(0, 270)
        Me.panel1.Name = "panel1"
        Me.panel1.Size = New System.Drawing.Size(424, 25)
        Me.panel1.TabIndex = 1
        '
        'textBox1
        '
        Me.textBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top  _
                    Or System.Windows.Forms.AnchorStyles.Bottom)  _
                    Or System.Windows.Forms.AnchorStyles.Left)  _
                    Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.textBox1.Enabled = false
        Me.textBox1.Location = New System.Drawing.Point(81, 3)
        Me.textBox1.Name = "textBox1"
        Me.textBox1.Size = New System.Drawing.Size(340, 20)
        Me.textBox1.TabIndex = 1
        '
        'button1
        '
        Me.button1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top  _
                    Or System.Windows.Forms.AnchorStyles.Bottom)  _
                    Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
        Me.button1.Location = New System.Drawing.Point(0, 0)
        Me.button1.Name = "button1"
        Me.button1.Size = New System.Drawing.Size(75, 25)
        Me.button1.TabIndex = 0
        Me.button1.Text = "Edit Item"
        Me.button1.UseVisualStyleBackColor = true
        AddHandler Me.button1.Click, AddressOf Me.Button1Click
        '
        'loadingPanel
        '
        Me.loadingPanel.BackColor = System.Drawing.Color.White
        Me.loadingPanel.Controls.Add(Me.label1)
        Me.loadingPanel.Controls.Add(Me.loadlabel)
        Me.loadingPanel.Location = New System.Drawing.Point(47, 87)
        Me.loadingPanel.Name = "loadingPanel"
        Me.loadingPanel.Size = New System.Drawing.Size(264, 123)
        Me.loadingPanel.TabIndex = 3
        '
        'label1
        '
        Me.label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.label1.Font = New System.Drawing.Font("Segoe UI Light", 21.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.label1.ForeColor = System.Drawing.Color.Blue
        Me.label1.Location = New System.Drawing.Point(0, 0)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(264, 100)
        Me.label1.TabIndex = 0
        Me.label1.Text = "Loading"
        Me.label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'loadlabel
        '
        Me.loadlabel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.loadlabel.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.loadlabel.Location = New System.Drawing.Point(0, 100)
        Me.loadlabel.Name = "loadlabel"
        Me.loadlabel.Size = New System.Drawing.Size(264, 23)
        Me.loadlabel.TabIndex = 1
        Me.loadlabel.Text = "File"
        Me.loadlabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'button2
        '
        Me.button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top  _
                    Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.button2.Location = New System.Drawing.Point(376, 32)
        Me.button2.Name = "button2"
        Me.button2.Size = New System.Drawing.Size(45, 41)
        Me.button2.TabIndex = 4
        Me.button2.Text = "Move Up"
        Me.button2.UseVisualStyleBackColor = true
        AddHandler Me.button2.Click, AddressOf Me.Button2Click
        '
        'button3
        '
        Me.button3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top  _
                    Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.button3.Location = New System.Drawing.Point(376, 79)
        Me.button3.Name = "button3"
        Me.button3.Size = New System.Drawing.Size(45, 41)
        Me.button3.TabIndex = 5
        Me.button3.Text = "Move Down"
        Me.button3.UseVisualStyleBackColor = true
        AddHandler Me.button3.Click, AddressOf Me.Button3Click
        '
        'button4
        '
        Me.button4.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.button4.Location = New System.Drawing.Point(2, 4)
        Me.button4.Name = "button4"
        Me.button4.Size = New System.Drawing.Size(216, 22)
        Me.button4.TabIndex = 6
        Me.button4.Text = "Save To VBDeploy Package"
        Me.button4.UseVisualStyleBackColor = true
        AddHandler Me.button4.Click, AddressOf Me.Button4Click
        '
        'button5
        '
        Me.button5.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.button5.Location = New System.Drawing.Point(221, 4)
        Me.button5.Name = "button5"
        Me.button5.Size = New System.Drawing.Size(198, 22)
        Me.button5.TabIndex = 7
        Me.button5.Text = "Save To Batch File"
        Me.button5.UseVisualStyleBackColor = true
        AddHandler Me.button5.Click, AddressOf Me.Button5Click
        '
        'AutoInstallerSave
        '
        Me.AutoInstallerSave.CheckFileExists = false
        Me.AutoInstallerSave.FileName = "VBDeploy.vdp"
        Me.AutoInstallerSave.Filter = "VBDeployPackage|*.vdp"
        Me.AutoInstallerSave.Title = "Save To VBDeploy Package"
        AddHandler Me.AutoInstallerSave.FileOk, AddressOf Me.AutoInstallerSaveFileOk
        '
        'BatchFileSave
        '
        Me.BatchFileSave.CheckFileExists = false
        Me.BatchFileSave.FileName = "VBDeploy.bat"
        Me.BatchFileSave.Filter = "BatchFile|*.bat"
        Me.BatchFileSave.Title = "Save To Batch File"
        AddHandler Me.BatchFileSave.FileOk, AddressOf Me.BatchFileSaveFileOk
        '
        'button6
        '
        Me.button6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.button6.Location = New System.Drawing.Point(376, 120)
        Me.button6.Name = "button6"
        Me.button6.Size = New System.Drawing.Size(48, 48)
        Me.button6.TabIndex = 8
        Me.button6.Text = "Delete Item"
        Me.button6.UseVisualStyleBackColor = true
        AddHandler Me.button6.Click, AddressOf Me.Button6Click
        '
        'button7
        '
        Me.button7.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom  _
                    Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.button7.Location = New System.Drawing.Point(332, 221)
        Me.button7.Name = "button7"
        Me.button7.Size = New System.Drawing.Size(89, 49)
        Me.button7.TabIndex = 9
        Me.button7.Text = "Open Directory To Place Installers"
        Me.button7.UseVisualStyleBackColor = true
        AddHandler Me.button7.Click, AddressOf Me.Button7Click
        '
        'button8
        '
        Me.button8.Location = New System.Drawing.Point(376, 174)
        Me.button8.Name = "button8"
        Me.button8.Size = New System.Drawing.Size(41, 36)
        Me.button8.TabIndex = 10
        Me.button8.Text = "Add"
        Me.button8.UseVisualStyleBackColor = true
        AddHandler Me.button8.Click, AddressOf Me.Button8Click
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(424, 295)
        Me.Controls.Add(Me.button8)
        Me.Controls.Add(Me.button7)
        Me.Controls.Add(Me.loadingPanel)
        Me.Controls.Add(Me.button5)
        Me.Controls.Add(Me.button4)
        Me.Controls.Add(Me.button3)
        Me.Controls.Add(Me.button2)
        Me.Controls.Add(Me.panel1)
        Me.Controls.Add(Me.listBox1)
        Me.Controls.Add(Me.button6)
        Me.Name = "MainForm"
        Me.Text = "VBDeploy"
        AddHandler Me.Load, AddressOf Me.MainFormLoad
        AddHandler Me.Shown, AddressOf Me.MainFormShown
        AddHandler Me.MouseDown, AddressOf Me.MainFormMouseDown
        Me.panel1.ResumeLayout(false)
        Me.panel1.PerformLayout
        Me.loadingPanel.ResumeLayout(false)
        Me.ResumeLayout(false)
    End Sub
End Class
